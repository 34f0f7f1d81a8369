' Stand-in for the OpenNETCF Smart Device Framework, with only the members TalmeZo uses:
' Windows.Forms.ApplicationEx, Win32.Registry / RegistryKey and IO.StorageCard.
Namespace OpenNETCF.Windows.Forms
    Public Class ApplicationEx
        ''' <summary>Runs the form's message loop until it closes.</summary>
        Public Shared Sub Run(ByVal mainForm As System.Windows.Forms.Form)
            System.Windows.Forms.Application.Run(mainForm)
        End Sub
    End Class
End Namespace

Namespace OpenNETCF.Win32
    ''' <summary>The device registry, handed on to the machine's registry.</summary>
    Public Class Registry
        Public Shared ReadOnly CurrentUser As New RegistryKey(Microsoft.Win32.Registry.CurrentUser)
    End Class

    Public Class RegistryKey
        Private key As Microsoft.Win32.RegistryKey

        Friend Sub New(ByVal key As Microsoft.Win32.RegistryKey)
            Me.key = key
        End Sub

        ''' <summary>Returns Nothing when the key does not exist.</summary>
        Public Function OpenSubKey(ByVal name As String) As RegistryKey
            Dim subKey As Microsoft.Win32.RegistryKey = key.OpenSubKey(name)
            If subKey Is Nothing Then Return Nothing
            Return New RegistryKey(subKey)
        End Function

        Public Function GetValue(ByVal name As String) As Object
            Return key.GetValue(name)
        End Function

        Public Sub Close()
            key.Close()
        End Sub
    End Class
End Namespace

Namespace OpenNETCF.IO
    Public Class StorageCard
        ''' <summary>
        ''' A storage card shows as a folder at the root of the file system marked Temporary.
        ''' </summary>
        Public Shared Function GetStorageCardNames() As String()
            Dim names As New System.Collections.Generic.List(Of String)
            For Each dir As System.IO.DirectoryInfo In New System.IO.DirectoryInfo(System.IO.Path.GetPathRoot(System.Environment.CurrentDirectory)).GetDirectories()
                If (dir.Attributes And System.IO.FileAttributes.Temporary) = System.IO.FileAttributes.Temporary Then
                    names.Add(dir.Name)
                End If
            Next
            Return names.ToArray()
        End Function
    End Class
End Namespace
