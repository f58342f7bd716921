// Stand-in for the transfer service that the program uploads its zip files to; the real server
// can't be had here. It hosts the UploadFile operation over basicHttpBinding with streamed
// transfer, answers a fault when User or PW is not the pair it was started with, saves the
// received stream under FileName in its folder and prints each upload.
// Usage: mono TransferService.exe <url on a loopback address> <folder> <user> <pw>
using System;
using System.IO;
using System.ServiceModel;
using System.Threading;
using Material_SQLite_Export.TransferService;

namespace TransferServiceStandIn
{
    [ServiceContract(Name = "ITransferService", Namespace = "http://tempuri.org/")]
    public interface ITransferService
    {
        [OperationContract(Action = "http://tempuri.org/ITransferService/UploadFile", ReplyAction = "http://tempuri.org/ITransferService/UploadFileResponse")]
        UploadFileResponse UploadFile(RemoteFileInfo request);
    }

    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, IncludeExceptionDetailInFaults = true)]
    public class TransferService : ITransferService
    {
        private readonly string folder;
        private readonly string user;
        private readonly string pw;

        public TransferService(string folder, string user, string pw)
        {
            this.folder = folder;
            this.user = user;
            this.pw = pw;
        }

        public UploadFileResponse UploadFile(RemoteFileInfo request)
        {
            if (request.User != user || request.PW != pw)
            {
                Console.WriteLine("Refused FileName={0} User={1}: wrong user or password", request.FileName, request.User);
                throw new FaultException("Benutzer oder Passwort ist falsch.");
            }
            using (FileStream file = File.Create(Path.Combine(folder, Path.GetFileName(request.FileName))))
            {
                request.FileByteStream.CopyTo(file);
            }
            Console.WriteLine("FileName={0} Length={1} Name={2} User={3} Info={4} ArtikelAbw={5}",
                request.FileName, request.Length, request.Name, request.User, request.Info, request.ArtikelAbw);
            return new UploadFileResponse();
        }
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length != 4)
            {
                Console.Error.WriteLine("Usage: TransferService.exe <url> <folder> <user> <pw>");
                return 2;
            }
            Directory.CreateDirectory(args[1]);
            BasicHttpBinding binding = new BasicHttpBinding
            {
                TransferMode = TransferMode.Streamed,
                MaxReceivedMessageSize = long.MaxValue,
                ReceiveTimeout = TimeSpan.FromHours(1),
                SendTimeout = TimeSpan.FromHours(1)
            };
            ServiceHost host = new ServiceHost(new TransferService(args[1], args[2], args[3]), new Uri(args[0]));
            host.AddServiceEndpoint(typeof(ITransferService), binding, "");
            host.Open();
            Console.WriteLine("Listening on {0}, saving into {1}", args[0], args[1]);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }
}
