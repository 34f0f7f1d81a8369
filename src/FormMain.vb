''' <summary>
''' The main window: the server and group tree, the thread tree of the selected group, the article
''' view and the status label. Its menus start every job on the selected server, group or article.
''' </summary>
Public Class FormMain
    Implements HardBtnHandle

    ''' <summary>
    ''' The other forms reach these through the class, so they are shared.
    ''' </summary>
    Public Shared isDebug As Boolean = False
    ''' <summary>
    ''' Shared so other forms can reach it through the class. This form writes two things to it: the
    ''' number of new groups found, and the path of a saved article file.
    ''' </summary>
    Public Shared lblStatus As System.Windows.Forms.Label
    ''' <summary>
    ''' Each PostForm text box stores itself here when it gets focus. The edit menu handlers at the
    ''' end of this class pass it to EditUtil, so they act on whichever box recorded itself most
    ''' recently.
    ''' </summary>
    Public Shared focusedText As System.Windows.Forms.TextBox
    ''' <summary>
    ''' PostForm gives this menu to its group, subject and body boxes as their context menu.
    ''' </summary>
    Public Shared cmEdit As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Only checkRegister writes this field, and only ever sets it to True.
    ''' </summary>
    Public Shared isRegister As Boolean = False

    ''' <summary>
    ''' curServer and curGroup follow the selection in tvServer. Selecting a group node sets both;
    ''' selecting a server node sets curServer and clears curGroup. fillThreads, the download
    ''' handler and the article handlers all read them.
    ''' </summary>
    Private curServer As ServerItem
    Private curGroup As GroupItem
    ''' <summary>
    ''' Created on load with this form passed in; its window handle is the one RegisterHKeys
    ''' registers for the hardware keys.
    ''' </summary>
    Private btnWindow As ButtonMessageWindow
    ''' <summary>
    ''' Where the body starts in the article view, so ROT13 leaves the header lines alone.
    ''' </summary>
    Private bodyStart As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The device's code is the one made from the serial that RegForm shows. A blank code, or no
    ''' owner on the device, never registers.
    ''' </summary>
    Public Shared Sub checkRegister(ByVal code As String)
        ' The serial is built from the device owner string, so the same code only matches on a
        ' device with the same owner.
        Dim owner As String = UserInfo.getPPCOwnerStr()
        If Util.isBlankOrNull(owner) OrElse Util.isBlankOrNull(code) Then Return
        Dim userSN As String = UserInfo.genUserSN(Util.getCurrentEncoding.GetBytes(owner))
        ' Both sides are compared after trimming the entered code, so spaces typed around the code
        ' do not matter, and the trimmed form is what gets stored.
        If code.Trim = UserInfo.getPwdFromSN(userSN) Then
            isRegister = True
            Config.instant.registerCode = code.Trim
            ' Saving the code lets FormMain_Load run this check again on the next start without
            ' asking the user.
            Helper.saveOption()
        End If
    End Sub

#Region "start and close"
    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no ini file, Config.instant keeps its defaults. Loading it first matters because
        ' the register check, the server list and applyFont all read it.
        Dim iniFileName As String = IO.Path.Combine(Helper.getStoragePath(), Constant.iniFileName)
        If IO.File.Exists(iniFileName) Then
            Dim sr As New IO.StreamReader(iniFileName)
            ' Deserialize fills the existing shared instance rather than replacing it, so
            ' references to Config.instant stay valid.
            Serializer.Deserialize(Config.instant, sr)
            sr.Close()
        End If
        Dim dbFileName As String = IO.Path.Combine(Helper.getStoragePath(), Constant.dbFileName)
        ' The database is created before anything queries it: deleteExpireArticle and getServers
        ' both run right after this.
        If Not IO.File.Exists(dbFileName) Then
            DBOper.createDb(dbFileName)
        End If
        checkRegister(Config.instant.registerCode)
        Helper.deleteExpireArticle()

        ' Passing Nothing gives getServers no where clause, so every stored server gets a node,
        ' and each node is then filled with its subscribed groups.
        For Each si As ServerItem In DBOper.getServers(Nothing)
            Dim svrNode As New TreeNode(si.serverName)
            svrNode.Tag = si
            tvServer.Nodes.Add(svrNode)
            fillGroups(svrNode)
        Next
        applyFont()

        btnWindow = New ButtonMessageWindow(Me)
        ' Registers the record key against btnWindow's handle so that key presses reach that
        ' window.
        RegisterHKeys.RegisterRecordKey(btnWindow.Hwnd)
    End Sub

    ''' <summary>
    ''' A font size of 0 keeps the control's default font.
    ''' </summary>
    Private Sub applyFont()
        ' The checks use > 0, so a negative size also keeps the default font.
        If Config.instant.fontSizeTreeSvrGroup > 0 Then
            tvServer.Font = New Font(Config.instant.fontNameTreeSvrGroup, Config.instant.fontSizeTreeSvrGroup, FontStyle.Regular)
        End If
        If Config.instant.fontSizeTreeThread > 0 Then
            tvThread.Font = New Font(Config.instant.fontNameTreeThread, Config.instant.fontSizeTreeThread, FontStyle.Regular)
        End If
        If Config.instant.fontSizeArticle > 0 Then
            rtbArticle.Font = New Font(Config.instant.fontNameArticle, Config.instant.fontSizeArticle, FontStyle.Regular)
        End If
    End Sub

    Private Sub FormMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Options are saved first. Sort changes made from the menu live only in Config.instant
        ' until this point.
        Helper.saveOption()
        ' Every server node is visited, but only sessions that are still connected get closed.
        For Each svrNode As TreeNode In tvServer.Nodes
            Dim si As ServerItem = CType(svrNode.Tag, ServerItem)
            If si.session.isConnected Then
                si.session.close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The class name is empty rather than Nothing: Mono cannot hand a Nothing string to a
    ''' Declare'd function, and coredll's stand-in matches by title alone.
    ''' </summary>
    Private Sub mnuMin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMin.Click
        ' The window is found by the title in Constant.mainFormName rather than through Me, so
        ' minimising only works while this form's caption equals that constant.
        WindowUtil.ShowWindow(WindowUtil.FindWindow("", Constant.mainFormName), WindowUtil.SW_MINIMIZE)
    End Sub

    Private Sub mnuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.Close()
    End Sub
#End Region

#Region "trees and article view"
    ''' <summary>
    ''' Puts the server's subscribed groups under its node.
    ''' </summary>
    Private Sub fillGroups(ByVal svrNode As TreeNode)
        ' Cleared first so that refilling after SubForm or a group search does not duplicate the
        ' nodes.
        svrNode.Nodes.Clear()
        Dim si As ServerItem = CType(svrNode.Tag, ServerItem)
        ' The ? in the where clause is filled with serverId. Only rows with subed = 'y' become
        ' nodes.
        For Each gi As GroupItem In DBOper.getGroups(" where serverid = ? and subed = 'y'", si.serverId)
            Dim groupNode As New TreeNode(gi.groupName)
            groupNode.Tag = gi
            svrNode.Nodes.Add(groupNode)
        Next
        svrNode.Expand()
    End Sub

    ''' <summary>
    ''' Walks one level up from a group node. Example: with a group under server A selected, the
    ''' result is A's node; with A itself selected, it is A; with nothing selected, it is Nothing.
    ''' This relies on the tree being only two levels deep.
    ''' </summary>
    Private Function serverNode() As TreeNode
        Dim node As TreeNode = tvServer.SelectedNode
        If Not node Is Nothing AndAlso Not node.Parent Is Nothing Then
            node = node.Parent
        End If
        Return node
    End Function

    Private Sub tvServer_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvServer.AfterSelect
        ' The type of the node's Tag decides the case. For a group node, the parent's Tag is the
        ' server.
        If TypeOf e.Node.Tag Is GroupItem Then
            curGroup = CType(e.Node.Tag, GroupItem)
            curServer = CType(e.Node.Parent.Tag, ServerItem)
        Else
            curGroup = Nothing
            curServer = CType(e.Node.Tag, ServerItem)
        End If
        ' Also runs for a server node; with curGroup now Nothing, that just empties the thread
        ' tree and the article view.
        fillThreads()
    End Sub

    ''' <summary>
    ''' Shows the articles of the selected group, each reply under its parent, sorted as the options
    ''' say at every level.
    ''' </summary>
    Private Sub fillThreads()
        ' BeginUpdate and EndUpdate keep the tree from redrawing once per added node.
        tvThread.BeginUpdate()
        tvThread.Nodes.Clear()
        ' The selection is cleared and the article view emptied so that no article from the
        ' previous group stays on screen.
        tvThread.SelectedNode = Nothing
        rtbArticle.Clear()
        If Not curGroup Is Nothing Then
            ' Maps each articleId to its node. If two rows share an id, the later one overwrites
            ' the earlier.
            Dim nodes As New Hashtable
            For Each item As ArticleItem In DBOper.getArticles(" where groupid = ?", curGroup.groupId)
                Dim node As New TreeNode(item.subject)
                node.Tag = item
                nodes(item.articleId) = node
            Next
            Dim roots As New ArrayList
            Dim children As New Hashtable
            For Each node As TreeNode In nodes.Values
                ' A parentId that matches no article of this group makes the node a root. Example:
                ' articles 5 (parent 0), 7 (parent 5) and 9 (parent 3, not stored) give roots 5
                ' and 9, with 7 under 5.
                Dim parent As TreeNode = CType(nodes(CType(node.Tag, ArticleItem).parentId), TreeNode)
                If parent Is Nothing Then
                    roots.Add(node)
                Else
                    ' Children are keyed by the parent TreeNode object itself, and addSorted looks
                    ' them up with the same object.
                    If children(parent) Is Nothing Then children(parent) = New ArrayList
                    CType(children(parent), ArrayList).Add(node)
                End If
            Next
            addSorted(tvThread.Nodes, roots, children)
        End If
        tvThread.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sorts one sibling list in place, adds it, then recurses into each node's own child list, so
    ''' the sort applies separately at every level of a thread.
    ''' </summary>
    Private Sub addSorted(ByVal target As TreeNodeCollection, ByVal list As ArrayList, ByVal children As Hashtable)
        list.Sort(getComparer())
        For Each node As TreeNode In list
            target.Add(node)
            If Not children(node) Is Nothing Then
                addSorted(node.Nodes, CType(children(node), ArrayList), children)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any sortBy value other than author or subject, including sortByDate, falls through to the
    ''' post-date comparers.
    ''' </summary>
    Private Function getComparer() As IComparer
        Dim asc As Boolean = Config.instant.isSortByAsc
        If Config.instant.sortBy = Constant.sortByAuthor Then
            If asc Then Return New NodeComparer.ComparerByAuthorAsc
            Return New NodeComparer.ComparerByAuthorDesc
        ElseIf Config.instant.sortBy = Constant.sortBySubject Then
            If asc Then Return New NodeComparer.ComparerBySubjectAsc
            Return New NodeComparer.ComparerBySubjectDesc
        End If
        If asc Then Return New NodeComparer.ComparerByPostDateAsc
        Return New NodeComparer.ComparerByPostDateDesc
    End Function

    Private Function selectedArticle() As ArticleItem
        If tvThread.SelectedNode Is Nothing Then Return Nothing
        Return CType(tvThread.SelectedNode.Tag, ArticleItem)
    End Function

    ''' <summary>
    ''' This also runs when findNext or hardBtnPressed set SelectedNode, so moving the selection
    ''' always shows that article.
    ''' </summary>
    Private Sub tvThread_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvThread.AfterSelect
        showArticle(CType(e.Node.Tag, ArticleItem))
    End Sub

    ''' <summary>
    ''' A body that was not downloaded is fetched by Message-ID and stored.
    ''' </summary>
    Private Function loadBody(ByVal item As ArticleItem) As String
        ' The database is tried first. The server is asked only when it returns Nothing and the
        ' session can start; the fetched body is then saved to both the table and the item, so
        ' later calls skip the network.
        Dim body As String = item.loadBodyFromDB()
        If body Is Nothing AndAlso curServer.session.forceStart() = Errs.OK Then
            body = curServer.session.getArticleBody(item.messageId)
            If Not body Is Nothing Then
                DBOper.updateArticleBody(item.articleId, body)
                item.setBody(body)
            End If
        End If
        ' This is Nothing when there is no stored body and the connection or fetch fails.
        Return body
    End Function

    ''' <summary>
    ''' Each header field switched on in the options, in its colour, then the body. The fields that
    ''' the article table does not hold come from HEAD by Message-ID.
    ''' </summary>
    Private Sub showArticle(ByVal item As ArticleItem)
        Dim body As String = loadBody(item)
        Dim header As New ArticleHeader
        With Config.instant
            ' HEAD is requested only when at least one of the five fields the article table lacks
            ' is switched on.
            If .isShowReplyto OrElse .isShowOrg OrElse .isShowReference OrElse .isShowNewsgroups OrElse .isShowLines Then
                Dim a As New Article(item.messageId)
                ' If the connection or HEAD fails, header stays the empty ArticleHeader, and those
                ' fields are shown with whatever value it gives.
                If curServer.session.forceStart() = Errs.OK AndAlso curServer.session.getArticleHeader(a) = Errs.OK Then
                    header = a.getHeader()
                End If
            End If
            ' The view is cleared only after the network calls, just before the header lines are
            ' written.
            rtbArticle.Clear()
            appendField(.isShowSubject, Constant.Subject, item.subject, .colorSubject)
            appendField(.isShowFrom, Constant.From, item.from, .colorFrom)
            ' CStr formats the post date using the current culture.
            appendField(.isShowDate, Constant.PostDate, CStr(item.postDate), .colorDate)
            appendField(.isShowReplyto, "Reply-To", header.getFieldValue("Reply-To"), .colorReplyto)
            appendField(.isShowMessageid, ArticleHeader.MESSAGE_ID, item.messageId, .colorMessageid)
            appendField(.isShowOrg, "Organization", header.getFieldValue("Organization"), .colorOrg)
            appendField(.isShowReference, ArticleHeader.REFERENCES, header.getFieldValue(ArticleHeader.REFERENCES), .colorReference)
            appendField(.isShowNewsgroups, "Newsgroups", header.getFieldValue("Newsgroups"), .colorNewsgroups)
            appendField(.isShowLines, ArticleHeader.LINES, header.getFieldValue(ArticleHeader.LINES), .colorLines)
        End With
        ' Resets the colour so the blank line and the body do not inherit the colour of the last
        ' field written.
        rtbArticle.SelectionColor = Color.Black
        rtbArticle.AppendText(Constant.NewLine)
        ' bodyStart is taken after the header lines and the blank separator line. mnuROT13
        ' converts only the text from this offset to the end.
        bodyStart = rtbArticle.TextLength
        If Not body Is Nothing Then rtbArticle.AppendText(body)
        rtbArticle.SelectionStart = 0
        ' Moves the caret to the start so the view opens at the top, not at the end of the body.
        rtbArticle.ScrollToCaret()
    End Sub

    Private Sub appendField(ByVal isShow As Boolean, ByVal name As String, ByVal value As String, ByVal color As Long)
        If isShow Then
            ' Putting the caret at the end makes SelectedText append there, written in the colour
            ' set just before.
            rtbArticle.SelectionStart = rtbArticle.TextLength
            ' The colour is kept as a Long; Color.FromArgb takes it narrowed back to Integer.
            rtbArticle.SelectionColor = System.Drawing.Color.FromArgb(CInt(color))
            ' A Nothing value joins as an empty string, so the line still reads "Name: ".
            rtbArticle.SelectedText = name & ": " & value & Constant.NewLine
        End If
    End Sub
#End Region

#Region "servers"
    Private Sub mnuAddSvr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddSvr.Click
        Dim si As New ServerItem
        Dim frm As New ServerForm(sip, si)
        frm.ShowDialog()
        ' A serverId above 0 means ServerForm stored the server. No group nodes are added because
        ' a new server has no subscribed groups.
        If si.serverId > 0 Then
            Dim svrNode As New TreeNode(si.serverName)
            svrNode.Tag = si
            tvServer.Nodes.Add(svrNode)
        End If
    End Sub

    Private Sub mnuEditSvr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditSvr.Click
        Dim svrNode As TreeNode = serverNode()
        If svrNode Is Nothing Then Return
        Dim frm As New ServerForm(sip, CType(svrNode.Tag, ServerItem))
        frm.ShowDialog()
        ' The caption is refreshed even if the dialog was cancelled; in that case it simply gets
        ' the same name again.
        svrNode.Text = CType(svrNode.Tag, ServerItem).serverName
    End Sub

    Private Sub mnuDelSvr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelSvr.Click
        Dim svrNode As TreeNode = serverNode()
        If svrNode Is Nothing Then Return
        If Config.instant.isWarnDelSvr AndAlso Helper.waringBox(Constant.Warning_Delete_Server) = DialogResult.No Then Return
        ' The node is removed only if the database delete succeeds. The thread view is then
        ' emptied, because the deleted server was the selected one.
        If DBOper.deleteServer(CType(svrNode.Tag, ServerItem).serverId) Then
            tvServer.Nodes.Remove(svrNode)
            curServer = Nothing
            curGroup = Nothing
            fillThreads()
        End If
    End Sub

    Private Sub mnuGetGroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGetGroups.Click
        Dim svrNode As TreeNode = serverNode()
        If svrNode Is Nothing Then Return
        If Helper.confirmBox(Constant.Get_Groups) = DialogResult.Yes Then
            Dim si As ServerItem = CType(svrNode.Tag, ServerItem)
            ' DLStatusForm receives every stored group of the server, subscribed or not.
            Dim frm As New DLStatusForm(DLStatusForm.Status_Download_GroupList, si, DBOper.getGroups(" where serverid = ?", si.serverId))
            frm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Asks the server for the groups made since the last check and stores them; the new ones may
    ''' be subscribed at once.
    ''' </summary>
    Private Sub mnuFindNewGroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFindNewGroups.Click
        Dim svrNode As TreeNode = serverNode()
        If svrNode Is Nothing Then Return
        Dim si As ServerItem = CType(svrNode.Tag, ServerItem)
        Dim newGroups As New ArrayList
        ' lastCheck is sent converted to UTC. A failed connection or request reports an error and
        ' leaves lastCheck unchanged, so the same period is asked for again next time.
        If si.session.forceStart() <> Errs.OK OrElse si.session.getNewGroups(si.lastCheck.ToUniversalTime, True, newGroups) <> Errs.OK Then
            MessageBox.Show(Constant.Connection_Error)
            Return
        End If
        Dim groupItems As New ArrayList
        For Each g As Group In newGroups
            ' Each new group is stored in the database. The GroupItem built next holds only the
            ' name and serverId, and goes to SubForm for the user to choose from.
            DBOper.addGroup(g.getName, g.getPostingAllowed, si.serverId)
            Dim gi As New GroupItem
            gi.groupName = g.getName
            gi.serverId = si.serverId
            groupItems.Add(gi)
        Next
        ' lastCheck moves to the local time of this successful check; updateServer rewrites every
        ' server field to store it.
        si.lastCheck = DateTime.Now
        DBOper.updateServer(si.serverId, si.serverName, si.session.getHostAddress, si.session.getPort, si.session.userName, si.session.passwd, si.email, si.userDisplayName, si.signature, si.lastCheck)
        lblStatus.Text = newGroups.Count & " new groups"
        If newGroups.Count > 0 AndAlso Config.instant.isViewNewGroup Then
            ' The confirmation is asked only when the warning option is on. After SubForm closes,
            ' fillGroups shows any groups that were just subscribed.
            If Not Config.instant.isWarnFindNewGroup OrElse Helper.confirmBox(Constant.Confirm_Find_New_Newsgroup) = DialogResult.Yes Then
                Dim frm As New SubForm(si.serverId, groupItems)
                frm.ShowDialog()
                fillGroups(svrNode)
            End If
        End If
    End Sub

    Private Sub mnuSubscribe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSubscribe.Click
        Dim svrNode As TreeNode = serverNode()
        If svrNode Is Nothing Then Return
        Dim serverId As Integer = CType(svrNode.Tag, ServerItem).serverId
        ' Only groups not yet subscribed are offered; the tree is refilled afterwards whatever was
        ' chosen.
        Dim frm As New SubForm(serverId, DBOper.getUnsubGroups(serverId))
        frm.ShowDialog()
        fillGroups(svrNode)
    End Sub

    Private Sub mnuSaved_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaved.Click, mnuPosted.Click
        Dim svrNode As TreeNode = serverNode()
        If svrNode Is Nothing Then Return
        Dim si As ServerItem = CType(svrNode.Tag, ServerItem)
        Dim status As Char = PostForm.Status_Saved
        ' Both menus share this handler; the sender decides whether drafts or sent articles are
        ' listed.
        If sender Is mnuPosted Then status = PostForm.Status_Posted
        Dim frm As New PostSaveForm(si.session, si.serverId, status, si.serverName)
        frm.ShowDialog()
    End Sub
#End Region

#Region "groups"
    Private Sub mnuUnsub_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUnsub.Click
        ' A non-Nothing curGroup means the selected tvServer node is this group's node, which is
        ' the node removed below.
        If curGroup Is Nothing Then Return
        If DBOper.unsubGroup(curGroup.groupId) Then
            tvServer.SelectedNode.Remove()
            curGroup = Nothing
            fillThreads()
        End If
    End Sub

    ''' <summary>
    ''' Downloads the selected group, or every subscribed group of the selected server.
    ''' </summary>
    Private Sub mnuDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDownload.Click
        Dim svrNode As TreeNode = serverNode()
        If svrNode Is Nothing Then Return
        Dim si As ServerItem = CType(svrNode.Tag, ServerItem)
        Dim groups As New ArrayList
        ' With only a server selected, every subscribed group of that server is downloaded;
        ' otherwise only the current group. Afterwards fillThreads shows the new articles.
        If curGroup Is Nothing Then
            groups = DBOper.getGroups(" where serverid = ? and subed = 'y'", si.serverId)
        Else
            groups.Add(curGroup)
        End If
        Dim frm As New DLStatusForm(DLStatusForm.Status_Download_Article, si, groups)
        frm.ShowDialog()
        fillThreads()
    End Sub

    Private Sub mnuNewArticle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNewArticle.Click
        If curGroup Is Nothing Then Return
        ' Empty reference, subject and body with saveArticleId 0, so PostForm stores a new row on
        ' its first save.
        Dim frm As New PostForm(curServer.session, curServer.serverId, curGroup.groupName, "", "", "", define.SavePostArticle_Status_New, 0, curServer.signature)
        frm.ShowDialog()
    End Sub
#End Region

#Region "articles"
    Private Sub mnuReply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReply.Click
        Dim item As ArticleItem = selectedArticle()
        If item Is Nothing Then Return
        ' The original's Message-ID becomes the reference. Its body, fetched from the server if it
        ' is not stored, goes to PostForm, which quotes it.
        Dim frm As New PostForm(curServer.session, curServer.serverId, curGroup.groupName, item.messageId, "Re: " & item.subject, loadBody(item), define.SavePostArticle_Status_Reply, 0, curServer.signature)
        frm.ShowDialog()
    End Sub

    Private Sub mnuFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFind.Click
        Dim frm As New FindForm
        frm.ShowDialog()
        ' Searches straight away with whatever search settings Config.instant holds when the
        ' dialog closes.
        findNext()
    End Sub

    Private Sub mnuFindNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFindNext.Click
        findNext()
    End Sub

    ''' <summary>
    ''' Searches from the selected article, down or up, and selects the first article that matches.
    ''' </summary>
    Private Sub findNext()
        With Config.instant
            ' A blank search text or an empty tree returns silently, without the not-found
            ' message.
            If Util.isBlankOrNull(.searchText) OrElse tvThread.Nodes.Count = 0 Then Return
            Dim node As TreeNode = tvThread.SelectedNode
            ' With nothing selected, a downward search starts at the first root and tests it too.
            ' With a selection, the search starts at the neighbour, so Find Next never matches the
            ' same article twice in a row.
            If node Is Nothing AndAlso .isSearchDown Then
                node = tvThread.Nodes(0)
            ElseIf node Is Nothing Then
                node = Util.getMinJuniorNode(tvThread.Nodes(tvThread.Nodes.Count - 1))
            ElseIf .isSearchDown Then
                node = Util.getDownNode(node)
            Else
                node = Util.getUpNode(node)
            End If
            While Not node Is Nothing
                Dim item As ArticleItem = CType(node.Tag, ArticleItem)
                If (.isSearchSubject AndAlso Util.matched(item.subject, .searchText, .isSearchMatchCase, .isSearchWholeWordOnly)) _
                    OrElse (.isSearchAuthor AndAlso Util.matched(item.from, .searchText, .isSearchMatchCase, .isSearchWholeWordOnly)) _
                    OrElse (.isSearchBody AndAlso Util.matched(item.loadBodyFromDB(), .searchText, .isSearchMatchCase, .isSearchWholeWordOnly)) Then
                    tvThread.SelectedNode = node
                    Return
                End If
                If .isSearchDown Then
                    node = Util.getDownNode(node)
                Else
                    node = Util.getUpNode(node)
                End If
            End While
        End With
        ' Reached only when the walk runs past the last or first node without a match.
        MessageBox.Show(Constant.Search_Not_Found)
    End Sub

    Private Sub mnuDelThread_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelThread.Click
        If tvThread.SelectedNode Is Nothing Then Return
        If Config.instant.isWarnDelThread AndAlso Helper.waringBox(Constant.Warning_Delete_thread) = DialogResult.No Then Return
        ' The whole thread is deleted from its top node, even when a reply is selected.
        Helper.deleteThread(Util.getTopNode(tvThread.SelectedNode))
        tvThread.SelectedNode = Nothing
        rtbArticle.Clear()
    End Sub

    Private Sub mnuSaveFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSaveFile.Click
        Dim item As ArticleItem = selectedArticle()
        If item Is Nothing Then Return
        Dim dir As String = Config.instant.saveFileDir
        If Util.isBlankOrNull(dir) Then dir = Helper.getStoragePath()
        ' The file is named after the article's subject, so two articles with the same subject
        ' write the same file; StreamWriter overwrites an existing file.
        Dim fileName As String = IO.Path.Combine(dir, Util.getValidPPCFileName(item.subject) & ".txt")
        Dim sw As New IO.StreamWriter(fileName)
        sw.Write(Helper.genArticleContent(item.from, item.postDate, item.subject, loadBody(item), item.messageId, curGroup.groupName))
        sw.Close()
        lblStatus.Text = fileName
    End Sub

    Private Sub mnuROT13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuROT13.Click
        If selectedArticle() Is Nothing Then Return
        ' Example: if the header lines and the blank line take 120 characters, bodyStart is 120
        ' and only the text from 120 onward is converted. Because ROT13 reverses itself, a second
        ' click restores the body.
        rtbArticle.Select(bodyStart, rtbArticle.TextLength - bodyStart)
        rtbArticle.SelectedText = Util.ROT13(rtbArticle.SelectedText)
    End Sub

    ''' <summary>
    ''' Moves to the previous article for the first application button and to the next for the
    ''' second.
    ''' </summary>
    Public Sub hardBtnPressed(ByVal button As Integer) Implements HardBtnHandle.hardBtnPressed
        ' Other buttons leave node unchanged, so the same node is selected again. At either end of
        ' the tree the neighbour is Nothing and the selection stays where it is.
        Dim node As TreeNode = tvThread.SelectedNode
        If node Is Nothing Then Return
        If button = KeysHardware.Hardware1 Then
            node = Util.getUpNode(node)
        ElseIf button = KeysHardware.Hardware2 Then
            node = Util.getDownNode(node)
        End If
        If Not node Is Nothing Then tvThread.SelectedNode = node
    End Sub
#End Region

#Region "tools"
    Private Sub mnuSortBy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSortAuthor.Click, mnuSortSubject.Click, mnuSortDate.Click, mnuSortAsc.Click
        If sender Is mnuSortAuthor Then
            Config.instant.sortBy = Constant.sortByAuthor
        ElseIf sender Is mnuSortSubject Then
            Config.instant.sortBy = Constant.sortBySubject
        ElseIf sender Is mnuSortDate Then
            Config.instant.sortBy = Constant.sortByDate
        Else
            ' mnuSortAsc flips the direction instead of choosing a key. The change is kept only in
            ' Config.instant until the options are saved.
            Config.instant.isSortByAsc = Not Config.instant.isSortByAsc
        End If
        ' Rebuilding the threads also clears the selection and the article view.
        fillThreads()
    End Sub

    Private Sub mnuSort_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSort.Popup
        ' Marks the current choice each time the menu opens, so the checks always match
        ' Config.instant.
        mnuSortAuthor.Checked = Config.instant.sortBy = Constant.sortByAuthor
        mnuSortSubject.Checked = Config.instant.sortBy = Constant.sortBySubject
        mnuSortDate.Checked = Config.instant.sortBy = Constant.sortByDate
        mnuSortAsc.Checked = Config.instant.isSortByAsc
    End Sub

    Private Sub mnuOption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOption.Click
        Dim frm As New OptionForm
        frm.ShowDialog()
        ' The options are saved right away, then fonts and the shown article are redone so new
        ' colours and field switches take effect. The threads are not re-sorted here.
        Helper.saveOption()
        applyFont()
        Dim node As TreeNode = tvThread.SelectedNode
        If Not node Is Nothing Then showArticle(CType(node.Tag, ArticleItem))
    End Sub

    Private Sub mnuReg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReg.Click
        Dim frm As New RegForm(sip)
        frm.ShowDialog()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim frm As New AboutForm
        frm.ShowDialog()
    End Sub
#End Region

#Region "edit menu"
    Private Sub mnuCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCut.Click
        ' Like the other edit commands below, this works on the text box recorded in focusedText,
        ' not on any control of this form.
        EditUtil.cut(focusedText)
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        EditUtil.copy(focusedText)
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        EditUtil.paste(focusedText)
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        EditUtil.delete(focusedText)
    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        EditUtil.selectAll(focusedText)
    End Sub
#End Region

End Class
