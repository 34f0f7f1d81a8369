''' <summary>
''' Dialog for editing the search options kept in Config.instant. It loads them on creation, and its
''' Closing handler writes them back and saves them unless the close button cleared isSave. Body
''' search always starts unchecked and is switched off in the configuration on opening. The two
''' direction radio buttons keep each other opposite, and checking body search may ask a warning
''' first, where No unchecks it.
''' </summary>
Public Class FindForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        initGUI()
    End Sub

    Private isSave As Boolean = True
#Region "init GUI"
    Private Sub initGUI()
        chkSearchAuthor.Checked = Config.instant.isSearchAuthor
        'Body
        chkSearchBody.Checked = False
        ' Body search is reset on every opening, so it must be turned on again each time, with the
        ' warning if one is set.
        Config.instant.isSearchBody = False
        'match case
        chkSearchMatchCase.Checked = Config.instant().isSearchMatchCase
        chkSearchSubject.Checked = Config.instant.isSearchSubject
        chkSearchWholeWord.Checked = Config.instant.isSearchWholeWordOnly
        txtSearch.Text = Config.instant.searchText
        radioDown.Checked = Config.instant.isSearchDown
        radioUp.Checked = Not Config.instant.isSearchDown
        txtSearch.SelectAll()
    End Sub
#End Region
    Private Sub btnCls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCls.Click
        ' The close button discards edits: clearing isSave makes the Closing handler skip the
        ' save.
        isSave = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Any other way of closing the form saves the options.
    ''' </summary>
    Private Sub FindForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If isSave Then
            Config.instant().isSearchAuthor = chkSearchAuthor.Checked
            Config.instant().isSearchBody = chkSearchBody.Checked
            Config.instant().isSearchMatchCase = chkSearchMatchCase.Checked
            Config.instant().isSearchSubject = chkSearchSubject.Checked
            Config.instant().isSearchWholeWordOnly = chkSearchWholeWord.Checked
            Config.instant().searchText = txtSearch.Text
            Config.instant().isSearchDown = radioDown.Checked
            Helper.saveOption()
            WindowUtil.hiddenSip()
        End If
    End Sub
    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        WindowUtil.showSip()
        FormMain.focusedText = txtSearch
        ' Shares the main form's edit menu and focused-text reference, so its edit commands act on
        ' this box.
        txtSearch.ContextMenu = FormMain.cmEdit
    End Sub
    Private Sub radioDown_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioDown.CheckedChanged
        ' The two handlers set each other; the chain stops because the second assignment leaves
        ' the first button unchanged, and then no further change event follows.
        radioUp.Checked = Not radioDown.Checked
    End Sub
    Private Sub radioUp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioUp.CheckedChanged
        radioDown.Checked = Not radioUp.Checked
    End Sub

    Private Sub chkSearchBody_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSearchBody.CheckStateChanged
        If chkSearchBody.Checked Then
            ' When the warning is on and the answer is No, the box is unchecked; that change fires
            ' this handler again, but unchecked it does nothing.
            If Config.instant().isWarnSearchBody AndAlso Helper.waringBox(Constant.Warning_Search_Body) = DialogResult.No Then
                chkSearchBody.Checked = False
            Else
                chkSearchBody.Checked = True
            End If
        End If
    End Sub
End Class
