Partial Public Class Tab_Anlagen
    Private _GUID As String = ""
    Property GUID As String
        Get
            Return _GUID
        End Get
        Set(value As String)
            ' Both branches store value unchanged, so the isMysql setting does not affect what
            ' GUID holds.
            If cEinst.isMysql Then
                _GUID = value
            Else
                _GUID = value
            End If
        End Set
    End Property

End Class
