Partial Public Class SubManualForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSubscribe = New System.Windows.Forms.Button
        Me.txtGroupName = New System.Windows.Forms.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Size = New System.Drawing.Size(216, 24)
        Me.Label1.Text = "Group name to subscribe"
        '
        'btnSubscribe
        '
        Me.btnSubscribe.Enabled = False
        Me.btnSubscribe.Location = New System.Drawing.Point(78, 84)
        Me.btnSubscribe.Size = New System.Drawing.Size(78, 24)
        Me.btnSubscribe.Text = "Subscribe"
        '
        'txtGroupName
        '
        Me.txtGroupName.Location = New System.Drawing.Point(12, 48)
        Me.txtGroupName.Size = New System.Drawing.Size(210, 21)
        Me.txtGroupName.Text = ""
        '
        'SubManualForm
        '
        Me.Controls.Add(Me.txtGroupName)
        Me.Controls.Add(Me.btnSubscribe)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Text = "Subscribe"

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

#End Region

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSubscribe As System.Windows.Forms.Button
    Friend WithEvents txtGroupName As System.Windows.Forms.TextBox
End Class
