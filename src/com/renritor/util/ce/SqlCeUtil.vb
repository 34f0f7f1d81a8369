' Formats a DateTime as a 24-hour, year-first string, the same as Util.getTimeString.
Namespace com.renritor.util.ce
Public Class SqlCeUtil
    Public Shared Function getSqlTimeString(ByRef dt As DateTime) As String
        Return dt.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

End Class
End Namespace
