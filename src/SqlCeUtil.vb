' Runs one non-query SQL statement on a caller-owned connection, disposing the command whether or
' not it fails, and formats DateTime values as sortable 24-hour text.
Imports System.Data.SqlServerCe

Public Class SqlCeUtil
    Public Shared Sub exeNonQuery(ByVal sql As String, ByRef con As SqlCeConnection)
        Dim cmd As SqlCeCommand = Nothing
        Try
            cmd = New SqlCeCommand(sql, con)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
        Catch ex As SqlCeException

            Throw ex
        Finally
            If (Not cmd Is Nothing) Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
    End Sub

    Public Shared Function getSqlTimeString(ByRef dt As DateTime) As String
        Return dt.ToString("yyyy-MM-dd HH:mm:ss")
    End Function
End Class
