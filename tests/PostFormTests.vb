''' <summary>
''' New articles, replies and drafts, through PostForm as the main window and the saved-article
''' list open it.
''' </summary>
Public Class PostFormTests

    ''' <summary>
    ''' The header and body of the article with this subject that the server got after number from.
    ''' </summary>
    Private Function findOnServer(ByVal from As Integer, ByVal subject As String, ByRef body As String) As ArticleHeader
        ' Opens a separate session, so the search sees what the server stored after the form sent
        ' its article. Only numbers above from are read, which leaves out articles that existed
        ' before the test acted.
        Dim s As New Session(Host, OpenPort)
        s.forceStart()
        Dim ids As New ArrayList
        s.getAllArticleIDs("misc.test", ids, from)
        ' The first article whose Subject matches exactly is returned. body is set only on a
        ' match, so a caller that passes Nothing gets nothing back when no article is found.
        For Each id As Integer In ids
            Dim a As New Article(id)
            s.getArticleHeader(a)
            If a.getHeader().getFieldValue(ArticleHeader.SUBJECT) = subject Then
                body = s.getArticleBody(CStr(id))
                s.close()
                Return a.getHeader()
            End If
        Next
        s.close()
        ' Nothing means no article with that subject arrived above from. Callers then fail on
        ' Assert.NotNull or on reading a field of the header.
        Return Nothing
    End Function

    Private Function saved(ByVal status As Char) As ArrayList
        ' The status character is passed as a query parameter, so each status gives its own list
        ' of stored articles.
        Return DBOper.getSaveArticle(" where status = ?", status)
    End Function

    <Fact>
    Public Sub NewArticleIsPostedWithTheServersSignature()
        ' An empty database and default options mean every count of stored articles starts at
        ' zero.
        freshStore()
        Dim f As FormMain = startMain()
        ' The group node is selected before the menu click, and the new form is expected to copy
        ' this node's group into txtGroup.
        f.tvServer.SelectedNode = addInn(f).Nodes(0)
        ' Read before sending, so findOnServer looks only at articles posted after this point.
        Dim from As Integer = highMark()
        Dim subject As String = "new " & Guid.NewGuid().ToString("N")
        ' The answer is set up before the click because it runs from a timer tick once a PostForm
        ' is visible.
        whenShown(Of PostForm)(Sub(p)
                                   Assert.Equal("misc.test", p.txtGroup.Text)
                                   p.txtSubject.Text = subject
                                   ' Prepending keeps the text the form started with. The body
                                   ' assertion below expects that text to put the server's "sig"
                                   ' from addInn on the next line.
                                   p.txtBody.Text = "hello" & p.txtBody.Text
                                   p.mnuSend.PerformClick()
                               End Sub)
        f.mnuNewArticle.PerformClick()
        Dim body As String = Nothing
        Dim header As ArticleHeader = findOnServer(from, subject, body)
        Assert.Equal("Me<me@talmezo.test>", header.getFieldValue(ArticleHeader.FROM))
        Assert.Equal("hello" & vbCrLf & "sig" & vbCrLf, body)
        ' Under the default options, sending also stores one copy with Status_Posted. The draft
        ' test turns isSavePostedArticle off and then finds nothing stored.
        Assert.Equal(1, saved(PostForm.Status_Posted).Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub ReplyQuotesTheOriginalAndRefersToIt()
        freshStore()
        Config.instant.isLimitQuoteLinesCount = True
        Config.instant.limitQuoteLinesCount = 2
        Config.instant.indentString = "| "
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        Dim tag As String = Guid.NewGuid().ToString("N")
        ' The original is posted for real so the reply's References can name an existing
        ' Message-ID. seed then stores a local copy under that same Message-ID.
        Dim original As String = postRaw("misc.test", tag, "line 1" & vbCrLf & "line 2" & vbCrLf & "line 3")
        ' daysAgo 0 and parentId 0 store it as a top-level article from today.
        seed(tag, "x", 0, 0, "line 1" & vbCrLf & "line 2" & vbCrLf & "line 3" & vbCrLf, original)
        ' showGroup waits until one article is stored in misc.test, then selects the group so the
        ' thread tree fills.
        showGroup(f, svrNode, 1)
        ' The first thread node is the article that mnuReply answers.
        f.tvThread.SelectedNode = f.tvThread.Nodes(0)
        Dim from As Integer = highMark()
        whenShown(Of PostForm)(Sub(p)
                                   p.txtBody.Text = "my answer" & vbCrLf & p.txtBody.Text
                                   p.mnuSend.PerformClick()
                               End Sub)
        f.mnuReply.PerformClick()
        Dim body As String = Nothing
        ' The reply's subject is the original subject with "Re: " in front.
        Dim header As ArticleHeader = findOnServer(from, "Re: " & tag, body)
        Assert.Equal(original, header.getFieldValue(ArticleHeader.REFERENCES))
        Assert.Equal("my answer" & vbCrLf & "| line 1" & vbCrLf & "| line 2" & vbCrLf & vbCrLf & "sig" & vbCrLf, body)
        f.Close()
    End Sub

    <Fact>
    Public Sub DraftIsSavedListedSentAndListedAsPosted()
        freshStore()
        Dim f As FormMain = startMain()
        Dim svrNode As TreeNode = addInn(f)
        f.tvServer.SelectedNode = svrNode.Nodes(0)
        Dim subject As String = "draft " & Guid.NewGuid().ToString("N")
        whenShown(Of PostForm)(Sub(p)
                                   p.txtSubject.Text = subject
                                   ' No message box answer is set up here, so closing right after
                                   ' saving is expected to pass without a warning.
                                   p.mnuSave.PerformClick()
                                   p.Close()
                               End Sub)
        f.mnuNewArticle.PerformClick()
        ' Saving a draft stores it with Status_Saved and the subject typed into the form.
        Assert.Equal(subject, CType(saved(PostForm.Status_Saved)(0), SaveArticleItem).subject)

        Dim from As Integer = highMark()
        ' mnuSaved is clicked with the server node selected, not the group node.
        f.tvServer.SelectedNode = svrNode
        whenShown(Of PostSaveForm)(Sub(l)
                                       ' SubItems(1) is the column that holds the subject in the
                                       ' saved-article list.
                                       Assert.Equal(subject, l.lvArticle.Items(0).SubItems(1).Text)
                                       ' Both Selected and Focused are set before the menu
                                       ' command, which acts on the chosen row.
                                       l.lvArticle.Items(0).Selected = True
                                       l.lvArticle.Items(0).Focused = True
                                       ' This answer is set up inside the list's callback, so it
                                       ' handles the PostForm that the list opens, not the main
                                       ' window's.
                                       whenShown(Of PostForm)(Sub(p)
                                                                  Assert.Equal(subject, p.txtSubject.Text)
                                                                  p.mnuSend.PerformClick()
                                                              End Sub)
                                       l.mnuViewSavePostArticle.PerformClick()
                                       ' Once the draft is sent it leaves the list of saved
                                       ' drafts.
                                       Assert.Equal(0, l.lvArticle.Items.Count)
                                       l.Close()
                                   End Sub)
        f.mnuSaved.PerformClick()
        Assert.NotNull(findOnServer(from, subject, Nothing))
        ' Sending the draft takes away its Saved status as well.
        Assert.Equal(0, saved(PostForm.Status_Saved).Count)
        Dim listed As Integer = 0
        whenShown(Of PostSaveForm)(Sub(l)
                                       listed = l.lvArticle.Items.Count
                                       l.lvArticle.Items(0).Selected = True
                                       l.lvArticle.Items(0).Focused = True
                                       ' Deleting the only posted entry is what brings the Posted
                                       ' count to zero below.
                                       l.mnuDelSavePostArticle.PerformClick()
                                       l.Close()
                                   End Sub)
        f.mnuPosted.PerformClick()
        Assert.Equal(1, listed)
        Assert.Equal(0, saved(PostForm.Status_Posted).Count)

        ' With this option off, sending stores no copy. The earlier posted entry was already
        ' deleted, so the store holds nothing of any status.
        Config.instant.isSavePostedArticle = False
        f.tvServer.SelectedNode = svrNode.Nodes(0)
        whenShown(Of PostForm)(Sub(p)
                                   p.txtSubject.Text = subject & " again"
                                   p.mnuSend.PerformClick()
                               End Sub)
        f.mnuNewArticle.PerformClick()
        ' from still holds the earlier mark, which also lies below this second post.
        Assert.NotNull(findOnServer(from, subject & " again", Nothing))
        Assert.Equal(0, DBOper.getSaveArticle(Nothing).Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub BlankSubjectIsRefusedAndUnsavedChangesAreWarnedOf()
        freshStore()
        Dim f As FormMain = startMain()
        f.tvServer.SelectedNode = addInn(f).Nodes(0)
        Dim refused As Func(Of String) = Nothing
        Dim warned As Func(Of String) = Nothing
        whenShown(Of PostForm)(Sub(p)
                                   p.txtBody.Text = "no subject"
                                   ' The answer for the refusal is set up before Send. The
                                   ' returned function gives the box's text only after the box has
                                   ' been shown.
                                   refused = answerMessageBox(DialogResult.OK)
                                   p.mnuSend.PerformClick()
                                   ' Answering No to the unsaved-changes warning cancels the
                                   ' close, so the form stays visible.
                                   warned = answerMessageBox(DialogResult.No)
                                   p.Close()
                                   Assert.True(p.Visible)
                                   ' Answering Yes lets the second Close go ahead without saving,
                                   ' which the empty store confirms.
                                   answerMessageBox(DialogResult.Yes)
                                   p.Close()
                               End Sub)
        f.mnuNewArticle.PerformClick()
        ' The texts are read only after the form's flow has ended, when both boxes have been
        ' answered.
        Assert.Equal(Constant.Subject_Need, refused())
        Assert.Equal(Constant.Warning_Article_Not_Save, warned())
        Assert.Equal(0, DBOper.getSaveArticle(Nothing).Count)
        f.Close()
    End Sub
End Class
