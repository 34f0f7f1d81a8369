Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents sip As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents tvServer As System.Windows.Forms.TreeView
    Friend WithEvents tvThread As System.Windows.Forms.TreeView
    Friend WithEvents rtbArticle As System.Windows.Forms.RichTextBox
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuServer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddSvr As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSvr As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelSvr As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGetGroups As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFindNewGroups As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSubscribe As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaved As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPosted As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGroup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDownload As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewArticle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUnsub As System.Windows.Forms.MenuItem
    Friend WithEvents mnuArticle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReply As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFind As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFindNext As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelThread As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuROT13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSort As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSortAuthor As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSortSubject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSortDate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSortAsc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOption As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSelectAll As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.sip = New Microsoft.WindowsCE.Forms.InputPanel
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.tvServer = New System.Windows.Forms.TreeView
        Me.tvThread = New System.Windows.Forms.TreeView
        Me.rtbArticle = New System.Windows.Forms.RichTextBox
        FormMain.lblStatus = New System.Windows.Forms.Label
        FormMain.cmEdit = New System.Windows.Forms.ContextMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuMin = New System.Windows.Forms.MenuItem
        Me.mnuClose = New System.Windows.Forms.MenuItem
        Me.mnuServer = New System.Windows.Forms.MenuItem
        Me.mnuAddSvr = New System.Windows.Forms.MenuItem
        Me.mnuEditSvr = New System.Windows.Forms.MenuItem
        Me.mnuDelSvr = New System.Windows.Forms.MenuItem
        Me.mnuGetGroups = New System.Windows.Forms.MenuItem
        Me.mnuFindNewGroups = New System.Windows.Forms.MenuItem
        Me.mnuSubscribe = New System.Windows.Forms.MenuItem
        Me.mnuSaved = New System.Windows.Forms.MenuItem
        Me.mnuPosted = New System.Windows.Forms.MenuItem
        Me.mnuGroup = New System.Windows.Forms.MenuItem
        Me.mnuDownload = New System.Windows.Forms.MenuItem
        Me.mnuNewArticle = New System.Windows.Forms.MenuItem
        Me.mnuUnsub = New System.Windows.Forms.MenuItem
        Me.mnuArticle = New System.Windows.Forms.MenuItem
        Me.mnuReply = New System.Windows.Forms.MenuItem
        Me.mnuFind = New System.Windows.Forms.MenuItem
        Me.mnuFindNext = New System.Windows.Forms.MenuItem
        Me.mnuDelThread = New System.Windows.Forms.MenuItem
        Me.mnuSaveFile = New System.Windows.Forms.MenuItem
        Me.mnuROT13 = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuSort = New System.Windows.Forms.MenuItem
        Me.mnuSortAuthor = New System.Windows.Forms.MenuItem
        Me.mnuSortSubject = New System.Windows.Forms.MenuItem
        Me.mnuSortDate = New System.Windows.Forms.MenuItem
        Me.mnuSortAsc = New System.Windows.Forms.MenuItem
        Me.mnuOption = New System.Windows.Forms.MenuItem
        Me.mnuReg = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.mnuCut = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuPaste = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuSelectAll = New System.Windows.Forms.MenuItem
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuFile)
        Me.MainMenu1.MenuItems.Add(Me.mnuServer)
        Me.MainMenu1.MenuItems.Add(Me.mnuGroup)
        Me.MainMenu1.MenuItems.Add(Me.mnuArticle)
        Me.MainMenu1.MenuItems.Add(Me.mnuTools)
        '
        'mnuFile
        '
        Me.mnuFile.MenuItems.Add(Me.mnuMin)
        Me.mnuFile.MenuItems.Add(Me.mnuClose)
        Me.mnuFile.Text = Constant.MNU_FILE
        Me.mnuMin.Text = Constant.MNU_MIN
        Me.mnuClose.Text = Constant.MNU_CLOSE
        '
        'mnuServer
        '
        Me.mnuServer.MenuItems.Add(Me.mnuAddSvr)
        Me.mnuServer.MenuItems.Add(Me.mnuEditSvr)
        Me.mnuServer.MenuItems.Add(Me.mnuDelSvr)
        Me.mnuServer.MenuItems.Add(Me.mnuGetGroups)
        Me.mnuServer.MenuItems.Add(Me.mnuFindNewGroups)
        Me.mnuServer.MenuItems.Add(Me.mnuSubscribe)
        Me.mnuServer.MenuItems.Add(Me.mnuSaved)
        Me.mnuServer.MenuItems.Add(Me.mnuPosted)
        Me.mnuServer.Text = "Server"
        Me.mnuAddSvr.Text = "Add Server"
        Me.mnuEditSvr.Text = "Edit Server"
        Me.mnuDelSvr.Text = "Delete Server"
        Me.mnuGetGroups.Text = "Get Group List"
        Me.mnuFindNewGroups.Text = "Find New Groups"
        Me.mnuSubscribe.Text = "Subscribe"
        Me.mnuSaved.Text = "Saved Articles"
        Me.mnuPosted.Text = "Posted Articles"
        '
        'mnuGroup
        '
        Me.mnuGroup.MenuItems.Add(Me.mnuDownload)
        Me.mnuGroup.MenuItems.Add(Me.mnuNewArticle)
        Me.mnuGroup.MenuItems.Add(Me.mnuUnsub)
        Me.mnuGroup.Text = "Group"
        Me.mnuDownload.Text = "Download Articles"
        Me.mnuNewArticle.Text = "New Article"
        Me.mnuUnsub.Text = "Unsubscribe"
        '
        'mnuArticle
        '
        Me.mnuArticle.MenuItems.Add(Me.mnuReply)
        Me.mnuArticle.MenuItems.Add(Me.mnuFind)
        Me.mnuArticle.MenuItems.Add(Me.mnuFindNext)
        Me.mnuArticle.MenuItems.Add(Me.mnuDelThread)
        Me.mnuArticle.MenuItems.Add(Me.mnuSaveFile)
        Me.mnuArticle.MenuItems.Add(Me.mnuROT13)
        Me.mnuArticle.Text = "Article"
        Me.mnuReply.Text = "Reply"
        Me.mnuFind.Text = "Find"
        Me.mnuFindNext.Text = "Find Next"
        Me.mnuDelThread.Text = "Delete Thread"
        Me.mnuSaveFile.Text = "Save to File"
        Me.mnuROT13.Text = "ROT13"
        '
        'mnuTools
        '
        Me.mnuTools.MenuItems.Add(Me.mnuSort)
        Me.mnuTools.MenuItems.Add(Me.mnuOption)
        Me.mnuTools.MenuItems.Add(Me.mnuReg)
        Me.mnuTools.MenuItems.Add(Me.mnuAbout)
        Me.mnuTools.Text = "Tools"
        Me.mnuSort.MenuItems.Add(Me.mnuSortAuthor)
        Me.mnuSort.MenuItems.Add(Me.mnuSortSubject)
        Me.mnuSort.MenuItems.Add(Me.mnuSortDate)
        Me.mnuSort.MenuItems.Add(Me.mnuSortAsc)
        Me.mnuSort.Text = "Sort By"
        Me.mnuSortAuthor.Text = Constant.From
        Me.mnuSortSubject.Text = Constant.Subject
        Me.mnuSortDate.Text = Constant.PostDate
        Me.mnuSortAsc.Text = "Ascending"
        Me.mnuOption.Text = "Options"
        Me.mnuReg.Text = "Registration"
        Me.mnuAbout.Text = "About"
        '
        'cmEdit
        '
        FormMain.cmEdit.MenuItems.Add(Me.mnuCut)
        FormMain.cmEdit.MenuItems.Add(Me.mnuCopy)
        FormMain.cmEdit.MenuItems.Add(Me.mnuPaste)
        FormMain.cmEdit.MenuItems.Add(Me.mnuDelete)
        FormMain.cmEdit.MenuItems.Add(Me.mnuSelectAll)
        Me.mnuCut.Text = "Cut"
        Me.mnuCopy.Text = "Copy"
        Me.mnuPaste.Text = "Paste"
        Me.mnuDelete.Text = "Delete"
        Me.mnuSelectAll.Text = "Select All"
        '
        'tvServer
        '
        Me.tvServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvServer.HideSelection = False
        Me.tvServer.Size = New System.Drawing.Size(240, 80)
        '
        'tvThread
        '
        Me.tvThread.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvThread.HideSelection = False
        Me.tvThread.Size = New System.Drawing.Size(240, 96)
        '
        'rtbArticle
        '
        Me.rtbArticle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbArticle.BackColor = System.Drawing.Color.White
        Me.rtbArticle.ReadOnly = True
        '
        'lblStatus
        '
        FormMain.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        FormMain.lblStatus.Size = New System.Drawing.Size(240, 16)
        FormMain.lblStatus.Text = ""
        '
        'FormMain
        '
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.rtbArticle)
        Me.Controls.Add(Me.tvThread)
        Me.Controls.Add(Me.tvServer)
        Me.Controls.Add(FormMain.lblStatus)
        Me.Menu = Me.MainMenu1
        Me.Text = Constant.mainFormName

    End Sub

End Class
