Partial Class FindForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnCls As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents radioUp As System.Windows.Forms.RadioButton
    Friend WithEvents radioDown As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkSearchAuthor As System.Windows.Forms.CheckBox
    Friend WithEvents chkSearchSubject As System.Windows.Forms.CheckBox
    Friend WithEvents chkSearchBody As System.Windows.Forms.CheckBox
    Friend WithEvents chkSearchMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkSearchWholeWord As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FindForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkSearchAuthor = New System.Windows.Forms.CheckBox
        Me.chkSearchSubject = New System.Windows.Forms.CheckBox
        Me.chkSearchBody = New System.Windows.Forms.CheckBox
        Me.chkSearchMatchCase = New System.Windows.Forms.CheckBox
        Me.chkSearchWholeWord = New System.Windows.Forms.CheckBox
        Me.btnCls = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.radioUp = New System.Windows.Forms.RadioButton
        Me.radioDown = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.Text = "Search:"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(80, 16)
        Me.txtSearch.Size = New System.Drawing.Size(144, 21)
        Me.txtSearch.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.Text = "Search in:"
        '
        'chkSearchAuthor
        '
        Me.chkSearchAuthor.Location = New System.Drawing.Point(8, 72)
        Me.chkSearchAuthor.Size = New System.Drawing.Size(64, 20)
        Me.chkSearchAuthor.Text = "Author"
        '
        'chkSearchSubject
        '
        Me.chkSearchSubject.Location = New System.Drawing.Point(80, 72)
        Me.chkSearchSubject.Size = New System.Drawing.Size(72, 20)
        Me.chkSearchSubject.Text = "Subject"
        '
        'chkSearchBody
        '
        Me.chkSearchBody.Location = New System.Drawing.Point(168, 72)
        Me.chkSearchBody.Size = New System.Drawing.Size(56, 20)
        Me.chkSearchBody.Text = "Body"
        '
        'chkSearchMatchCase
        '
        Me.chkSearchMatchCase.Location = New System.Drawing.Point(8, 96)
        Me.chkSearchMatchCase.Size = New System.Drawing.Size(136, 24)
        Me.chkSearchMatchCase.Text = "Match Case"
        '
        'chkSearchWholeWord
        '
        Me.chkSearchWholeWord.Location = New System.Drawing.Point(8, 128)
        Me.chkSearchWholeWord.Size = New System.Drawing.Size(136, 16)
        Me.chkSearchWholeWord.Text = "Whole Word Only"
        '
        'btnCls
        '
        Me.btnCls.Location = New System.Drawing.Point(80, 232)
        Me.btnCls.Size = New System.Drawing.Size(56, 24)
        Me.btnCls.Text = "Cancel"
        '
        'radioUp
        '
        Me.radioUp.Location = New System.Drawing.Point(16, 192)
        Me.radioUp.Size = New System.Drawing.Size(56, 20)
        Me.radioUp.Text = "Up"
        '
        'radioDown
        '
        Me.radioDown.Checked = True
        Me.radioDown.Location = New System.Drawing.Point(88, 192)
        Me.radioDown.Size = New System.Drawing.Size(56, 20)
        Me.radioDown.Text = "Down"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 160)
        Me.Label3.Size = New System.Drawing.Size(72, 24)
        Me.Label3.Text = "Direction:"
        '
        'FindForm
        '
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.radioDown)
        Me.Controls.Add(Me.radioUp)
        Me.Controls.Add(Me.btnCls)
        Me.Controls.Add(Me.chkSearchWholeWord)
        Me.Controls.Add(Me.chkSearchMatchCase)
        Me.Controls.Add(Me.chkSearchBody)
        Me.Controls.Add(Me.chkSearchSubject)
        Me.Controls.Add(Me.chkSearchAuthor)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Text = "Find"

    End Sub

#End Region

End Class
