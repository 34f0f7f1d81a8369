' Runs one download job against a news server, either fetching the full group list or fetching new
' articles for chosen groups, while reporting progress to a DLStatusForm. The constructor stores
' the mode and the group list, and beginDownload picks the matching routine. Both routines write
' status text, server, group and counters into shared fields and then call frm.Invoke with
' updateGUI, which copies those fields onto the form on its UI thread. The public isCanceled flag
' is polled between steps. Both routines close the form through closeForm when they finish
' normally.
Imports System.Text.RegularExpressions

Public Class DownloadThread
    Private status As Integer
    Private si As ServerItem
    Private existGroupLists, downloadGroups As ArrayList
    Private frm As DLStatusForm
    ''' <summary>
    ''' Set from outside this class and read only at checkpoints, so a cancel takes effect at the
    ''' next check, not at once.
    ''' </summary>
    Public isCanceled As Boolean
    Private strStatus, strGroup, strServer As String
    Private maxValue, value As Integer
    ''' <summary>
    ''' Progress is pushed to the form, and cancel is polled in the group loop, once per this many
    ''' items, which avoids an Invoke per item.
    ''' </summary>
    Private displayInterval As Integer = 20
    Public Sub beginDownload()
        If status = DLStatusForm.Status_Download_GroupList Then
            downloadGroupLists(si, existGroupLists)
        Else
            downloadGroupArticle(si, downloadGroups)
        End If
    End Sub
    ''' <summary>
    ''' The meaning of groups depends on status: for an article download it is the list of groups to
    ''' fetch, otherwise it is the groups already known, which are skipped when saving.
    ''' </summary>
    Public Sub New(ByVal status As Integer, ByVal si As ServerItem, ByVal groups As ArrayList, ByRef frm As DLStatusForm)
        Me.status = status
        Me.si = si
        If status = DLStatusForm.Status_Download_Article Then
            Me.downloadGroups = groups
        Else
            Me.existGroupLists = groups
        End If
        Me.frm = frm
    End Sub

    Private Function downloadGroupLists(ByVal si As ServerItem, ByVal existGroupItems As ArrayList) As Boolean
        Dim allGroups As ArrayList = New ArrayList
        If isCanceled Then Exit Function
        strStatus = "Downloading group list..."
        strServer = si.serverName
        frm.Invoke(New EventHandler(AddressOf updateGUI))
        ' Group saving and the server record update run only if the session starts; otherwise the
        ' form just closes.
        If si.session.forceStart() = Errs.OK Then
            If si.session.getAllGroups(allGroups) = Errs.OK AndAlso Not allGroups Is Nothing Then
                If isCanceled Then Exit Function
                maxValue = allGroups.Count
                value = 0
                strStatus = "Saving group list..."
                frm.Invoke(New EventHandler(AddressOf updateGUI))
                Dim tmpGroup As Group
                Dim j As Integer = 0
                For Each tmpGroup In allGroups
                    ' Checks cancel only when j is 0, 20, 40 and so on, the same cadence as the
                    ' progress updates.
                    If j Mod displayInterval = 0 AndAlso isCanceled Then Exit Function
                    Dim gi As GroupItem = New GroupItem()

                    gi.groupName = tmpGroup.getName()

                    ' Contains compares with Equals, so whether a group counts as existing depends
                    ' on how GroupItem compares; a Nothing list means every group is added.
                    If existGroupItems Is Nothing OrElse Not existGroupItems.Contains(gi) Then
                        DBOper.addGroup(tmpGroup.getName(), tmpGroup.getPostingAllowed(), si.serverId)
                    End If

                    j += 1
                    ' With 45 groups, the form updates at 20, 40 and 45, so the bar always ends
                    ' full.
                    If j Mod displayInterval = 0 OrElse j = maxValue Then
                        If Not isCanceled Then
                            value = j
                            strGroup = tmpGroup.getName()
                            frm.Invoke(New EventHandler(AddressOf updateGUI))
                        End If
                    End If
                Next
            End If
            ' Runs whenever the session started, even if getAllGroups failed, stamping the server
            ' with the current time.
            DBOper.updateServer(si.serverId, si.serverName, si.session.getHostAddress(), si.session.getPort(), si.session.userName, si.session.passwd, si.email, si.userDisplayName, si.signature, DateTime.Now)
            allGroups.Clear()
            allGroups = Nothing
        End If
        frm.Invoke(New EventHandler(AddressOf closeForm))
        Return True
    End Function

    Private Function downloadGroupArticle(ByRef serverItem As ServerItem, ByRef downloadGroups As ArrayList) As Integer
        Dim i As Integer
        Dim newsArticleId As Integer
        Dim gi As GroupItem
        If isCanceled Then GoTo finishDownload
        strStatus = "Downloading articles..."
        strServer = serverItem.serverName
        frm.Invoke(New EventHandler(AddressOf updateGUI))
        If serverItem.session.forceStart <> Errs.OK Then GoTo finishDownload
        For Each gi In downloadGroups
            ' Nothing is fetched yet for this group, so finishDownload stores no other group's id.
            newsArticleId = 0
            If isCanceled Then Exit For
            Dim NewArticleIds As ArrayList = New ArrayList

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' The stored high mark from the previous run is passed to the server query, and is
            ' advanced after this group or at finishDownload.
            Dim maxSvrArticleId As Integer = DBOper.getGroupMaxSvrArticleId(gi.groupId)
            Dim result As Integer = serverItem.session.getAllArticleIDs(gi.groupName, NewArticleIds, maxSvrArticleId)
            If result = Errs.OK Then
                Dim existMsgHash As Hashtable = DBOper.getMessageid_Articleid_Hash(gi.groupId)
                Dim existMsgs As New ArrayList

                '// check download limit
                Dim first As Integer, last As Integer
                ' With 100 new ids and a limit of 30: newest gives first=70 and last=99, oldest
                ' gives first=0 and last=29, and both give maxValue=30; with no ids last=-1, so
                ' the loop is skipped.
                If Config.instant.isLimitDownloadArticleCount Then
                    If Config.instant.isDownloadNewestArticle Then
                        first = Math.Max(NewArticleIds.Count - Config.instant.downloadArticleLimitCount, 0)
                        last = NewArticleIds.Count - 1
                    Else
                        first = 0
                        last = Math.Min(Config.instant.downloadArticleLimitCount - 1, NewArticleIds.Count - 1)
                    End If
                Else
                    first = 0
                    last = NewArticleIds.Count - 1
                End If

                If isCanceled Then Exit For
                maxValue = last - first + 1
                value = 0
                strGroup = gi.groupName
                frm.Invoke(New EventHandler(AddressOf updateGUI))
                For i = first To last
                    newsArticleId = NewArticleIds(i)
                    Dim cArticle As Article = New Article(newsArticleId)

                    serverItem.session.getArticleHeader(cArticle)
                    Dim header As ArticleHeader = cArticle.getHeader()
                    Dim strBody As String
                    Dim sRef, author, subject, msg As String
                    Dim newsDate As DateTime
                    strBody = Nothing
                    sRef = header.getFieldValue(ArticleHeader.REFERENCES)
                    newsDate = Util.getNewsDateTime(header.getFieldValue(ArticleHeader.DATE))
                    author = header.getFieldValue(ArticleHeader.FROM)
                    subject = header.getFieldValue(ArticleHeader.SUBJECT)
                    msg = header.getFieldValue(ArticleHeader.MESSAGE_ID)
                    If Util.isBlankOrNull(author) Then
                        author = Constant.NoAuthor 'handle bad article. eg. (no from)
                    End If
                    If Util.isBlankOrNull(subject) Then
                        subject = Constant.NoSubject
                    End If
                    Dim iLines As Int32 = 0
                    If Config.instant.isDownloadArticleBody Then
                        Try
                            ' The Lines value is converted to an integer; if it is missing or not
                            ' numeric the conversion throws and iLines stays 0, so the line limit
                            ' lets the body through.
                            iLines = header.getFieldValue(ArticleHeader.LINES)
                        Catch ex As Exception
                            'the Lines header has no valid value
                        End Try
                        If Not Config.instant.isLimitDownloadArticleLinesCount OrElse _
                            iLines <= Config.instant.downloadArticleLimitLinesCount Then
                            ' Body is fetched only when body download is on and the article is
                            ' within the line limit; otherwise strBody stays Nothing.
                            strBody = serverItem.session.getArticleBody(newsArticleId) & Constant.NewLine
                        End If
                    End If

                    Dim parentArticleId As Integer = 0
                    If Not Util.isBlankOrNull(sRef) Then
                        ' References holds space-separated message ids with the nearest ancestor
                        ' last, so the scan runs from the end and takes the first known one as
                        ' parent.
                        Dim MessageIdRefs() As String = (New Regex(" ")).Split(sRef)
                        Dim len As Integer = UBound(MessageIdRefs)

                        Dim k As Integer
                        For k = len To 0 Step -1
                            Dim msgs As String = MessageIdRefs(k)
                            ' The hash maps message ids already stored for this group to article
                            ' ids; a miss falls back to ids saved earlier in this run, asked from
                            ' the database and then cached.
                            Dim parentArticleId_obj As Object = existMsgHash(msgs)
                            If parentArticleId_obj Is Nothing Then
                                If (existMsgs.Contains(msgs)) Then
                                    parentArticleId = DBOper.getParentArticleId(msgs)
                                    If parentArticleId > 0 Then
                                        existMsgHash.Add(msgs, parentArticleId)
                                        Exit For
                                    End If
                                End If
                            Else
                                parentArticleId = parentArticleId_obj
                                Exit For
                            End If
                        Next
                    End If

                    ' Remembers this message id so later replies in the same run can find it as a
                    ' parent.
                    existMsgs.Add(msg)
                    Dim sat As SaveArticleThread = New SaveArticleThread(msg, strBody, author, gi.groupId, newsDate, parentArticleId, serverItem.serverId, subject)
                    sat.work()

                    result += 1
                    ' Updates at the first article and then every 20th one, and always at the
                    ' last; value is the 1-based position, so with first=70 the first update shows
                    ' 1 of 30.
                    If (i - first) Mod displayInterval = 0 OrElse i = last Then
                        If isCanceled Then GoTo finishDownload
                        strStatus = subject
                        value = i - first + 1
                        frm.Invoke(New EventHandler(AddressOf updateGUI))
                    End If
                Next
                If NewArticleIds.Count > 0 Then
                    ' Records the last id processed, NewArticleIds(last), as the group's high
                    ' mark.
                    DBOper.updateGroupMaxSvrArticleId(newsArticleId, gi.groupId)
                End If
            End If
        Next
finishDownload:
        ' After a cancel inside the article loop this saves the id reached so far; gi is Nothing
        ' when nothing was looped.
        If newsArticleId > 0 AndAlso Not gi Is Nothing Then
            DBOper.updateGroupMaxSvrArticleId(newsArticleId, gi.groupId)
        End If
        frm.Invoke(New EventHandler(AddressOf closeForm))
        Return -1
    End Function
    ''' <summary>
    ''' Called through frm.Invoke, which waits for it, so the worker cannot change the shared fields
    ''' while they are copied.
    ''' </summary>
    Private Sub updateGUI(ByVal sender As Object, ByVal e As EventArgs)
        If Not frm Is Nothing Then
            frm.strStatus = strStatus
            frm.strServer = strServer
            frm.strGroup = strGroup
            frm.maxValue = maxValue
            frm.value = value
        End If
    End Sub
    Private Sub closeForm(ByVal sender As Object, ByVal e As EventArgs)
        frm.Close()
    End Sub
End Class
