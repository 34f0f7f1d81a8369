' Shows a modal progress window while a background thread downloads either a server's group list
' or new articles for chosen groups into the local database. The worker thread writes the shared
' fields strStatus, strGroup, strServer, maxValue and value, then calls Invoke so the update
' methods copy them into the labels and progress bar on the UI thread. The shared isCanceled flag
' links the two threads. The close button or any close sets it, the worker polls it between
' batches, and the Load loop waits on it. When the worker finishes, it closes the form through
' closeForm, which sets the same flag.
Imports System.Threading
Imports OpenNETCF.Windows.Forms
Public Class DLStatusForm
    Private status As Integer
    Private si As ServerItem
    Private groups As ArrayList
    Private beginTime As Long
    Private isCanceled As Boolean = False
    Private displayinterval As Integer = 20
    ''' <summary>
    ''' Values compared against the status field. Any value other than the group-list one is treated
    ''' as an article download.
    ''' </summary>
    Public Shared Status_Download_GroupList As Integer = 1
    Public Shared Status_Download_Article As Integer = 2
    ''' <summary>
    ''' Handoff values written by the worker thread just before an Invoke of the matching update
    ''' method. A value is only guaranteed to appear if it is set before that Invoke.
    ''' </summary>
    Public strStatus, strGroup, strServer As String
    Public maxValue, value As Integer

    ''' <summary>
    ''' For a group-list download, groups holds the groups already known for the server. For an
    ''' article download, it holds the GroupItems to fetch.
    ''' </summary>
    Public Sub New(ByVal status As Integer, ByVal si As ServerItem, ByVal groups As ArrayList)
        Me.status = status
        Me.si = si
        Me.groups = groups
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Every close path, whether the button, closeForm or the system, sets the cancel flag here.
    ''' This lets the worker stop and the Load loop return.
    ''' </summary>
    Private Sub DLStatusForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        cancelDownload()
    End Sub

    ''' <summary>
    ''' Starts the worker, then keeps pumping messages inside Load. Load returns only after
    ''' isCanceled becomes true, and that happens only through cancelDownload.
    ''' </summary>
    Private Sub DLStatusForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        beginTime = DateTime.Now.Ticks
        If Me.status = DLStatusForm.Status_Download_GroupList Then
            Me.lblStatus.Text = "Downloading group list..."
            Me.lblServer.Text = Me.si.serverName
        Else
            Me.lblStatus.Text = "Downloading article..."
            Me.lblServer.Text = Me.si.serverName
        End If

        Dim downloadThread As Thread = New Thread(AddressOf beginDownload)
        downloadThread.Start()

        ' DoEvents keeps the labels and Invoke calls serviced while Load has not returned. The 100
        ' ms sleep sets how often the flag is checked.
        While True
            If Me.isCanceled = False Then
                System.Windows.Forms.Application.DoEvents()
                Thread.Sleep(100)
            Else
                Exit While
            End If
        End While

    End Sub

    ''' <summary>
    ''' Marks the download as canceled. In debug mode it also reports the elapsed time on the main
    ''' form.
    ''' </summary>
    Private Sub cancelDownload()
        Me.isCanceled = True
        If FormMain.isDebug = True Then
            If Me.status = DLStatusForm.Status_Download_Article Then
                ' Ticks are 100 ns units, so dividing by 10,000,000 gives seconds. For example, a
                ' difference of 25,000,000 ticks reports 2.5 seconds.
                FormMain.lblStatus.Text = "download article using " & (DateTime.Now.Ticks - Me.beginTime) / 10000000 & " seconds"
            Else
                FormMain.lblStatus.Text = "download group list using " & (DateTime.Now.Ticks - Me.beginTime) / 10000000 & " seconds"
            End If

        End If
    End Sub

    Private Sub btnCls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCls.Click
        cancelDownload()
        Me.Close()
    End Sub

    Public Sub updateSvrTxt(ByVal sender As Object, ByVal e As EventArgs)
        Me.lblServer.Text = Me.strServer
    End Sub

    Public Sub updateGroupTxt(ByVal sender As Object, ByVal e As EventArgs)
        Me.lblGroup.Text = Me.strGroup
    End Sub

    Public Sub updateStatusTxt(ByVal sender As Object, ByVal e As EventArgs)
        Me.lblStatus.Text = Me.strStatus
    End Sub

    ''' <summary>
    ''' Maximum is set before Value so that the new value falls inside the new range.
    ''' </summary>
    Public Sub updateProg(ByVal sender As Object, ByVal e As EventArgs)
        Me.progBar.Maximum = maxValue
        Me.progBar.Value = value
    End Sub

    ''' <summary>
    ''' Fetches the full group list and adds each group that existExistingItems.Contains does not
    ''' match, then stamps the server's last-check time. Returning early on cancel gives False and
    ''' skips the server update and closeForm.
    ''' </summary>
    Private Function downloadGroupLists(ByVal si As ServerItem, ByVal existGroupItems As ArrayList) As Boolean
        Dim groups As ArrayList = New ArrayList()
        If (si.session.forceStart = Errs.OK) Then
            If si.session.getAllGroups(groups) = Errs.OK AndAlso groups IsNot Nothing Then
                ' This is checked after the potentially long list fetch, so no rows are written
                ' once the user has closed the form.
                If isCanceled Then Exit Function
                Me.maxValue = groups.Count
                Me.value = 0

                strStatus = "Saving group list..."
                lblStatus.Invoke(New EventHandler(AddressOf Me.updateStatusTxt))

                Dim i As Integer = 0
                For Each gp As Group In groups
                    ' Cancellation is checked only every 20 groups. Up to 19 more groups can be
                    ' saved after the flag is set.
                    If (i Mod displayinterval = 0) Then
                        If isCanceled Then Exit Function
                    End If
                    Dim gi As GroupItem = New GroupItem()
                    gi.groupName = gp.getName()
                    If existGroupItems Is Nothing OrElse Not existGroupItems.Contains(gi) Then
                        DBOper.addGroup(gp.getName(), gp.getPostingAllowed(), si.serverId)
                    End If
                    i += 1
                    ' Progress moves at 20, 40, … and on the last group, so the bar ends full even
                    ' when the count is not a multiple of 20.
                    If i Mod displayinterval = 0 OrElse i = maxValue Then
                        If Not isCanceled Then
                            Me.value = i
                            Me.strGroup = gp.getName
                            progBar.Invoke(New EventHandler(AddressOf Me.updateProg))
                        End If
                    End If
                Next
            End If
            ' This runs whenever the session started, even if getAllGroups failed.
            si.lastCheck = System.DateTime.Now
            DBOper.updateServer(si.serverId, si.serverName, si.session.getHostAddress, si.session.getPort, si.session.userName, si.session.passwd, si.email, si.userDisplayName, si.signature, si.lastCheck)
            groups.Clear()
            groups = Nothing
        End If
        Me.Invoke(New EventHandler(AddressOf closeForm))
        Return True
    End Function


    ''' <summary>
    ''' For each group, fetches article ids starting from the stored high mark and saves each
    ''' article's header, and optionally its body. It then records the last fetched id as the
    ''' group's new high mark.
    ''' </summary>
    Private Function downloadGroupArticle(ByRef serverItem As ServerItem, ByRef downloadGroups As ArrayList) As Integer
        Dim gi As GroupItem
        Dim maxSvrArticleId As Integer
        Dim body As String
        If (serverItem.session.forceStart() <> Errs.OK) Then
            Me.Invoke(New EventHandler(AddressOf closeForm))
            Return -1
        End If
        For Each gi In downloadGroups
            ' Each group starts with no article fetched, so finishDownload never stores another
            ' group's article number as this group's high mark.
            maxSvrArticleId = 0
            If isCanceled Then Exit For
            Dim newArticleIds As ArrayList = New ArrayList()

            Cursor.Current = Cursors.WaitCursor
            Dim groupMaxSvrArticleId As Integer = DBOper.getGroupMaxSvrArticleId(gi.groupId)
            ' Articles are only processed when this returns Errs.OK. A failing group is skipped
            ' and its high mark is left unchanged.
            Dim r As Integer = serverItem.session.getAllArticleIDs(gi.groupName, newArticleIds, groupMaxSvrArticleId)

            If r = Errs.OK Then
                ' Maps message ids already in the database to local article ids. It is used to
                ' resolve parents from the References header.
                Dim messageid_articleid_hash As Hashtable = DBOper.getMessageid_Articleid_Hash(gi.groupId)
                Dim contentList As ArrayList = New ArrayList()
                Dim beginIndex As Integer
                Dim endIndex As Integer
                ' Example with 500 new ids and a limit of 100: the newest range is 400–499 and the
                ' oldest range is 0–99. Either way maxValue becomes 100.
                If (Config.instant().isLimitDownloadArticleCount = True) Then
                    If (Config.instant().isDownloadNewestArticle = True) Then
                        beginIndex = Math.Max(newArticleIds.Count - Config.instant().downloadArticleLimitCount, 0)
                        endIndex = newArticleIds.Count - 1
                    Else
                        beginIndex = 0
                        endIndex = Math.Min(Config.instant().downloadArticleLimitCount - 1, newArticleIds.Count - 1)
                    End If
                Else
                    beginIndex = 0
                    endIndex = newArticleIds.Count - 1
                End If
                If (isCanceled) Then Exit For
                Me.maxValue = endIndex - beginIndex + 1
                Me.value = 0
                Me.strGroup = gi.groupName
                lblGroup.Invoke(New EventHandler(AddressOf Me.updateGroupTxt))
                For i As Integer = beginIndex To endIndex
                    body = Nothing
                    ' The id is recorded before saving. After a cancel it names the last article
                    ' that was actually processed.
                    maxSvrArticleId = newArticleIds.Item(i)
                    Dim a As Article = New Article(maxSvrArticleId)
                    serverItem.session.getArticleHeader(a)
                    Dim ah As ArticleHeader = a.getHeader
                    Dim refField As String = ah.getFieldValue(ArticleHeader.REFERENCES)
                    Dim d As Date = Util.getNewsDateTime(ah.getFieldValue(ArticleHeader.DATE))
                    Dim from As String = ah.getFieldValue(ArticleHeader.FROM)
                    Dim newsSubject As String = ah.getFieldValue(ArticleHeader.SUBJECT)
                    Dim mID As String = ah.getFieldValue(ArticleHeader.MESSAGE_ID)
                    Dim lines As Integer = 0
                    If (Util.isBlankOrNull(from)) Then
                        from = Constant.NoAuthor
                    End If
                    If (Util.isBlankOrNull(newsSubject)) Then
                        newsSubject = Constant.NoSubject
                    End If
                    If (Config.instant.isDownloadArticleBody) Then
                        Try
                            ' A missing or non-numeric Lines header leaves lines at 0. Such
                            ' articles always pass the length limit and have their body fetched.
                            lines = CInt(ah.getFieldValue(ArticleHeader.LINES))
                        Catch ex As Exception

                        End Try
                        If (Not Config.instant().isLimitDownloadArticleLinesCount OrElse lines <= Config.instant().downloadArticleLimitLinesCount) Then
                            body = serverItem.session.getArticleBody(maxSvrArticleId) + Constant.NewLine
                        End If
                    End If

                    ' The References ids are walked from last to first, so the nearest ancestor
                    ' already known wins. An id not yet in the hash but saved earlier in this run
                    ' is looked up in the database and cached. Otherwise parentid stays 0.
                    Dim parentid As Integer = 0
                    If (Not Util.isBlankOrNull(refField)) Then
                        Dim reg As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex(" ")
                        Dim refArray As String() = reg.Split(refField)
                        For k As Integer = refArray.Length - 1 To 0 Step -1
                            Dim refmessageid As String = refArray(k)
                            Dim refarticleid_in_db As Object = messageid_articleid_hash(refmessageid)
                            If (refarticleid_in_db Is Nothing) Then
                                If (contentList.Contains(refmessageid)) Then
                                    parentid = DBOper.getParentArticleId(refmessageid)
                                    If (parentid > 0) Then
                                        messageid_articleid_hash.Add(refmessageid, parentid)
                                        Exit For
                                    End If
                                End If
                            Else
                                parentid = CType(refarticleid_in_db, Integer)
                                Exit For
                            End If
                        Next
                    End If

                    ' Records the message id before saving, so later articles in the same group
                    ' can find this one as a parent.
                    contentList.Add(mID)
                    Dim saveThread As SaveArticleThread = New SaveArticleThread(mID, body, from, gi.groupId, d, parentid, serverItem.serverId, newsSubject)
                    saveThread.work()

                    r = r + 1
                    ' Updates happen at offsets 0, 20, 40, … and at the end. Value shows 1, 21,
                    ' 41, … because it counts the current article.
                    If ((i - beginIndex) Mod displayinterval = 0 OrElse i = endIndex) Then
                        ' Jumps past the per-group update so that finishDownload saves the mark of
                        ' the last article that was processed.
                        If isCanceled = True Then GoTo finishDownload
                        Me.strStatus = newsSubject
                        Me.value = i - beginIndex + 1
                        progBar.Invoke(New EventHandler(AddressOf Me.updateProg))
                    End If
                Next i
                ' Stores the last fetched id (endIndex), not the largest available id. When the
                ' oldest articles are chosen under a limit, the rest remain above the mark.
                If (newArticleIds.Count > 0) Then
                    DBOper.updateGroupMaxSvrArticleId(maxSvrArticleId, gi.groupId)
                End If
            End If
        Next gi
finishDownload:
        ' After a cancel, saves the high mark reached in the current group. After a normal finish,
        ' it rewrites the last group's mark.
        If (maxSvrArticleId > 0) Then
            If (Not gi Is Nothing) Then
                DBOper.updateGroupMaxSvrArticleId(maxSvrArticleId, gi.groupId)
            End If
        End If
        Me.Invoke(New EventHandler(AddressOf closeForm))
        Return -1
    End Function


    ''' <summary>
    ''' Thread entry point. It chooses the download kind from the status passed to the constructor.
    ''' </summary>
    Public Sub beginDownload()
        If (Me.status = DLStatusForm.Status_Download_GroupList) Then
            downloadGroupLists(si, groups)
        Else
            downloadGroupArticle(si, groups)
        End If
    End Sub
    ''' <summary>
    ''' Invoked from the worker so that Close runs on the UI thread. Closing then sets isCanceled
    ''' and ends the Load loop.
    ''' </summary>
    Private Sub closeForm(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub DLStatusForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

    End Sub
End Class
