Imports System.IO

''' <summary>
''' The jobs of the main window, started from its menus as a user starts them.
''' </summary>
Public Class FormMainTests

    <Fact>
    Public Sub StartReadsOptionsCreatesTheDatabaseAndFillsTheTree()
        freshStore()
        ' The server gets one subscribed group and one unsubscribed group. The tree is expected to
        ' list only the subscribed one.
        DBOper.addServer("inn", Host, OpenPort, "", "", "me@talmezo.test", "Me", "x")
        Dim sid As Integer = DBOper.getServerIdByName("inn")
        DBOper.addGroup("misc.test", True, sid)
        DBOper.addGroup("misc.demo", True, sid)
        DBOper.updateGroupSubed(sid, "misc.test", True)
        ' One article is 100 days old and one is new. Starting the window is expected to remove
        ' the old one.
        DBOper.addArticle("<old@talmezo.test>", "body", "a", groupId("misc.test"), DateTime.Now.AddDays(-100), 0, sid, "old")
        DBOper.addArticle("<new@talmezo.test>", "body", "a", groupId("misc.test"), DateTime.Now, 0, sid, "new")
        ' The options file is written before the window starts, so startup must read it. sortBy=2
        ' must come back as Constant.sortBySubject, and the size 12 must reach tvThread's font.
        File.WriteAllText(IniFile, "sortBy=2" & vbCrLf & "fontNameTreeThread=Courier" & vbCrLf & "fontSizeTreeThread=12")

        Dim f As FormMain = startMain()
        Assert.Equal(Constant.sortBySubject, Config.instant.sortBy)
        Assert.Equal(12, CInt(f.tvThread.Font.Size))
        Assert.Equal(1, f.tvServer.Nodes.Count)
        Assert.Equal("inn", f.tvServer.Nodes(0).Text)
        Assert.Equal(1, f.tvServer.Nodes(0).Nodes.Count)
        Assert.Equal("misc.test", f.tvServer.Nodes(0).Nodes(0).Text)
        Dim left As ArrayList = DBOper.getArticles(Nothing)
        Assert.Equal(1, left.Count)
        Assert.Equal("new", CType(left(0), ArticleItem).subject)
        f.Close()

        ' With the database file deleted, a new start is expected to create it, and the fresh
        ' database must accept a server.
        File.Delete(DbFile)
        f = startMain()
        Assert.True(File.Exists(DbFile))
        Assert.True(DBOper.addServer("again", Host, OpenPort, "", "", "e", "n", ""))
        f.Close()
    End Sub

    <Fact>
    Public Sub AddEditAndDeleteAServer()
        freshStore()
        Dim f As FormMain = startMain()
        ' whenShown runs its action once a ServerForm appears. The fields are filled and Close is
        ' called, which is expected to save the server.
        whenShown(Of ServerForm)(Sub(s)
                                     s.txtServerName.Text = "inn"
                                     s.txtServerAddress.Text = Host
                                     s.txtPort.Text = CStr(OpenPort)
                                     s.txtEmail.Text = "me@talmezo.test"
                                     s.txtNickname.Text = "Me"
                                     s.txtUsername.Text = "tester"
                                     s.txtPassword.Text = "secret"
                                     s.Close()
                                 End Sub)
        f.mnuAddSvr.PerformClick()
        Assert.Equal("inn", f.tvServer.Nodes(0).Text)
        Dim stored As ServerItem = CType(DBOper.getServers(Nothing)(0), ServerItem)
        Assert.Equal(OpenPort, stored.session.getPort)
        Assert.Equal("tester", stored.session.userName)
        ' No signature was typed, so the stored one is expected to be Constant.Advertisement.
        Assert.Equal(Constant.Advertisement, stored.signature)

        ' Editing works on the selected server node, so one is selected first.
        f.tvServer.SelectedNode = f.tvServer.Nodes(0)
        whenShown(Of ServerForm)(Sub(s)
                                     ' The edit form opens filled with the stored values.
                                     Assert.Equal("inn", s.txtServerName.Text)
                                     s.txtServerName.Text = "renamed"
                                     s.Close()
                                 End Sub)
        f.mnuEditSvr.PerformClick()
        Assert.Equal("renamed", f.tvServer.Nodes(0).Text)
        Assert.Equal("renamed", CType(DBOper.getServers(Nothing)(0), ServerItem).serverName)

        ' answerMessageBox returns a function that later gives the text of the box it answered.
        ' Answering No must leave the server in place.
        Dim warning = answerMessageBox(DialogResult.No)
        f.mnuDelSvr.PerformClick()
        Assert.Equal(Constant.Warning_Delete_Server, warning())
        Assert.Equal(1, f.tvServer.Nodes.Count)
        ' Answered with Yes, the delete removes both the node and the stored server.
        warning = answerMessageBox(DialogResult.Yes)
        f.mnuDelSvr.PerformClick()
        Assert.Equal(0, f.tvServer.Nodes.Count)
        Assert.Equal(0, DBOper.getServers(Nothing).Count)

        ' a name typed with a space after it is stored trimmed, and its node is added
        whenShown(Of ServerForm)(Sub(s)
                                     s.txtServerName.Text = "spaced "
                                     s.txtServerAddress.Text = Host
                                     s.txtEmail.Text = "me@talmezo.test"
                                     s.txtNickname.Text = "Me"
                                     s.Close()
                                 End Sub)
        f.mnuAddSvr.PerformClick()
        Assert.Equal(1, f.tvServer.Nodes.Count)
        ' The node's Tag carries the ServerItem. Its id must match the row found under the trimmed
        ' name.
        Assert.Equal(DBOper.getServerIdByName("spaced"), CType(f.tvServer.Nodes(0).Tag, ServerItem).serverId)
        f.Close()
    End Sub

    <Fact>
    Public Sub DeleteServerAsksNothingWhileItsWarningIsOff()
        freshStore()
        ' With the delete warning off, no answer is queued. The delete must go through without
        ' asking and take the server's groups too.
        Config.instant.isWarnDelSvr = False
        Dim f As FormMain = startMain()
        f.tvServer.SelectedNode = addInn(f)
        f.mnuDelSvr.PerformClick()
        Assert.Equal(0, f.tvServer.Nodes.Count)
        Assert.Equal(0, DBOper.getGroups(Nothing).Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub GroupListIsDownloadedAndSubscribed()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        f.tvServer.SelectedNode = svrNode
        Dim confirm = answerMessageBox(DialogResult.Yes)
        ' Get_Groups is the text of the confirmation the user answers Yes to before the list is
        ' fetched.
        f.mnuGetGroups.PerformClick()
        Assert.Equal(Constant.Get_Groups, confirm())
        Dim unsub As ArrayList = DBOper.getUnsubGroups(CType(svrNode.Tag, ServerItem).serverId)
        ' misc.demo comes from the server's list and must be stored unsubscribed.
        Assert.Contains(unsub.ToArray(), Function(g) CType(g, GroupItem).groupName = "misc.demo")
        ' misc.test was already stored for the server, and the download must not add a second row
        ' for it.
        Assert.Equal(1, DBOper.getGroups(" where groupname = 'misc.test'").Count)

        ' In the subscribe dialog, the list is filtered to misc.demo, its first entry is selected,
        ' and Add subscribes it.
        whenShown(Of SubForm)(Sub(s)
                                  s.txtFilter.Text = "misc.demo"
                                  s.btnFilter.PerformClick()
                                  s.lstUnsub.Items(0).Selected = True
                                  s.btnAdd.PerformClick()
                                  s.Close()
                              End Sub)
        f.mnuSubscribe.PerformClick()
        ' The new subscription appears as a second group node under the server.
        Assert.Equal(2, svrNode.Nodes.Count)
        Assert.True(CType(DBOper.getGroups(" where groupname = 'misc.demo'")(0), GroupItem).subed)

        ' Selecting that node and unsubscribing removes it from the tree and clears subed.
        f.tvServer.SelectedNode = svrNode.Nodes(1)
        f.mnuUnsub.PerformClick()
        Assert.Equal(1, svrNode.Nodes.Count)
        Assert.False(CType(DBOper.getGroups(" where groupname = 'misc.demo'")(0), GroupItem).subed)
        f.Close()
    End Sub

    <Fact>
    Public Sub NewGroupsAreFoundAndOfferedForSubscription()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        f.tvServer.SelectedNode = svrNode
        ' offered is filled inside the dialog before it closes, recording how many groups were
        ' listed.
        Dim offered As Integer = 0
        Dim confirm = answerMessageBox(DialogResult.Yes)
        whenShown(Of SubForm)(Sub(s)
                                  offered = s.lstUnsub.Items.Count
                                  s.Close()
                              End Sub)
        f.mnuFindNewGroups.PerformClick()
        Assert.Equal(Constant.Confirm_Find_New_Newsgroup, confirm())
        Assert.True(offered >= 2)
        Dim si As ServerItem = CType(DBOper.getServers(Nothing)(0), ServerItem)
        ' Finding new groups stores the time of the check, which is expected to fall within the
        ' last minute.
        Assert.True(si.lastCheck > DateTime.Now.AddMinutes(-1))
        ' misc.demo is stored once, whether it was offered or not.
        Assert.Equal(1, DBOper.getGroups(" where groupname = 'misc.demo'").Count)
        f.Close()
    End Sub
    <Fact>
    Public Sub FindNewGroupsAfterTheGroupListAsksFromTheTimeItStored()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        f.tvServer.SelectedNode = svrNode
        ' The group list is fetched first. This is expected to store the time that the later
        ' search asks from.
        answerMessageBox(DialogResult.Yes)
        f.mnuGetGroups.PerformClick()
        ' The one-second pause puts the new group's creation in a later second than that stored
        ' time.
        Threading.Thread.Sleep(1000)
        ' The name ends in eight hexadecimal characters from a new Guid, so groups left by earlier
        ' runs cannot clash with it.
        Dim made As String = "misc.new" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The group is created on the news server itself. tester is the creator name passed to
        ' ctlinnd.
        ctlinnd("newgroup " & made & " y tester")
        Dim offered As New ArrayList
        answerMessageBox(DialogResult.Yes)
        whenShown(Of SubForm)(Sub(s)
                                  For Each item As ListViewItem In s.lstUnsub.Items
                                      offered.Add(item.Text)
                                  Next
                                  s.Close()
                              End Sub)
        f.mnuFindNewGroups.PerformClick()
        ' The group is removed before the asserts, so a failing assert still leaves the server as
        ' it was.
        ctlinnd("rmgroup " & made)
        ' Only the new group may be offered. Groups stored by the earlier list count as already
        ' known.
        Assert.Equal(New String() {made}, offered.ToArray(GetType(String)))
        Assert.Equal(1, DBOper.getGroups(" where groupname = ?", made).Count)
        Assert.Equal(1, DBOper.getGroups(" where groupname = 'misc.demo'").Count)
        f.Close()
    End Sub

    Private Sub ctlinnd(ByVal command As String)
        ' ctlinnd runs as the news user through su and a shell. Its output is discarded, and the
        ' call waits for it to end, so the change is done before the next step.
        Diagnostics.Process.Start("su", "news -s /bin/sh -c ""/usr/lib/news/bin/ctlinnd " & command & " >/dev/null""").WaitForExit()
    End Sub

    <Fact>
    Public Sub DownloadThatCannotLogInClosesItsDialog()
        freshStore()
        Dim f As FormMain = startMain()
        ' This server is added by hand instead of through addInn, on AuthPort with a login that is
        ' expected to fail.
        DBOper.addServer("auth", Host, AuthPort, "tester", "wrong", "me@talmezo.test", "Me", "sig")
        Dim svrNode As New TreeNode("auth")
        svrNode.Tag = DBOper.getServers(Nothing)(0)
        f.tvServer.Nodes.Add(svrNode)
        f.tvServer.SelectedNode = svrNode
        ' The timer closes a DLStatusForm only after 30 seconds. A dialog that closes itself after
        ' the failed login therefore leaves closedByTest False.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
        Dim closedByTest As Boolean = False
        Dim t As Timer = whenShown(Function(d) TypeOf d Is DLStatusForm AndAlso DateTime.Now > deadline,
                                   Sub(d)
                                       closedByTest = True
                                       d.Close()
                                   End Sub)
        f.mnuDownload.PerformClick()
        ' The timer is stopped so it cannot close forms after this test.
        t.Stop()
        Assert.False(closedByTest)
        Assert.False(CType(svrNode.Tag, ServerItem).session.isConnected)
        f.Close()
    End Sub

    <Fact>
    Public Sub DownloadedRepliesStandUnderTheirParent()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        ' The group's mark is set to the server's current high mark, so only articles posted from
        ' here on are downloaded.
        DBOper.updateGroupMaxSvrArticleId(highMark(), groupId("misc.test"))
        ' misc.demo is subscribed too and downloaded after misc.test, with nothing new
        Dim sid As Integer = CType(svrNode.Tag, ServerItem).serverId
        DBOper.addGroup("misc.demo", True, sid)
        DBOper.updateGroupSubed(sid, "misc.demo", True)
        ' misc.demo gets the same mark, so its download finds nothing new to fetch.
        DBOper.updateGroupMaxSvrArticleId(highMark("misc.demo"), groupId("misc.demo"))
        ' A fresh tag per run keeps these subjects apart from articles left by earlier runs.
        Dim tag As String = Guid.NewGuid().ToString("N")
        ' postRaw returns the Message-ID, which the reply later names as its reference.
        Dim parent As String = postRaw("misc.test", "thread " & tag, "parent body")
        f.tvServer.SelectedNode = svrNode
        f.mnuDownload.PerformClick()
        ' The counts passed here are the articles the group must hold after each download: 1, then
        ' 2.
        showGroup(f, svrNode, 1)
        ' The reply is posted only after the parent was downloaded. It arrives in a later download
        ' and must still be placed under its parent.
        postRaw("misc.test", "Re: thread " & tag, "reply body", parent)
        f.tvServer.SelectedNode = svrNode
        f.mnuDownload.PerformClick()
        showGroup(f, svrNode, 2)
        Assert.Equal(1, f.tvThread.Nodes.Count)
        Assert.Equal("thread " & tag, f.tvThread.Nodes(0).Text)
        Assert.Equal("Re: thread " & tag, f.tvThread.Nodes(0).Nodes(0).Text)
        Assert.Equal("parent body", storedArticle("thread " & tag).loadBodyFromDB())
        ' After downloading, both marks must equal the server's high marks again, including
        ' misc.demo, which had nothing new.
        Assert.Equal(highMark(), CType(DBOper.getGroups(" where groupname = 'misc.test'")(0), GroupItem).maxSvrArticleId)
        Assert.Equal(highMark("misc.demo"), CType(DBOper.getGroups(" where groupname = 'misc.demo'")(0), GroupItem).maxSvrArticleId)
        f.Close()
    End Sub

    <Fact>
    Public Sub ArticleOverTheLineLimitIsStoredWithoutBodyAndFetchedWhenRead()
        freshStore()
        ' Articles over 3 lines are to be stored without a body.
        Config.instant.isLimitDownloadArticleLinesCount = True
        Config.instant.downloadArticleLimitLinesCount = 3
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        DBOper.updateGroupMaxSvrArticleId(highMark(), groupId("misc.test"))
        Dim tag As String = Guid.NewGuid().ToString("N")
        postRaw("misc.test", "short " & tag, "one line", Nothing, "Lines: 1")
        ' This article has five lines, with a matching Lines header.
        postRaw("misc.test", "long " & tag, "1" & vbCrLf & "2" & vbCrLf & "3" & vbCrLf & "4" & vbCrLf & "5", Nothing, "Lines: 5")
        ' This time the download starts from the group node rather than the server node.
        f.tvServer.SelectedNode = svrNode.Nodes(0)
        f.mnuDownload.PerformClick()
        showGroup(f, svrNode, 2)
        Dim longItem As ArticleItem = storedArticle("long " & tag)
        Assert.Null(DBOper.getBodyFromArticle(longItem.articleId))
        Assert.Equal("one line", DBOper.getBodyFromArticle(storedArticle("short " & tag).articleId))

        For Each node As TreeNode In f.tvThread.Nodes
            If node.Text = "long " & tag Then f.tvThread.SelectedNode = node
        Next
        ' Selecting the long article fetches its body. CRs are dropped before comparing, so CRLF
        ' and LF line ends both match.
        Assert.Contains("3" & vbLf & "4" & vbLf & "5", f.rtbArticle.Text.Replace(vbCr, ""))
        ' The fetched body is also stored afterwards.
        Assert.StartsWith("1" & vbCrLf & "2", DBOper.getBodyFromArticle(longItem.articleId))
        f.Close()
    End Sub
    ''' <summary>
    ''' Renders a tree as text(children), recursively. For example, node b with replies Re: b2 and
    ''' Re: b1 gives "b(Re: b2()Re: b1())", so a whole tree's order is checked in one assert.
    ''' </summary>
    Private Function texts(ByVal nodes As TreeNodeCollection) As String
        Dim s As String = ""
        For Each node As TreeNode In nodes
            s &= node.Text & "(" & texts(node.Nodes) & ")"
        Next
        Return s
    End Function

    <Fact>
    Public Sub ArticleViewShowsTheFieldsSwitchedOnInTheirColours()
        freshStore()
        ' The date is switched off and Reply-To switched on, with Reply-To shown in blue.
        Config.instant.isShowDate = False
        Config.instant.isShowReplyto = True
        Config.instant.colorReplyto = Color.Blue.ToArgb
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        ' The Reply-To header is posted only to the server. seed stores the local row with the
        ' same Message-ID.
        Dim messageId As String = postRaw("misc.test", "colours", "the body", Nothing, "Reply-To: answer@talmezo.test")
        seed("colours", "Tester <tester@talmezo.test>", 0, 0, "the body", messageId)
        showGroup(f, svrNode, 1)
        f.tvThread.SelectedNode = f.tvThread.Nodes(0)
        Dim text As String = f.rtbArticle.Text
        Assert.StartsWith("Subject: colours", text)
        Assert.Contains("From: Tester <tester@talmezo.test>", text)
        Assert.DoesNotContain("Date:", text)
        Assert.Contains("the body", text)
        Dim replyTo As Integer = text.IndexOf("Reply-To: answer@talmezo.test")
        Assert.True(replyTo > 0)
        ' Five characters at the Reply-To position must be blue. The Subject at position 0 is
        ' expected in red, a colour the test does not set.
        f.rtbArticle.Select(replyTo, 5)
        Assert.Equal(Color.Blue.ToArgb, f.rtbArticle.SelectionColor.ToArgb)
        f.rtbArticle.Select(0, 5)
        Assert.Equal(Color.Red.ToArgb, f.rtbArticle.SelectionColor.ToArgb)
        f.Close()
    End Sub

    <Fact>
    Public Sub ThreadsAreSortedAsChosenInTheMenu()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        ' The number after the author orders the default view. With 1, 2 and 3 given to c, a and
        ' b, the order is c, a, b. Under b, Re: b2 (1) comes before Re: b1 (2).
        Dim b As Integer = seed("b", "x", 3, 0, "x")
        seed("a", "z", 2, 0, "x")
        seed("c", "y", 1, 0, "x")
        seed("Re: b2", "y", 1, b, "x")
        seed("Re: b1", "x", 2, b, "x")
        showGroup(f, svrNode, 5)
        Assert.Equal("c()a()b(Re: b2()Re: b1())", texts(f.tvThread.Nodes))
        ' Sorted by subject, still descending: c, b, a.
        f.mnuSortSubject.PerformClick()
        Assert.Equal("c()b(Re: b2()Re: b1())a()", texts(f.tvThread.Nodes))
        ' Ascending by subject: a, b, c, with b's replies flipped to Re: b1, then Re: b2.
        f.mnuSortAsc.PerformClick()
        Assert.Equal("a()b(Re: b1()Re: b2())c()", texts(f.tvThread.Nodes))
        ' By author, still ascending: x (b), y (c), z (a). Under b, Re: b1 by x comes before Re:
        ' b2 by y.
        f.mnuSortAuthor.PerformClick()
        Assert.Equal("b(Re: b1()Re: b2())c()a()", texts(f.tvThread.Nodes))
        f.Close()
    End Sub

    <Fact>
    Public Sub FindSelectsTheNextMatchAndSaysWhenThereIsNone()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        seed("first news", "x", 3, 0, "x")
        seed("second", "x", 2, 0, "x")
        seed("third news", "x", 1, 0, "x")
        showGroup(f, svrNode, 3)
        ' In the default order, third news (1) comes first, then second, then first news.
        f.tvThread.SelectedNode = f.tvThread.Nodes(0)
        whenShown(Of FindForm)(Sub(ff)
                                   ' NEWS in capitals, with match case off, finds the next match
                                   ' below the selection. second is skipped, and first news is
                                   ' reached.
                                   ff.txtSearch.Text = "NEWS"
                                   ff.chkSearchWholeWord.Checked = False
                                   ff.Close()
                               End Sub)
        f.mnuFind.PerformClick()
        Assert.Equal("first news", f.tvThread.SelectedNode.Text)
        ' Nothing matches below first news, so the not-found box appears and the selection stays.
        Dim notFound = answerMessageBox(DialogResult.OK)
        f.mnuFindNext.PerformClick()
        Assert.Equal(Constant.Search_Not_Found, notFound())
        Assert.Equal("first news", f.tvThread.SelectedNode.Text)
        ' Now the search matches case and runs upward from the last node. No subject contains NEWS
        ' in capitals, so it fails again.
        Config.instant.isSearchMatchCase = True
        f.tvThread.SelectedNode = f.tvThread.Nodes(2)
        notFound = answerMessageBox(DialogResult.OK)
        Config.instant.isSearchDown = False
        f.mnuFindNext.PerformClick()
        Assert.Equal(Constant.Search_Not_Found, notFound())
        f.Close()
    End Sub

    <Fact>
    Public Sub AnotherGroupLeavesNoArticleToReplyToOrSearchFrom()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        Dim si As ServerItem = CType(svrNode.Tag, ServerItem)
        DBOper.addGroup("misc.demo", True, si.serverId)
        ' misc.demo is added to the tree by hand, with the stored GroupItem as its Tag.
        svrNode.Nodes.Add("misc.demo").Tag = DBOper.getGroups(" where groupname = 'misc.demo'")(0)
        Dim top As Integer = seed("top", "x", 2, 0, "x")
        seed("Re: top", "x", 1, top, "x")
        DBOper.addArticle("<demo@talmezo.test>", "x", "x", groupId("misc.demo"), DateTime.Now, 0, si.serverId, "demo")
        showGroup(f, svrNode, 2)
        ' A reply is selected in misc.test, and then another group is chosen in the server tree.
        f.tvThread.SelectedNode = f.tvThread.Nodes(0).Nodes(0)
        f.tvServer.SelectedNode = svrNode.Nodes(1)
        Dim replied As Boolean = False
        ' The timer records any PostForm that opens. None may open, because switching groups
        ' leaves no article to reply to.
        Dim t As Timer = whenShown(Of PostForm)(Sub(p)
                                                     replied = True
                                                     p.Close()
                                                 End Sub)
        f.mnuReply.PerformClick()
        t.Stop()
        Assert.False(replied)
        ' FindNext searches the newly chosen group and finds demo there.
        Config.instant.searchText = "demo"
        f.mnuFindNext.PerformClick()
        Assert.Equal("demo", f.tvThread.SelectedNode.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub DeleteThreadRemovesTheWholeThreadAfterTheWarning()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        Dim top As Integer = seed("top", "x", 3, 0, "x")
        Dim middle As Integer = seed("Re: top", "x", 2, top, "x")
        seed("Re: Re: top", "x", 1, middle, "x")
        seed("other", "x", 1, 0, "x")
        showGroup(f, svrNode, 4)
        ' The deepest reply is selected. Deleting the thread must still remove all three of its
        ' articles.
        f.tvThread.SelectedNode = f.tvThread.Nodes(1).Nodes(0).Nodes(0)
        Assert.Equal("Re: Re: top", f.tvThread.SelectedNode.Text)
        Dim warning = answerMessageBox(DialogResult.Yes)
        f.mnuDelThread.PerformClick()
        Assert.Equal(Constant.Warning_Delete_thread, warning())
        Assert.Equal("other()", texts(f.tvThread.Nodes))
        Assert.Equal(1, DBOper.getArticles(Nothing).Count)
        ' A search afterwards must still work on the remaining thread.
        Config.instant.searchText = "other"
        f.mnuFindNext.PerformClick()
        Assert.Equal("other", f.tvThread.SelectedNode.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ArticleIsSavedToAFileAndShownInRot13()
        freshStore()
        Config.instant.saveFileDir = Path.GetTempPath()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        seed("What? <News>", "x", 0, 0, "Hello World")
        showGroup(f, svrNode, 1)
        f.tvThread.SelectedNode = f.tvThread.Nodes(0)
        f.mnuSaveFile.PerformClick()
        ' The file name is the subject with ?, < and > dropped: "What? <News>" becomes "What
        ' News.txt".
        Dim saved As String = File.ReadAllText(Path.Combine(Path.GetTempPath(), "What News.txt"))
        ' The saved text opens with Subject, From and Newsgroup lines and ends with a blank line
        ' followed by the body.
        Assert.StartsWith("Subject: What? <News>" & vbCrLf & "From: x" & vbCrLf & "Newsgroup: misc.test", saved)
        Assert.EndsWith(vbCrLf & vbCrLf & "Hello World", saved)

        ' ROT13 changes only the body: "Hello World" becomes "Uryyb Jbeyq", while the Subject line
        ' stays.
        f.mnuROT13.PerformClick()
        Assert.StartsWith("Subject: What? <News>", f.rtbArticle.Text)
        Assert.EndsWith("Uryyb Jbeyq", f.rtbArticle.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub HardwareButtonsMoveToThePreviousAndNextArticle()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        Dim a As Integer = seed("a", "x", 2, 0, "x")
        seed("Re: a", "x", 1, a, "x")
        seed("b", "x", 1, 0, "x")
        showGroup(f, svrNode, 3)
        f.tvThread.SelectedNode = f.tvThread.Nodes(0)
        ' The window that takes the hardware buttons is read from FormMain's private btnWindow
        ' field, to address messages to its handle.
        Dim hwnd As IntPtr = CType(GetType(FormMain).GetField("btnWindow", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ButtonMessageWindow).Hwnd
        ' press builds a WM_HOTKEY with the key in WParam. MessageWindow.SendMessage hands it
        ' directly to that window's WndProc on this thread.
        Dim press As Action(Of KeysHardware) = Sub(key)
                                                   Dim m As Microsoft.WindowsCE.Forms.Message = Microsoft.WindowsCE.Forms.Message.Create(hwnd, ButtonMessageWindow.WM_HOTKEY, New IntPtr(key), IntPtr.Zero)
                                                   Microsoft.WindowsCE.Forms.MessageWindow.SendMessage(m)
                                               End Sub
        ' The default order puts b (1) above a (2), so Nodes(0) is b.
        Assert.Equal("b", f.tvThread.SelectedNode.Text)
        ' Hardware2 moves to the next article and enters replies: b, then a, then Re: a. Hardware1
        ' moves back: Re: a, then a, then b.
        press(KeysHardware.Hardware2)
        Assert.Equal("a", f.tvThread.SelectedNode.Text)
        press(KeysHardware.Hardware2)
        Assert.Equal("Re: a", f.tvThread.SelectedNode.Text)
        press(KeysHardware.Hardware1)
        press(KeysHardware.Hardware1)
        Assert.Equal("b", f.tvThread.SelectedNode.Text)
        f.Close()
    End Sub
    <Fact>
    Public Sub OptionsKeepTheReplyToColourAndTakeNewFontsAndFields()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        seed("options", "x", 0, 0, "x")
        showGroup(f, svrNode, 1)
        f.tvThread.SelectedNode = f.tvThread.Nodes(0)
        whenShown(Of OptionForm)(Sub(o)
                                     ' Inside the options form, a second watcher answers the
                                     ' colour dialog. It sets the ColorDialog held in the form's
                                     ' cd field to blue and closes the dialog with OK.
                                     whenShown(Function(d) d.GetType().Name = "DialogForm",
                                               Sub(d)
                                                   CType(GetType(OptionForm).GetField("cd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o), ColorDialog).Color = Color.Blue
                                                   d.DialogResult = DialogResult.OK
                                               End Sub)
                                     ' A panel has no PerformClick, so its protected OnClick is
                                     ' invoked through reflection to open the colour dialog.
                                     GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o.pnlColorReplyto, New Object() {EventArgs.Empty})
                                     Assert.Equal(Color.Blue.ToArgb, o.pnlColorReplyto.BackColor.ToArgb)
                                     ' Only the Reply-To colour changes; the date colour stays
                                     ' black.
                                     Assert.Equal(Color.Black.ToArgb, o.pnlColorDate.BackColor.ToArgb)
                                     o.chkShowReplyto.Checked = True
                                     o.cbFontSizeSvrGroup.SelectedItem = "10"
                                     o.cbFontSizeArticle.SelectedItem = "12"
                                     o.Close()
                                 End Sub)
        f.mnuOption.PerformClick()
        ' Config holds colours as Long, hence the CLng.
        Assert.Equal(CLng(Color.Blue.ToArgb), Config.instant.colorReplyto)
        Assert.Equal(CLng(Color.Black.ToArgb), Config.instant.colorDate)
        Assert.Equal(12, CInt(f.rtbArticle.Font.Size))
        Assert.Contains("Reply-To: ", f.rtbArticle.Text)
        ' The new article font size must also be written to the options file.
        Assert.Contains("fontSizeArticle=12", File.ReadAllText(IniFile))
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistrationRefusesACodeThatIsNotTheDevicesOwn()
        freshStore()
        ' An 80-byte buffer holds the owner name as UTF-16 at its start, with zeros after it. It
        ' is stored as the owner the registration form is expected to show.
        Dim owner As Byte() = New Byte(79) {}
        Text.Encoding.Unicode.GetBytes("Test Owner").CopyTo(owner, 0)
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("ControlPanel\Owner").SetValue("Owner", owner)
        Try
            Dim f As FormMain = startMain()
            whenShown(Of RegForm)(Sub(r)
                                      Assert.Equal("Test Owner", r.lblOwnerName.Text)
                                      ' The serial shown is the one genUserSN derives from the
                                      ' name's bytes in the current encoding.
                                      Assert.Equal(UserInfo.genUserSN(Util.getCurrentEncoding.GetBytes("Test Owner")), r.txtSerial.Text)
                                      ' A code that does not match is refused. The form reports an
                                      ' unregistered copy, and no code is saved.
                                      r.txtRegister.Text = "000000"
                                      r.btnReg.PerformClick()
                                      Assert.Equal("This is a unregister copy!", r.lblThank.Text)
                                      r.Close()
                                  End Sub)
            f.mnuReg.PerformClick()
            Assert.False(FormMain.isRegister)
            Assert.Null(Config.instant.registerCode)
            f.Close()
        Finally
            ' The key is removed even if an assert fails, so other tests find no owner.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("ControlPanel\Owner")
        End Try
    End Sub

    <Fact>
    Public Sub AboutOpens()
        freshStore()
        Dim f As FormMain = startMain()
        Dim shown As Boolean = False
        whenShown(Of AboutForm)(Sub(a)
                                    shown = True
                                    a.Close()
                                End Sub)
        f.mnuAbout.PerformClick()
        ' The flag is set inside the form's action, so True shows the About form really opened.
        Assert.True(shown)
        f.Close()
    End Sub

    <Fact>
    Public Sub ServerFormWarnsOfEachEmptyFieldWhileItsWarningIsOn()
        freshStore()
        Dim f As FormMain = startMain()
        Dim warnings As New ArrayList
        whenShown(Of ServerForm)(Sub(s)
                                     s.txtServerAddress.Text = Host
                                     ' With only the address filled, closing warns that the server
                                     ' name is needed. Answering No keeps the form open.
                                     Dim warned = answerMessageBox(DialogResult.No)
                                     s.Close()
                                     warnings.Add(warned())
                                     Assert.True(s.Visible)
                                     s.txtServerName.Text = "inn"
                                     ' With a name now given, the next missing field is the email.
                                     ' Answering Yes closes without saving, so no server is
                                     ' stored.
                                     warned = answerMessageBox(DialogResult.Yes)
                                     s.Close()
                                     warnings.Add(warned())
                                 End Sub)
        f.mnuAddSvr.PerformClick()
        ' Each warning is the missing-field text, then Constant.NewLine, then the
        ' close-without-save question.
        Assert.Equal(Constant.ServerName_Need & Constant.NewLine & Constant.Warning_Close_Without_Save, warnings(0))
        Assert.Equal(Constant.Email_Need & Constant.NewLine & Constant.Warning_Close_Without_Save, warnings(1))
        Assert.Equal(0, DBOper.getServers(Nothing).Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub EditMenuCutsCopiesAndPastesBetweenBoxes()
        freshStore()
        ' With this option off, abandoning the unfinished server form asks nothing.
        Config.instant.isWarnAbandonNewSvr = False
        Dim f As FormMain = startMain()
        whenShown(Of ServerForm)(Sub(s)
                                     ' Text boxes share FormMain.cmEdit as their context menu. Its
                                     ' items 0, 1 and 2 cut, copy and paste on the focused box.
                                     Assert.Same(FormMain.cmEdit, s.txtServerName.ContextMenu)
                                     s.txtServerName.Text = "copied"
                                     s.txtServerName.Focus()
                                     s.txtServerName.SelectAll()
                                     FormMain.cmEdit.MenuItems(1).PerformClick()
                                     s.txtNickname.Focus()
                                     ' Paste replaces the selected text, or goes in at the caret
                                     ' when nothing is selected.
                                     FormMain.cmEdit.MenuItems(2).PerformClick()
                                     Assert.Equal("copied", s.txtNickname.Text)
                                     s.txtEmail.Text = "cut me"
                                     s.txtEmail.Focus()
                                     s.txtEmail.SelectAll()
                                     FormMain.cmEdit.MenuItems(0).PerformClick()
                                     Assert.Equal("", s.txtEmail.Text)
                                     s.txtNickname.Focus()
                                     s.txtNickname.SelectAll()
                                     FormMain.cmEdit.MenuItems(2).PerformClick()
                                     Assert.Equal("cut me", s.txtNickname.Text)
                                     ' a second paste goes in after the first
                                     s.txtNickname.Text = "[]"
                                     ' The caret sits after "[". The first paste gives "[cut me]"
                                     ' and leaves the caret after the pasted text, so the second
                                     ' lands there too: "[cut mecut me]".
                                     s.txtNickname.SelectionStart = 1
                                     FormMain.cmEdit.MenuItems(2).PerformClick()
                                     FormMain.cmEdit.MenuItems(2).PerformClick()
                                     Assert.Equal("[cut mecut me]", s.txtNickname.Text)
                                     s.Close()
                                 End Sub)
        f.mnuAddSvr.PerformClick()
        f.Close()

        ' text that the clipboard does not take leaves it closed for others
        Assert.False(Global.TalmeZo.Clipboard.SetClipboardText(""))
        Dim taken As Boolean = False
        ' The set runs on a separate thread, so it succeeds only if the failed call did not keep
        ' the clipboard.
        Dim otherThread As New Threading.Thread(Sub() taken = Global.TalmeZo.Clipboard.SetClipboardText("next"))
        otherThread.Start()
        otherThread.Join()
        Assert.True(taken)
        ' the library's clipboard allocates through the same LocalAlloc
        Assert.True(com.renritor.util.ce.Clipboard.SetClipboardText("shared"))
        ' Text set through the other clipboard class must read back through TalmeZo's own.
        Assert.Equal("shared", Global.TalmeZo.Clipboard.GetClipboardText())
    End Sub

    <Fact>
    Public Sub MinimizeFindsTheMainWindowAndCloseSavesOptionsAndClosesSessions()
        freshStore()
        Dim f As FormMain = startMain()
        Dim si As ServerItem = CType(addInn(f).Tag, ServerItem)
        ' forceStart opens the server's session, so the close can be seen to end it.
        Assert.Equal(Errs.OK, si.session.forceStart())
        ' The main window must be found by its title, Constant.mainFormName.
        Assert.NotEqual(IntPtr.Zero, WindowUtil.FindWindow("", Constant.mainFormName))
        f.mnuMin.PerformClick()
        ' A setting changed after startup must reach the options file when the window closes
        ' through its menu.
        Config.instant.sortBy = Constant.sortByAuthor
        f.mnuClose.PerformClick()
        ' mnuClose closes the form itself, and the session must be disconnected afterwards.
        Assert.False(si.session.isConnected)
        Assert.Contains("sortBy=" & Constant.sortByAuthor, File.ReadAllText(IniFile))
    End Sub
End Class
