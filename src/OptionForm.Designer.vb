Partial Class OptionForm

#Region " Windows Form Designer generated code "

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  'Do not modify the following code
  'You can modify it using the Windows Form Designer.  
  'Modifications using the code editor might result in unrecoverable errors and
  'Cannot be supported by the Form editor.
#Region "Vars"
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents tpSend As System.Windows.Forms.TabPage
  Private WithEvents sip As Microsoft.WindowsCE.Forms.InputPanel
  Friend WithEvents chkShowLines As System.Windows.Forms.CheckBox
  Friend WithEvents txtIndent As System.Windows.Forms.TextBox
  Friend WithEvents chkIncludeOriginal As System.Windows.Forms.CheckBox
  Friend WithEvents chkSavePostedArticle As System.Windows.Forms.CheckBox
  Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
  Friend WithEvents chkGetArticleBody As System.Windows.Forms.CheckBox
  Friend WithEvents tpArticleView As System.Windows.Forms.TabPage
  Friend WithEvents chkShowSubject As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowDate As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowFrom As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowReplyto As System.Windows.Forms.CheckBox
  Friend WithEvents tpWarning As System.Windows.Forms.TabPage
  Friend WithEvents tpFont As System.Windows.Forms.TabPage
  Friend WithEvents cbReplyLimitQuoteLines As System.Windows.Forms.CheckBox
  Friend WithEvents nudReplyLimitQuoteLines As System.Windows.Forms.NumericUpDown
  Friend WithEvents nudArticleLimitLineCount As System.Windows.Forms.NumericUpDown
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents chkShowOrg As System.Windows.Forms.CheckBox
  Friend WithEvents cbDLLimitArticleLine As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowNewsgroups As System.Windows.Forms.CheckBox
  Friend WithEvents cbDLLimitArticleCount As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowReference As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowMessageid As System.Windows.Forms.CheckBox
  Friend WithEvents pnlColorSubject As System.Windows.Forms.Panel
  Friend WithEvents pnlColorDate As System.Windows.Forms.Panel
  Friend WithEvents pnlColorFrom As System.Windows.Forms.Panel
  Friend WithEvents pnlColorReplyto As System.Windows.Forms.Panel
  Friend WithEvents pnlColorLines As System.Windows.Forms.Panel
  Friend WithEvents chkWarnDelThread As System.Windows.Forms.CheckBox
  Friend WithEvents chkWarnDelSvr As System.Windows.Forms.CheckBox
  Friend WithEvents chkWarnFindNewGroup As System.Windows.Forms.CheckBox
  Friend WithEvents chkWarnAbandonNewArticle As System.Windows.Forms.CheckBox
  Friend WithEvents cbDeleteExpireArticle As System.Windows.Forms.CheckBox
  Friend WithEvents pnlColorOrg As System.Windows.Forms.Panel
  Friend WithEvents nudArticleExpire As System.Windows.Forms.NumericUpDown
  Friend WithEvents pnlColorNewsgroups As System.Windows.Forms.Panel
  Friend WithEvents pnlColorReference As System.Windows.Forms.Panel
  Friend WithEvents pnlColorMessageid As System.Windows.Forms.Panel
  Friend WithEvents chkWarnAbandonNewSvr As System.Windows.Forms.CheckBox
  Friend WithEvents tpDownload As System.Windows.Forms.TabPage
  Friend WithEvents nudDLArticleCount As System.Windows.Forms.NumericUpDown
  Friend WithEvents cbDLNewestArticle As System.Windows.Forms.CheckBox
  Friend WithEvents Label12 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents treeFont As System.Windows.Forms.TreeView
  Friend WithEvents cbFontSizeThread As System.Windows.Forms.ComboBox
  Friend WithEvents cbFontSizeArticle As System.Windows.Forms.ComboBox
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents cbFontSizeSvrGroup As System.Windows.Forms.ComboBox
  Friend WithEvents cbFontNameThread As System.Windows.Forms.ComboBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents cbFontNameArticle As System.Windows.Forms.ComboBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents cbFontNameSvrGroup As System.Windows.Forms.ComboBox
  Friend WithEvents btnFontDefault As System.Windows.Forms.Button
  Friend WithEvents chkWarnSearchArticleBody As System.Windows.Forms.CheckBox
#End Region
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OptionForm))
    Me.TabControl1 = New System.Windows.Forms.TabControl
    Me.tpDownload = New System.Windows.Forms.TabPage
    Me.nudArticleLimitLineCount = New System.Windows.Forms.NumericUpDown
    Me.cbDLLimitArticleLine = New System.Windows.Forms.CheckBox
    Me.cbDLLimitArticleCount = New System.Windows.Forms.CheckBox
    Me.cbDLNewestArticle = New System.Windows.Forms.CheckBox
    Me.nudDLArticleCount = New System.Windows.Forms.NumericUpDown
    Me.chkGetArticleBody = New System.Windows.Forms.CheckBox
    Me.tpFont = New System.Windows.Forms.TabPage
    Me.treeFont = New System.Windows.Forms.TreeView
    Me.btnFontDefault = New System.Windows.Forms.Button
    Me.cbFontSizeThread = New System.Windows.Forms.ComboBox
    Me.cbFontSizeArticle = New System.Windows.Forms.ComboBox
    Me.cbFontSizeSvrGroup = New System.Windows.Forms.ComboBox
    Me.cbFontNameThread = New System.Windows.Forms.ComboBox
    Me.cbFontNameArticle = New System.Windows.Forms.ComboBox
    Me.cbFontNameSvrGroup = New System.Windows.Forms.ComboBox
    Me.Label10 = New System.Windows.Forms.Label
    Me.Label9 = New System.Windows.Forms.Label
    Me.Label8 = New System.Windows.Forms.Label
    Me.tpArticleView = New System.Windows.Forms.TabPage
    Me.pnlColorReference = New System.Windows.Forms.Panel
    Me.pnlColorNewsgroups = New System.Windows.Forms.Panel
    Me.pnlColorOrg = New System.Windows.Forms.Panel
    Me.pnlColorSubject = New System.Windows.Forms.Panel
    Me.chkShowMessageid = New System.Windows.Forms.CheckBox
    Me.chkShowReference = New System.Windows.Forms.CheckBox
    Me.chkShowNewsgroups = New System.Windows.Forms.CheckBox
    Me.chkShowOrg = New System.Windows.Forms.CheckBox
    Me.chkShowLines = New System.Windows.Forms.CheckBox
    Me.chkShowReplyto = New System.Windows.Forms.CheckBox
    Me.chkShowFrom = New System.Windows.Forms.CheckBox
    Me.chkShowDate = New System.Windows.Forms.CheckBox
    Me.chkShowSubject = New System.Windows.Forms.CheckBox
    Me.pnlColorDate = New System.Windows.Forms.Panel
    Me.pnlColorFrom = New System.Windows.Forms.Panel
    Me.pnlColorReplyto = New System.Windows.Forms.Panel
    Me.pnlColorLines = New System.Windows.Forms.Panel
    Me.pnlColorMessageid = New System.Windows.Forms.Panel
    Me.tpSend = New System.Windows.Forms.TabPage
    Me.cbReplyLimitQuoteLines = New System.Windows.Forms.CheckBox
    Me.nudArticleExpire = New System.Windows.Forms.NumericUpDown
    Me.cbDeleteExpireArticle = New System.Windows.Forms.CheckBox
    Me.Label4 = New System.Windows.Forms.Label
    Me.Label12 = New System.Windows.Forms.Label
    Me.nudReplyLimitQuoteLines = New System.Windows.Forms.NumericUpDown
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.txtIndent = New System.Windows.Forms.TextBox
    Me.chkIncludeOriginal = New System.Windows.Forms.CheckBox
    Me.chkSavePostedArticle = New System.Windows.Forms.CheckBox
    Me.tpWarning = New System.Windows.Forms.TabPage
    Me.chkWarnSearchArticleBody = New System.Windows.Forms.CheckBox
    Me.chkWarnAbandonNewArticle = New System.Windows.Forms.CheckBox
    Me.chkWarnAbandonNewSvr = New System.Windows.Forms.CheckBox
    Me.chkWarnFindNewGroup = New System.Windows.Forms.CheckBox
    Me.chkWarnDelSvr = New System.Windows.Forms.CheckBox
    Me.Label7 = New System.Windows.Forms.Label
    Me.chkWarnDelThread = New System.Windows.Forms.CheckBox
    Me.MainMenu1 = New System.Windows.Forms.MainMenu
    Me.TabControl1.Controls.Add(Me.tpDownload)
    Me.TabControl1.Controls.Add(Me.tpFont)
    Me.TabControl1.Controls.Add(Me.tpArticleView)
    Me.TabControl1.Controls.Add(Me.tpSend)
    Me.TabControl1.Controls.Add(Me.tpWarning)
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(240, 272)
    Me.tpDownload.Controls.Add(Me.nudArticleLimitLineCount)
    Me.tpDownload.Controls.Add(Me.cbDLLimitArticleLine)
    Me.tpDownload.Controls.Add(Me.cbDLLimitArticleCount)
    Me.tpDownload.Controls.Add(Me.cbDLNewestArticle)
    Me.tpDownload.Controls.Add(Me.nudDLArticleCount)
    Me.tpDownload.Controls.Add(Me.chkGetArticleBody)
    Me.tpDownload.Location = New System.Drawing.Point(4, 4)
    Me.tpDownload.Size = New System.Drawing.Size(232, 247)
    Me.tpDownload.Text = "Download"
    Me.nudArticleLimitLineCount.Location = New System.Drawing.Point(16, 168)
    Me.nudArticleLimitLineCount.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
    Me.nudArticleLimitLineCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudArticleLimitLineCount.Size = New System.Drawing.Size(96, 21)
    Me.nudArticleLimitLineCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
    Me.cbDLLimitArticleLine.Location = New System.Drawing.Point(8, 136)
    Me.cbDLLimitArticleLine.Size = New System.Drawing.Size(208, 24)
    Me.cbDLLimitArticleLine.Text = "Article's line limit"
    Me.cbDLLimitArticleCount.Location = New System.Drawing.Point(8, 8)
    Me.cbDLLimitArticleCount.Size = New System.Drawing.Size(144, 24)
    Me.cbDLLimitArticleCount.Text = "Articles count limit"
    Me.cbDLNewestArticle.Location = New System.Drawing.Point(8, 104)
    Me.cbDLNewestArticle.Size = New System.Drawing.Size(208, 24)
    Me.cbDLNewestArticle.Text = "Download newest article"
    Me.nudDLArticleCount.Location = New System.Drawing.Point(16, 40)
    Me.nudDLArticleCount.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
    Me.nudDLArticleCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudDLArticleCount.Size = New System.Drawing.Size(96, 21)
    Me.nudDLArticleCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
    Me.chkGetArticleBody.Location = New System.Drawing.Point(8, 72)
    Me.chkGetArticleBody.Size = New System.Drawing.Size(208, 24)
    Me.chkGetArticleBody.Text = "Download article body"
    Me.tpFont.Controls.Add(Me.treeFont)
    Me.tpFont.Controls.Add(Me.btnFontDefault)
    Me.tpFont.Controls.Add(Me.cbFontSizeThread)
    Me.tpFont.Controls.Add(Me.cbFontSizeArticle)
    Me.tpFont.Controls.Add(Me.cbFontSizeSvrGroup)
    Me.tpFont.Controls.Add(Me.cbFontNameThread)
    Me.tpFont.Controls.Add(Me.cbFontNameArticle)
    Me.tpFont.Controls.Add(Me.cbFontNameSvrGroup)
    Me.tpFont.Controls.Add(Me.Label10)
    Me.tpFont.Controls.Add(Me.Label9)
    Me.tpFont.Controls.Add(Me.Label8)
    Me.tpFont.Location = New System.Drawing.Point(4, 4)
    Me.tpFont.Size = New System.Drawing.Size(232, 247)
    Me.tpFont.Text = "Font"
    Me.treeFont.ImageIndex = -1
    Me.treeFont.Location = New System.Drawing.Point(78, 198)
    Me.treeFont.SelectedImageIndex = -1
    Me.treeFont.Size = New System.Drawing.Size(42, 18)
    Me.treeFont.Visible = False
    Me.btnFontDefault.Location = New System.Drawing.Point(78, 132)
    Me.btnFontDefault.Size = New System.Drawing.Size(72, 24)
    Me.btnFontDefault.Text = "Default"
    Me.cbFontSizeThread.Items.Add("4")
    Me.cbFontSizeThread.Items.Add("5")
    Me.cbFontSizeThread.Items.Add("6")
    Me.cbFontSizeThread.Items.Add("7")
    Me.cbFontSizeThread.Items.Add("8")
    Me.cbFontSizeThread.Items.Add("9")
    Me.cbFontSizeThread.Items.Add("10")
    Me.cbFontSizeThread.Items.Add("11")
    Me.cbFontSizeThread.Items.Add("12")
    Me.cbFontSizeThread.Items.Add("13")
    Me.cbFontSizeThread.Items.Add("14")
    Me.cbFontSizeThread.Location = New System.Drawing.Point(162, 48)
    Me.cbFontSizeThread.Size = New System.Drawing.Size(60, 20)
    Me.cbFontSizeArticle.Items.Add("4")
    Me.cbFontSizeArticle.Items.Add("5")
    Me.cbFontSizeArticle.Items.Add("6")
    Me.cbFontSizeArticle.Items.Add("7")
    Me.cbFontSizeArticle.Items.Add("8")
    Me.cbFontSizeArticle.Items.Add("9")
    Me.cbFontSizeArticle.Items.Add("10")
    Me.cbFontSizeArticle.Items.Add("11")
    Me.cbFontSizeArticle.Items.Add("12")
    Me.cbFontSizeArticle.Items.Add("13")
    Me.cbFontSizeArticle.Items.Add("14")
    Me.cbFontSizeArticle.Location = New System.Drawing.Point(162, 78)
    Me.cbFontSizeArticle.Size = New System.Drawing.Size(60, 20)
    Me.cbFontSizeSvrGroup.Items.Add("4")
    Me.cbFontSizeSvrGroup.Items.Add("5")
    Me.cbFontSizeSvrGroup.Items.Add("6")
    Me.cbFontSizeSvrGroup.Items.Add("7")
    Me.cbFontSizeSvrGroup.Items.Add("8")
    Me.cbFontSizeSvrGroup.Items.Add("9")
    Me.cbFontSizeSvrGroup.Items.Add("10")
    Me.cbFontSizeSvrGroup.Items.Add("11")
    Me.cbFontSizeSvrGroup.Items.Add("12")
    Me.cbFontSizeSvrGroup.Items.Add("13")
    Me.cbFontSizeSvrGroup.Items.Add("14")
    Me.cbFontSizeSvrGroup.Location = New System.Drawing.Point(162, 18)
    Me.cbFontSizeSvrGroup.Size = New System.Drawing.Size(60, 20)
    Me.cbFontNameThread.Items.Add("Tahoma")
    Me.cbFontNameThread.Items.Add("Courier")
    Me.cbFontNameThread.Location = New System.Drawing.Point(78, 48)
    Me.cbFontNameThread.Size = New System.Drawing.Size(72, 20)
    Me.cbFontNameArticle.Items.Add("Tahoma")
    Me.cbFontNameArticle.Items.Add("Courier")
    Me.cbFontNameArticle.Location = New System.Drawing.Point(78, 78)
    Me.cbFontNameArticle.Size = New System.Drawing.Size(72, 20)
    Me.cbFontNameSvrGroup.Items.Add("Tahoma")
    Me.cbFontNameSvrGroup.Items.Add("Courier")
    Me.cbFontNameSvrGroup.Location = New System.Drawing.Point(78, 18)
    Me.cbFontNameSvrGroup.Size = New System.Drawing.Size(72, 20)
    Me.Label10.Location = New System.Drawing.Point(6, 48)
    Me.Label10.Size = New System.Drawing.Size(54, 18)
    Me.Label10.Text = "Thread:"
    Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.Label9.Location = New System.Drawing.Point(6, 78)
    Me.Label9.Size = New System.Drawing.Size(54, 18)
    Me.Label9.Text = "Article:"
    Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.Label8.Location = New System.Drawing.Point(6, 18)
    Me.Label8.Size = New System.Drawing.Size(54, 18)
    Me.Label8.Text = "Group:"
    Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
    Me.tpArticleView.Controls.Add(Me.pnlColorReference)
    Me.tpArticleView.Controls.Add(Me.pnlColorNewsgroups)
    Me.tpArticleView.Controls.Add(Me.pnlColorOrg)
    Me.tpArticleView.Controls.Add(Me.pnlColorSubject)
    Me.tpArticleView.Controls.Add(Me.chkShowMessageid)
    Me.tpArticleView.Controls.Add(Me.chkShowReference)
    Me.tpArticleView.Controls.Add(Me.chkShowNewsgroups)
    Me.tpArticleView.Controls.Add(Me.chkShowOrg)
    Me.tpArticleView.Controls.Add(Me.chkShowLines)
    Me.tpArticleView.Controls.Add(Me.chkShowReplyto)
    Me.tpArticleView.Controls.Add(Me.chkShowFrom)
    Me.tpArticleView.Controls.Add(Me.chkShowDate)
    Me.tpArticleView.Controls.Add(Me.chkShowSubject)
    Me.tpArticleView.Controls.Add(Me.pnlColorDate)
    Me.tpArticleView.Controls.Add(Me.pnlColorFrom)
    Me.tpArticleView.Controls.Add(Me.pnlColorReplyto)
    Me.tpArticleView.Controls.Add(Me.pnlColorLines)
    Me.tpArticleView.Controls.Add(Me.pnlColorMessageid)
    Me.tpArticleView.Location = New System.Drawing.Point(4, 4)
    Me.tpArticleView.Size = New System.Drawing.Size(232, 247)
    Me.tpArticleView.Text = "Color"
    Me.pnlColorReference.BackColor = System.Drawing.Color.Black
    Me.pnlColorReference.Enabled = False
    Me.pnlColorReference.Location = New System.Drawing.Point(168, 180)
    Me.pnlColorReference.Size = New System.Drawing.Size(54, 18)
    Me.pnlColorReference.Visible = False
    Me.pnlColorNewsgroups.BackColor = System.Drawing.Color.Black
    Me.pnlColorNewsgroups.Location = New System.Drawing.Point(168, 108)
    Me.pnlColorNewsgroups.Size = New System.Drawing.Size(54, 18)
    Me.pnlColorOrg.BackColor = System.Drawing.Color.Black
    Me.pnlColorOrg.Enabled = False
    Me.pnlColorOrg.Location = New System.Drawing.Point(168, 132)
    Me.pnlColorOrg.Size = New System.Drawing.Size(54, 18)
    Me.pnlColorOrg.Visible = False
    Me.pnlColorSubject.BackColor = System.Drawing.Color.Black
    Me.pnlColorSubject.Location = New System.Drawing.Point(168, 12)
    Me.pnlColorSubject.Size = New System.Drawing.Size(54, 20)
    Me.chkShowMessageid.Location = New System.Drawing.Point(18, 84)
    Me.chkShowMessageid.Size = New System.Drawing.Size(126, 20)
    Me.chkShowMessageid.Text = "Show Message-ID"
    Me.chkShowReference.Location = New System.Drawing.Point(18, 180)
    Me.chkShowReference.Size = New System.Drawing.Size(126, 20)
    Me.chkShowReference.Text = "Show Reference"
    Me.chkShowReference.Visible = False
    Me.chkShowNewsgroups.Location = New System.Drawing.Point(18, 108)
    Me.chkShowNewsgroups.Size = New System.Drawing.Size(126, 20)
    Me.chkShowNewsgroups.Text = "Show Newsgroups"
    Me.chkShowOrg.Location = New System.Drawing.Point(18, 132)
    Me.chkShowOrg.Size = New System.Drawing.Size(126, 20)
    Me.chkShowOrg.Text = "Show Organization"
    Me.chkShowOrg.Visible = False
    Me.chkShowLines.Location = New System.Drawing.Point(18, 156)
    Me.chkShowLines.Size = New System.Drawing.Size(126, 20)
    Me.chkShowLines.Text = "Show lines"
    Me.chkShowLines.Visible = False
    Me.chkShowReplyto.Location = New System.Drawing.Point(18, 204)
    Me.chkShowReplyto.Size = New System.Drawing.Size(126, 20)
    Me.chkShowReplyto.Text = "Show Reply-To"
    Me.chkShowReplyto.Visible = False
    Me.chkShowFrom.Location = New System.Drawing.Point(18, 60)
    Me.chkShowFrom.Size = New System.Drawing.Size(126, 20)
    Me.chkShowFrom.Text = "Show From"
    Me.chkShowDate.Location = New System.Drawing.Point(18, 36)
    Me.chkShowDate.Size = New System.Drawing.Size(126, 20)
    Me.chkShowDate.Text = "Show Date"
    Me.chkShowSubject.Location = New System.Drawing.Point(18, 12)
    Me.chkShowSubject.Size = New System.Drawing.Size(126, 20)
    Me.chkShowSubject.Text = "Show Subject"
    Me.pnlColorDate.BackColor = System.Drawing.Color.Black
    Me.pnlColorDate.Location = New System.Drawing.Point(168, 36)
    Me.pnlColorDate.Size = New System.Drawing.Size(54, 20)
    Me.pnlColorFrom.BackColor = System.Drawing.Color.Black
    Me.pnlColorFrom.Location = New System.Drawing.Point(168, 60)
    Me.pnlColorFrom.Size = New System.Drawing.Size(54, 20)
    Me.pnlColorReplyto.BackColor = System.Drawing.Color.Black
    Me.pnlColorReplyto.Location = New System.Drawing.Point(168, 204)
    Me.pnlColorReplyto.Size = New System.Drawing.Size(54, 20)
    Me.pnlColorReplyto.Visible = False
    Me.pnlColorLines.BackColor = System.Drawing.Color.Black
    Me.pnlColorLines.Enabled = False
    Me.pnlColorLines.Location = New System.Drawing.Point(168, 156)
    Me.pnlColorLines.Size = New System.Drawing.Size(54, 18)
    Me.pnlColorLines.Visible = False
    Me.pnlColorMessageid.BackColor = System.Drawing.Color.Black
    Me.pnlColorMessageid.Location = New System.Drawing.Point(168, 84)
    Me.pnlColorMessageid.Size = New System.Drawing.Size(54, 18)
    Me.tpSend.Controls.Add(Me.cbReplyLimitQuoteLines)
    Me.tpSend.Controls.Add(Me.nudArticleExpire)
    Me.tpSend.Controls.Add(Me.cbDeleteExpireArticle)
    Me.tpSend.Controls.Add(Me.Label4)
    Me.tpSend.Controls.Add(Me.Label12)
    Me.tpSend.Controls.Add(Me.nudReplyLimitQuoteLines)
    Me.tpSend.Controls.Add(Me.Label2)
    Me.tpSend.Controls.Add(Me.Label1)
    Me.tpSend.Controls.Add(Me.txtIndent)
    Me.tpSend.Controls.Add(Me.chkIncludeOriginal)
    Me.tpSend.Controls.Add(Me.chkSavePostedArticle)
    Me.tpSend.Location = New System.Drawing.Point(4, 4)
    Me.tpSend.Size = New System.Drawing.Size(232, 247)
    Me.tpSend.Text = "Article"
    Me.cbReplyLimitQuoteLines.Location = New System.Drawing.Point(16, 104)
    Me.cbReplyLimitQuoteLines.Size = New System.Drawing.Size(96, 24)
    Me.cbReplyLimitQuoteLines.Text = "Quote lines limit"
    Me.nudArticleExpire.Location = New System.Drawing.Point(16, 176)
    Me.nudArticleExpire.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
    Me.nudArticleExpire.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudArticleExpire.Size = New System.Drawing.Size(80, 21)
    Me.nudArticleExpire.Value = New Decimal(New Integer() {1, 0, 0, 0})
    Me.cbDeleteExpireArticle.Location = New System.Drawing.Point(8, 144)
    Me.cbDeleteExpireArticle.Size = New System.Drawing.Size(208, 24)
    Me.cbDeleteExpireArticle.Text = "Delete expire article after"
    Me.Label4.Location = New System.Drawing.Point(120, 176)
    Me.Label4.Size = New System.Drawing.Size(48, 24)
    Me.Label4.Text = "day(s) "
    Me.Label12.Location = New System.Drawing.Point(192, 104)
    Me.Label12.Size = New System.Drawing.Size(40, 24)
    Me.Label12.Text = "lines"
    Me.nudReplyLimitQuoteLines.Location = New System.Drawing.Point(120, 104)
    Me.nudReplyLimitQuoteLines.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
    Me.nudReplyLimitQuoteLines.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudReplyLimitQuoteLines.Size = New System.Drawing.Size(56, 21)
    Me.nudReplyLimitQuoteLines.Value = New Decimal(New Integer() {999, 0, 0, 0})
    Me.Label2.Location = New System.Drawing.Point(96, 72)
    Me.Label2.Size = New System.Drawing.Size(64, 24)
    Me.Label2.Text = "to indent"
    Me.Label1.Location = New System.Drawing.Point(16, 72)
    Me.Label1.Size = New System.Drawing.Size(32, 24)
    Me.Label1.Text = "Use"
    Me.txtIndent.Location = New System.Drawing.Point(64, 72)
    Me.txtIndent.MaxLength = 3
    Me.txtIndent.Size = New System.Drawing.Size(24, 21)
    Me.txtIndent.Text = ""
    Me.chkIncludeOriginal.Location = New System.Drawing.Point(8, 40)
    Me.chkIncludeOriginal.Size = New System.Drawing.Size(224, 24)
    Me.chkIncludeOriginal.Text = "Include original article in reply"
    Me.chkSavePostedArticle.Location = New System.Drawing.Point(8, 8)
    Me.chkSavePostedArticle.Size = New System.Drawing.Size(216, 24)
    Me.chkSavePostedArticle.Text = "Save posted articles "
    Me.tpWarning.Controls.Add(Me.chkWarnSearchArticleBody)
    Me.tpWarning.Controls.Add(Me.chkWarnAbandonNewArticle)
    Me.tpWarning.Controls.Add(Me.chkWarnAbandonNewSvr)
    Me.tpWarning.Controls.Add(Me.chkWarnFindNewGroup)
    Me.tpWarning.Controls.Add(Me.chkWarnDelSvr)
    Me.tpWarning.Controls.Add(Me.Label7)
    Me.tpWarning.Controls.Add(Me.chkWarnDelThread)
    Me.tpWarning.Location = New System.Drawing.Point(4, 4)
    Me.tpWarning.Size = New System.Drawing.Size(232, 247)
    Me.tpWarning.Text = "Warnings"
    Me.chkWarnSearchArticleBody.Checked = True
    Me.chkWarnSearchArticleBody.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkWarnSearchArticleBody.Location = New System.Drawing.Point(12, 168)
    Me.chkWarnSearchArticleBody.Size = New System.Drawing.Size(204, 18)
    Me.chkWarnSearchArticleBody.Text = "Search article body"
    Me.chkWarnAbandonNewArticle.Checked = True
    Me.chkWarnAbandonNewArticle.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkWarnAbandonNewArticle.Location = New System.Drawing.Point(12, 114)
    Me.chkWarnAbandonNewArticle.Size = New System.Drawing.Size(204, 18)
    Me.chkWarnAbandonNewArticle.Text = "Abandon new article"
    Me.chkWarnAbandonNewSvr.Checked = True
    Me.chkWarnAbandonNewSvr.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkWarnAbandonNewSvr.Location = New System.Drawing.Point(12, 144)
    Me.chkWarnAbandonNewSvr.Size = New System.Drawing.Size(204, 18)
    Me.chkWarnAbandonNewSvr.Text = "Abandon new server"
    Me.chkWarnFindNewGroup.Checked = True
    Me.chkWarnFindNewGroup.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkWarnFindNewGroup.Location = New System.Drawing.Point(12, 90)
    Me.chkWarnFindNewGroup.Size = New System.Drawing.Size(204, 18)
    Me.chkWarnFindNewGroup.Text = "Find new groups"
    Me.chkWarnDelSvr.Checked = True
    Me.chkWarnDelSvr.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkWarnDelSvr.Location = New System.Drawing.Point(12, 66)
    Me.chkWarnDelSvr.Size = New System.Drawing.Size(204, 18)
    Me.chkWarnDelSvr.Text = "Delete Server"
    Me.Label7.Location = New System.Drawing.Point(12, 12)
    Me.Label7.Size = New System.Drawing.Size(198, 24)
    Me.Label7.Text = "Display a warning when:"
    Me.chkWarnDelThread.Checked = True
    Me.chkWarnDelThread.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkWarnDelThread.Location = New System.Drawing.Point(12, 42)
    Me.chkWarnDelThread.Size = New System.Drawing.Size(204, 18)
    Me.chkWarnDelThread.Text = "Delete Thread"
    Me.Controls.Add(Me.TabControl1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Menu = Me.MainMenu1
    Me.Text = "Option"

  End Sub
#End Region

End Class
