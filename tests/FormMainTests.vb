Imports System.IO

''' <summary>
''' The jobs of the main window, started from its menus as a user starts them.
''' </summary>
Public Class FormMainTests

    Private Function startMain() As FormMain
        Dim f As New FormMain
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' A stored server on the INN reader port with misc.test subscribed; returns its tree node.
    ''' </summary>
    Private Function addInn(ByVal f As FormMain) As TreeNode
        DBOper.addServer("inn", Host, OpenPort, "", "", "me@talmezo.test", "Me", "sig")
        Dim si As ServerItem = CType(DBOper.getServers(Nothing)(0), ServerItem)
        DBOper.addGroup("misc.test", True, si.serverId)
        DBOper.updateGroupSubed(si.serverId, "misc.test", True)
        Dim node As New TreeNode(si.serverName)
        node.Tag = si
        f.tvServer.Nodes.Add(node)
        Return node
    End Function

    Private Function groupId(ByVal name As String) As Integer
        Return CType(DBOper.getGroups(" where groupname = ?", name)(0), GroupItem).groupId
    End Function

    <Fact>
    Public Sub StartReadsOptionsCreatesTheDatabaseAndFillsTheTree()
        freshStore()
        DBOper.addServer("inn", Host, OpenPort, "", "", "me@talmezo.test", "Me", "")
        Dim sid As Integer = DBOper.getServerIdByName("inn")
        DBOper.addGroup("misc.test", True, sid)
        DBOper.addGroup("misc.demo", True, sid)
        DBOper.updateGroupSubed(sid, "misc.test", True)
        DBOper.addArticle("<old@talmezo.test>", "body", "a", groupId("misc.test"), DateTime.Now.AddDays(-100), 0, sid, "old")
        DBOper.addArticle("<new@talmezo.test>", "body", "a", groupId("misc.test"), DateTime.Now, 0, sid, "new")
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
        Assert.Equal(Constant.Advertisement, stored.signature)

        f.tvServer.SelectedNode = f.tvServer.Nodes(0)
        whenShown(Of ServerForm)(Sub(s)
                                     Assert.Equal("inn", s.txtServerName.Text)
                                     s.txtServerName.Text = "renamed"
                                     s.Close()
                                 End Sub)
        f.mnuEditSvr.PerformClick()
        Assert.Equal("renamed", f.tvServer.Nodes(0).Text)
        Assert.Equal("renamed", CType(DBOper.getServers(Nothing)(0), ServerItem).serverName)

        Dim warning = answerMessageBox(DialogResult.No)
        f.mnuDelSvr.PerformClick()
        Assert.Equal(Constant.Warning_Delete_Server, warning())
        Assert.Equal(1, f.tvServer.Nodes.Count)
        warning = answerMessageBox(DialogResult.Yes)
        f.mnuDelSvr.PerformClick()
        Assert.Equal(0, f.tvServer.Nodes.Count)
        Assert.Equal(0, DBOper.getServers(Nothing).Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub DeleteServerAsksNothingWhileItsWarningIsOff()
        freshStore()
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
        f.mnuGetGroups.PerformClick()
        Assert.Equal(Constant.Get_Groups, confirm())
        Dim unsub As ArrayList = DBOper.getUnsubGroups(CType(svrNode.Tag, ServerItem).serverId)
        Assert.Contains(unsub.ToArray(), Function(g) CType(g, GroupItem).groupName = "misc.demo")
        Assert.Equal(1, DBOper.getGroups(" where groupname = 'misc.test'").Count)

        whenShown(Of SubForm)(Sub(s)
                                  s.txtFilter.Text = "misc.demo"
                                  s.btnFilter.PerformClick()
                                  s.lstUnsub.Items(0).Selected = True
                                  s.btnAdd.PerformClick()
                                  s.Close()
                              End Sub)
        f.mnuSubscribe.PerformClick()
        Assert.Equal(2, svrNode.Nodes.Count)
        Assert.True(CType(DBOper.getGroups(" where groupname = 'misc.demo'")(0), GroupItem).subed)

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
        Assert.True(si.lastCheck > DateTime.Now.AddMinutes(-1))
        Assert.Equal(1, DBOper.getGroups(" where groupname = 'misc.demo'").Count)
        f.Close()
    End Sub
End Class
