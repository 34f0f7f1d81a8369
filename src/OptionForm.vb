' Options dialog that copies settings from the shared Config.instant object into its controls when
' the form loads. It keeps dependent inputs enabled or disabled to match their checkboxes, and
' writes the controls back to Config.instant when the form closes. initGUI runs from the Load
' handler and ends with check, and each limit checkbox's CheckStateChanged handler calls check
' again. Colors work differently: a click on a color panel opens the one shared ColorDialog and
' stores an accepted color in Config.instant at once rather than on close. Font choices fall back
' to the tree control's font when no font size has been saved.
Option Explicit On 

Imports System.Data.SqlServerCe
Imports System.ComponentModel
Imports InTheHand.Windows.Forms
Imports Microsoft.WindowsCE.Forms


Public Class OptionForm
  Inherits System.Windows.Forms.Form

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  ''' <summary>
  ''' One ColorDialog is shared by all nine color panel handlers; each handler loads it with that
  ''' field's stored color before showing it, so the dialog opens on the current value.
  ''' </summary>
  Private cd As New ColorDialog

#Region "Path"

  Private Sub chkIncludeOriginal_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeOriginal.CheckStateChanged
    Call check()
  End Sub

  Public Overridable ReadOnly Property Handle() As IntPtr
    Get
      Return Handle
    End Get
  End Property

#End Region
  ''' <summary>
  ''' Fills every control from Config.instant; it runs once from the Load handler, and OnClosing
  ''' reads the same controls back into the same Config members.
  ''' </summary>
  Private Sub initGUI()
#Region "Send"
    chkSavePostedArticle.Checked = Config.instant.isSavePostedArticle
    chkIncludeOriginal.Checked = Config.instant.isQuoteOriginal
    ' The indent prefix typed here is saved verbatim as Config.instant.indentString on close, so
    ' this caps it at three characters.
    txtIndent.MaxLength = 3
    txtIndent.Text = Config.instant.indentString
    cbReplyLimitQuoteLines.Checked = Config.instant.isLimitQuoteLinesCount
    ' Numeric boxes are filled through their Text as strings; OnClosing converts that text back
    ' with CInt.
    nudReplyLimitQuoteLines.Text = CStr(Config.instant.limitQuoteLinesCount)
    cbDeleteExpireArticle.Checked = Config.instant.isDeleteExpireArticle
    nudArticleExpire.Text = CStr(Config.instant.deleteArticeExpireDay)
    cbDLLimitArticleCount.Checked = Config.instant.isLimitDownloadArticleCount
    nudDLArticleCount.Text = CStr(Config.instant.downloadArticleLimitCount)
    chkGetArticleBody.Checked = Config.instant.isDownloadArticleBody
    cbDLNewestArticle.Checked = Config.instant.isDownloadNewestArticle
    cbDLLimitArticleLine.Checked = Config.instant.isLimitDownloadArticleLinesCount
    nudArticleLimitLineCount.Text = CStr(Config.instant.downloadArticleLimitLinesCount)
#End Region
#Region "Warnings"
    chkWarnAbandonNewArticle.Checked = Config.instant.isWarnAbandonNewArticle
    chkWarnAbandonNewSvr.Checked = Config.instant.isWarnAbandonNewSvr
    chkWarnDelSvr.Checked = Config.instant.isWarnDelSvr
    chkWarnDelThread.Checked = Config.instant.isWarnDelThread
    chkWarnFindNewGroup.Checked = Config.instant.isWarnFindNewGroup
    chkWarnSearchArticleBody.Checked = Config.instant.isWarnSearchBody
#End Region
#Region "Article and Thread show"
    chkShowSubject.Checked = Config.instant.isShowSubject
    chkShowFrom.Checked = Config.instant.isShowFrom
    chkShowOrg.Checked = Config.instant.isShowOrg
    chkShowLines.Checked = Config.instant.isShowLines
    chkShowReplyto.Checked = Config.instant.isShowReplyto
    chkShowMessageid.Checked = Config.instant.isShowMessageid
    chkShowReference.Checked = Config.instant.isShowReference
    chkShowDate.Checked = Config.instant.isShowDate
    chkShowNewsgroups.Checked = Config.instant.isShowNewsgroups

    pnlColorSubject.BackColor = Color.FromArgb(Config.instant.colorSubject)
    pnlColorFrom.BackColor = Color.FromArgb(Config.instant.colorFrom)
    pnlColorOrg.BackColor = Color.FromArgb(Config.instant.colorOrg)
    pnlColorLines.BackColor = Color.FromArgb(Config.instant.colorLines)
    pnlColorReplyto.BackColor = Color.FromArgb(Config.instant.colorReplyto)
    pnlColorMessageid.BackColor = Color.FromArgb(Config.instant.colorMessageid)
    pnlColorReference.BackColor = Color.FromArgb(Config.instant.colorReference)
    pnlColorDate.BackColor = Color.FromArgb(Config.instant.colorDate)
    pnlColorNewsgroups.BackColor = Color.FromArgb(Config.instant.colorNewsgroups)
#End Region
#Region "Font"
    ' Adds the tree control's own font name to the top of all three font lists unless it is Tahoma
    ' or Courier, so index 0 holds it; for example a tree font named Arial becomes item 0, which
    ' setDefaultFont then selects.
    If Not treeFont.Font.Name.Equals("Tahoma") AndAlso Not treeFont.Font.Name.Equals("Courier") Then
      cbFontNameArticle.Items.Insert(0, treeFont.Font.Name)
      cbFontNameThread.Items.Insert(0, treeFont.Font.Name)
      cbFontNameSvrGroup.Items.Insert(0, treeFont.Font.Name)
    End If
    ' A stored tree font size above zero marks the font settings as saved before; zero or less
    ' means none were saved, and the defaults are taken from treeFont instead.
    If Config.instant.fontSizeTreeSvrGroup > 0 Then
      cbFontNameArticle.SelectedItem = Config.instant.fontNameArticle
      cbFontNameSvrGroup.SelectedItem = Config.instant.fontNameTreeSvrGroup
      cbFontNameThread.SelectedItem = Config.instant.fontNameTreeThread
      cbFontSizeArticle.SelectedItem = CStr(Config.instant.fontSizeArticle)
      cbFontSizeThread.SelectedItem = CStr(Config.instant.fontSizeTreeThread)
      cbFontSizeSvrGroup.SelectedItem = CStr(Config.instant.fontSizeTreeSvrGroup)
    Else
      Call setDefaultFont()
    End If
#End Region
    ' Runs after all values are loaded so the enabled state of each dependent input matches its
    ' freshly set checkbox.
    Call check()
  End Sub

  ''' <summary>
  ''' Selects item 0 in each font name list and the tree control's font size in each size list; it
  ''' only changes the combo boxes, and Config.instant receives the values when the form closes.
  ''' </summary>
  Private Sub setDefaultFont()
#Region "Font"
    cbFontNameArticle.SelectedIndex = 0
    cbFontNameSvrGroup.SelectedIndex = 0
    cbFontNameThread.SelectedIndex = 0

    ' The size is a Single turned into text, so a 9-point font gives "9"; the selection changes
    ' only if the size list holds exactly that string.
    cbFontSizeArticle.SelectedItem = CStr(treeFont.Font.Size)
    cbFontSizeThread.SelectedItem = CStr(treeFont.Font.Size)
    cbFontSizeSvrGroup.SelectedItem = CStr(treeFont.Font.Size)
#End Region
  End Sub

  ''' <summary>
  ''' Enables each numeric input only while its controlling checkbox is checked; it reads only the
  ''' checkboxes, so it can be called any number of times.
  ''' </summary>
  Private Sub check()
#Region "Send"
    If chkIncludeOriginal.Checked Then
      txtIndent.Enabled = True
      cbReplyLimitQuoteLines.Enabled = True
      nudReplyLimitQuoteLines.Enabled = True
    Else
      txtIndent.Enabled = False
      cbReplyLimitQuoteLines.Enabled = False
      nudReplyLimitQuoteLines.Enabled = False
    End If
    ' This test runs after the quote block above, so whether the quote line count box ends up
    ' enabled depends only on this checkbox.
    If cbReplyLimitQuoteLines.Checked Then
      nudReplyLimitQuoteLines.Enabled = True
    Else
      nudReplyLimitQuoteLines.Enabled = False
    End If
    If cbDeleteExpireArticle.Checked Then
      nudArticleExpire.Enabled = True
    Else
      nudArticleExpire.Enabled = False
    End If
#End Region
#Region "Download"
    If cbDLLimitArticleCount.Checked Then
      nudDLArticleCount.Enabled = True
    Else
      nudDLArticleCount.Enabled = False
    End If
    If cbDLLimitArticleLine.Checked Then
      nudArticleLimitLineCount.Enabled = True
    Else
      nudArticleLimitLineCount.Enabled = False
    End If
#End Region
  End Sub

  ''' <summary>
  ''' Copies every control back into Config.instant each time the form closes, whatever the
  ''' CancelEventArgs holds; there is no separate cancel path.
  ''' </summary>
  Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
#Region "Download"
    Config.instant.isDownloadArticleBody = chkGetArticleBody.Checked
    Config.instant.isDownloadNewestArticle = cbDLNewestArticle.Checked
    Config.instant.isLimitDownloadArticleCount = cbDLLimitArticleCount.Checked

    Config.instant.isLimitDownloadArticleLinesCount = cbDLLimitArticleLine.Checked
    ' If the text does not convert to an integer, the exception is swallowed and the stored value
    ' stays as it was; the three Try blocks below work the same way.
    Try
      Config.instant.downloadArticleLimitCount = CInt(nudDLArticleCount.Text)
    Catch ex As Exception

    End Try
    Try
      Config.instant.downloadArticleLimitLinesCount = CInt(nudArticleLimitLineCount.Text)
    Catch ex As Exception

    End Try
#End Region
#Region "Send"
    Config.instant.isSavePostedArticle = chkSavePostedArticle.Checked
    Config.instant.isQuoteOriginal = chkIncludeOriginal.Checked
    Config.instant.isLimitQuoteLinesCount = cbReplyLimitQuoteLines.Checked
    ' The indent text is stored as typed, empty text included.
    Config.instant.indentString = txtIndent.Text
    Try
      Config.instant.limitQuoteLinesCount = CInt(nudReplyLimitQuoteLines.Text)
    Catch ex As Exception

    End Try
    Config.instant.isDeleteExpireArticle = cbDeleteExpireArticle.Checked
    Try
      Config.instant.deleteArticeExpireDay = CInt(nudArticleExpire.Text)
    Catch ex As Exception

    End Try
#End Region
#Region "Warnings"
    Config.instant.isWarnAbandonNewArticle = chkWarnAbandonNewArticle.Checked
    Config.instant.isWarnAbandonNewSvr = chkWarnAbandonNewSvr.Checked
    Config.instant.isWarnDelSvr = chkWarnDelSvr.Checked
    Config.instant.isWarnDelThread = chkWarnDelThread.Checked
    Config.instant.isWarnFindNewGroup = chkWarnFindNewGroup.Checked
    Config.instant.isWarnSearchBody = chkWarnSearchArticleBody.Checked
#End Region
#Region "Article and Thread show"
    Config.instant.isShowSubject = chkShowSubject.Checked
    Config.instant.isShowFrom = chkShowFrom.Checked
    Config.instant.isShowOrg = chkShowOrg.Checked
    Config.instant.isShowLines = chkShowLines.Checked
    Config.instant.isShowReplyto = chkShowReplyto.Checked
    Config.instant.isShowMessageid = chkShowMessageid.Checked
    Config.instant.isShowReference = chkShowReference.Checked
    Config.instant.isShowDate = chkShowDate.Checked
    Config.instant.isShowNewsgroups = chkShowNewsgroups.Checked
#End Region
#Region "Font"
    ' The selected items are strings, so the names are stored as text and the sizes are turned
    ' into integers, for example "9" becomes 9.
    Config.instant.fontNameArticle = CStr(cbFontNameArticle.SelectedItem)
    Config.instant.fontNameTreeSvrGroup = CStr(cbFontNameSvrGroup.SelectedItem)
    Config.instant.fontNameTreeThread = CStr(cbFontNameThread.SelectedItem)
    Config.instant.fontSizeArticle = CInt(cbFontSizeArticle.SelectedItem)
    Config.instant.fontSizeTreeThread = CInt(cbFontSizeThread.SelectedItem)
    ' Saving a size above zero here makes initGUI use the stored fonts on the next load instead of
    ' the tree font defaults.
    Config.instant.fontSizeTreeSvrGroup = CInt(cbFontSizeSvrGroup.SelectedItem)
#End Region
    ' Called as the form closes, matching the showSip call made when the indent box gains focus.
    WindowUtil.hiddenSip()
  End Sub

  ''' <summary>
  ''' Text entry is needed only in the indent box, so focus there calls WindowUtil.showSip.
  ''' </summary>
  Private Sub txtIndent_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIndent.GotFocus
    WindowUtil.showSip()
  End Sub

  Private Sub txtArticleExpire_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    WindowUtil.showSip()
  End Sub

  Private Sub txtMaxGetArticleCount_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    WindowUtil.showSip()
  End Sub

  ''' <summary>
  ''' The nine color handlers share one pattern: load the stored ARGB integer into the dialog, and
  ''' on OK store the chosen color with ToArgb and repaint the panel; Cancel leaves both unchanged.
  ''' </summary>
  Private Sub pnlColorDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorDate.Click
    cd.Color = Color.FromArgb(Config.instant.colorDate)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorDate = cd.Color.ToArgb
      pnlColorDate.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorFrom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorFrom.Click
    cd.Color = Color.FromArgb(Config.instant.colorFrom)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorFrom = cd.Color.ToArgb
      pnlColorFrom.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorLines.Click
    cd.Color = Color.FromArgb(Config.instant.colorLines)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorLines = cd.Color.ToArgb
      pnlColorLines.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorMessageid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorMessageid.Click
    cd.Color = Color.FromArgb(Config.instant.colorMessageid)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorMessageid = cd.Color.ToArgb
      pnlColorMessageid.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorNewsgroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorNewsgroups.Click
    cd.Color = Color.FromArgb(Config.instant.colorNewsgroups)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorNewsgroups = cd.Color.ToArgb
      pnlColorNewsgroups.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorOrg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorOrg.Click
    cd.Color = Color.FromArgb(Config.instant.colorOrg)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorOrg = cd.Color.ToArgb
      pnlColorOrg.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorReference_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorReference.Click
    cd.Color = Color.FromArgb(Config.instant.colorReference)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorReference = cd.Color.ToArgb
      pnlColorReference.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorReplyto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorReplyto.Click
    cd.Color = Color.FromArgb(Config.instant.colorReplyto)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorReplyto = cd.Color.ToArgb
      pnlColorReplyto.BackColor = cd.Color
    End If
  End Sub

  Private Sub pnlColorSubject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColorSubject.Click
    cd.Color = Color.FromArgb(Config.instant.colorSubject)
    If cd.ShowDialog() = DialogResult.OK Then
      Config.instant.colorSubject = cd.Color.ToArgb
      pnlColorSubject.BackColor = cd.Color
    End If
  End Sub

  ''' <summary>
  ''' Resets the font combo boxes to the tree font defaults; the change reaches Config.instant only
  ''' when the form closes.
  ''' </summary>
  Private Sub btnFontDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFontDefault.Click
    Call setDefaultFont()
  End Sub

  ''' <summary>
  ''' Loading the form fills the controls; this must happen before any close so that OnClosing
  ''' writes back loaded values.
  ''' </summary>
  Private Sub OptionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Call initGUI()
  End Sub

  ''' <summary>
  ''' Each limit checkbox reruns check so its numeric input is enabled or disabled as soon as the
  ''' box is toggled.
  ''' </summary>
  Private Sub cbDLLimitArticleCount_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDLLimitArticleCount.CheckStateChanged
    Call check()
  End Sub

  Private Sub cbDLLimitArticleLine_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDLLimitArticleLine.CheckStateChanged
    Call check()
  End Sub

  Private Sub cbReplyLimitQuoteLines_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbReplyLimitQuoteLines.CheckStateChanged
    Call check()
  End Sub

  Private Sub cbDeleteExpireArticle_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDeleteExpireArticle.CheckStateChanged
    Call check()
  End Sub
End Class
