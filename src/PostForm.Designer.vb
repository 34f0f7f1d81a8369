Partial Public Class PostForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents txtGroup As System.Windows.Forms.TextBox
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuSend As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblGroup = New System.Windows.Forms.Label
        Me.lblSubject = New System.Windows.Forms.Label
        Me.txtGroup = New System.Windows.Forms.TextBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.txtBody = New System.Windows.Forms.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuSend = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        '
        'lblGroup
        '
        Me.lblGroup.Location = New System.Drawing.Point(0, 2)
        Me.lblGroup.Size = New System.Drawing.Size(56, 20)
        Me.lblGroup.Text = "Group:"
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(0, 26)
        Me.lblSubject.Size = New System.Drawing.Size(56, 20)
        Me.lblSubject.Text = "Subject:"
        '
        'txtGroup
        '
        Me.txtGroup.Location = New System.Drawing.Point(56, 0)
        Me.txtGroup.Size = New System.Drawing.Size(184, 21)
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(56, 24)
        Me.txtSubject.Size = New System.Drawing.Size(184, 21)
        '
        'txtBody
        '
        Me.txtBody.Location = New System.Drawing.Point(0, 48)
        Me.txtBody.Multiline = True
        Me.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBody.Size = New System.Drawing.Size(240, 220)
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuSend)
        Me.MainMenu1.MenuItems.Add(Me.mnuSave)
        Me.mnuSend.Text = "Send"
        Me.mnuSave.Text = "Save"
        '
        'PostForm
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.txtBody)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.txtGroup)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.lblGroup)
        Me.Menu = Me.MainMenu1
        Me.Text = "Post"

    End Sub

End Class
