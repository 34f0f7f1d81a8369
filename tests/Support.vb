Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' What the tests share: a fresh database and options, articles put on the INN server, and
''' answers to the dialogs that the program opens.
''' </summary>
Public Module Support
    Public ReadOnly DbFile As String = Path.Combine(Helper.getStoragePath(), Constant.dbFileName)
    Public ReadOnly IniFile As String = Path.Combine(Helper.getStoragePath(), Constant.iniFileName)
    Public Const Host As String = "127.0.0.1"
    Public Const OpenPort As Integer = 1119
    Public Const AuthPort As Integer = 1120

    ''' <summary>
    ''' An empty database made by createDb, no options file and the default options.
    ''' </summary>
    Public Sub freshStore()
        Directory.CreateDirectory(Helper.getStoragePath())
        File.Delete(DbFile)
        File.Delete(IniFile)
        DBOper.createDb(DbFile)
        Dim defaults As Object = Activator.CreateInstance(GetType(Config), True)
        For Each field As Reflection.FieldInfo In GetType(Config).GetFields()
            field.SetValue(Config.instant, field.GetValue(defaults))
        Next
        FormMain.isRegister = False
    End Sub

    ''' <summary>
    ''' Posts an article with its own Date header straight to the server and returns its
    ''' Message-ID.
    ''' </summary>
    Public Function postRaw(ByVal group As String, ByVal subject As String, ByVal body As String, Optional ByVal references As String = Nothing, Optional ByVal extraHeader As String = Nothing) As String
        Dim messageId As String = "<" & Guid.NewGuid().ToString("N") & "@talmezo.test>"
        Using client As New TcpClient(Host, OpenPort)
            Dim reader As New StreamReader(client.GetStream())
            Dim writer As New StreamWriter(client.GetStream())
            writer.NewLine = vbCrLf
            writer.AutoFlush = True
            reader.ReadLine()
            writer.WriteLine("POST")
            Assert.StartsWith("340", reader.ReadLine())
            writer.WriteLine("From: Tester <tester@talmezo.test>")
            writer.WriteLine("Newsgroups: " & group)
            writer.WriteLine("Subject: " & subject)
            writer.WriteLine("Message-ID: " & messageId)
            writer.WriteLine("Date: " & DateTime.UtcNow.ToString("ddd, dd MMM yyyy HH:mm:ss +0000", Globalization.CultureInfo.InvariantCulture))
            If references IsNot Nothing Then writer.WriteLine("References: " & references)
            If extraHeader IsNot Nothing Then writer.WriteLine(extraHeader)
            writer.WriteLine("")
            writer.WriteLine(body)
            writer.WriteLine(".")
            Assert.StartsWith("240", reader.ReadLine())
            writer.WriteLine("QUIT")
        End Using
        Return messageId
    End Function

    ''' <summary>
    ''' Runs answer on the next form that opens and fits, inside that form's message loop; stopping
    ''' the timer that it gives takes the answer back.
    ''' </summary>
    Public Function whenShown(ByVal fits As Func(Of Form, Boolean), ByVal answer As Action(Of Form)) As Timer
        Dim timer As New Timer()
        timer.Interval = 50
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.Visible AndAlso fits(f) Then
                                           timer.Stop()
                                           answer(f)
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    Public Function whenShown(Of T As Form)(ByVal answer As Action(Of T)) As Timer
        Return whenShown(Function(f) TypeOf f Is T, Sub(f) answer(CType(f, T)))
    End Function

    ''' <summary>
    ''' Answers the next message box and gives its text once it has been shown.
    ''' </summary>
    Public Function answerMessageBox(ByVal result As DialogResult) As Func(Of String)
        Dim text As String = Nothing
        whenShown(Function(f) f.GetType().Name = "MessageBoxForm",
                  Sub(f)
                      text = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                      f.DialogResult = result
                  End Sub)
        Return Function() text
    End Function

    Public Function startMain() As FormMain
        Dim f As New FormMain
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' A stored server on the INN reader port with misc.test subscribed; returns its tree node.
    ''' </summary>
    Public Function addInn(ByVal f As FormMain) As TreeNode
        DBOper.addServer("inn", Host, OpenPort, "", "", "me@talmezo.test", "Me", "sig")
        Dim si As ServerItem = CType(DBOper.getServers(Nothing)(0), ServerItem)
        DBOper.addGroup("misc.test", True, si.serverId)
        DBOper.updateGroupSubed(si.serverId, "misc.test", True)
        Dim node As New TreeNode(si.serverName)
        node.Tag = si
        node.Nodes.Add("misc.test").Tag = DBOper.getGroups(Nothing)(0)
        f.tvServer.Nodes.Add(node)
        Return node
    End Function

    Public Function groupId(ByVal name As String) As Integer
        Return CType(DBOper.getGroups(" where groupname = ?", name)(0), GroupItem).groupId
    End Function

    ''' <summary>
    ''' The highest article number the server has in the group now.
    ''' </summary>
    Public Function highMark(Optional ByVal group As String = "misc.test") As Integer
        Dim s As New Session(Host, OpenPort)
        s.forceStart()
        Dim ids As New ArrayList
        s.getAllArticleIDs(group, ids, 0)
        s.close()
        If ids.Count = 0 Then Return 0
        Return CInt(ids(ids.Count - 1))
    End Function

    ''' <summary>
    ''' Selects misc.test once the saving threads have stored count articles in it.
    ''' </summary>
    Public Sub showGroup(ByVal f As FormMain, ByVal svrNode As TreeNode, ByVal count As Integer)
        Dim until As DateTime = DateTime.Now.AddSeconds(10)
        While DBOper.getArticles(" where groupid = ?", groupId("misc.test")).Count < count AndAlso DateTime.Now < until
            Threading.Thread.Sleep(100)
        End While
        f.tvServer.SelectedNode = svrNode
        f.tvServer.SelectedNode = svrNode.Nodes(0)
    End Sub

    Public Function storedArticle(ByVal subject As String) As ArticleItem
        Return CType(DBOper.getArticles(" where subject = ?", subject)(0), ArticleItem)
    End Function

    ''' <summary>
    ''' Stores an article in misc.test and returns its id.
    ''' </summary>
    Public Function seed(ByVal subject As String, ByVal from As String, ByVal daysAgo As Integer, ByVal parentId As Integer, ByVal body As String, Optional ByVal messageId As String = Nothing) As Integer
        If messageId Is Nothing Then messageId = "<" & Guid.NewGuid().ToString("N") & "@talmezo.test>"
        Dim sid As Integer = CType(DBOper.getServers(Nothing)(0), ServerItem).serverId
        DBOper.addArticle(messageId, body, from, groupId("misc.test"), DateTime.Now.AddDays(-daysAgo), parentId, sid, subject)
        Return storedArticle(subject).articleId
    End Function

End Module
