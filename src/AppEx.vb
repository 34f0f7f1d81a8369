' Constructing an AppEx runs FormMain's message loop through ApplicationEx, blocking until that
' loop ends.
Imports OpenNETCF.Windows.Forms
Public Class AppEx
    Inherits System.Object
    Public Sub New()
        ApplicationEx.Run(New FormMain)
    End Sub
End Class
