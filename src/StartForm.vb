' Main shows StartForm, but StartForm's constructor first runs FormMain's loop through
' ApplicationEx and only returns when that loop ends. StartForm's Load handler then closes and
' disposes it, so Application.Run returns and the program exits.
Imports System.ComponentModel
Imports System.Drawing
Imports OpenNETCF.Windows.Forms

Public Class StartForm

#Region " Windows Form Designer generated code "

    Public Shared Sub Main()
        Application.Run(New StartForm)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        OpenNETCF.Windows.Forms.ApplicationEx.Run(New FormMain)
    End Sub

    Private Sub StartForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Close()
        Me.Dispose(True)
    End Sub

End Class
