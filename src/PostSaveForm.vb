' A window that lists the database articles of one server that have one status, either saved or
' posted. It offers sortable group, subject and date columns and a context menu. The constructor
' stores the session, server id, status and server name, then builds the columns and loads the
' rows. Each row's tag carries its SaveArticleItem, which the menu handlers use to delete that
' article or reopen it in a PostForm dialog.
Imports System.Data.SqlClient

Public Class PostSaveForm

    ''' <summary>
    ''' The session is kept only so it can be handed to the PostForm opened from the view menu item.
    ''' </summary>
    Public Sub New(ByRef curSession As Session, serverId As Integer, status As Char, svrName As String)
        MyBase.New()

        ' These fields are set before initGUI and fillArticles run, because the title and the
        ' query filter both read them.
        Me.serverId = serverId
        Me.curSession = curSession
        Me.status = status
        Me.svrName = svrName

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' initGUI and fillArticles use lvArticle, so they must run after InitializeComponent has
        ' created it.
        initGUI()
        fillArticles()
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private serverId As Integer
    Private curSession As Session
    ''' <summary>
    ''' Expected to equal PostForm.Status_Saved or PostForm.Status_Posted; any other value leaves
    ''' the title unchanged and the list empty.
    ''' </summary>
    Private status As Char

    Private svrName As String

    Private Sub initGUI()
        If PostForm.Status_Saved.Equals(status) Then
            Me.Text = "Saved article on " + svrName
        ElseIf PostForm.Status_Posted.Equals(status) Then
            Me.Text = "Posted article on " + svrName
        End If
        Me.colGroupName = New SortableColHeader(True)
        Me.colSubject = New SortableColHeader(True, True)
        Me.colPostDate = New SortableColHeader(True)

        lvArticle.Columns.Add(colGroupName)
        lvArticle.Columns.Add(colSubject)
        lvArticle.Columns.Add(colPostDate)

        colGroupName.Text = Constant.Group
        colSubject.Text = Constant.Subject
        colPostDate.Text = Constant.PostDate

        colGroupName.Width = 60
        colSubject.Width = 120
        colPostDate.Width = 60

        ' The list takes the form's size as it is at this moment and is not resized here
        ' afterwards.
        lvArticle.Width = Me.Width
        lvArticle.Height = Me.Height
        lvArticle.Top = 0
        lvArticle.Left = 0

        lvArticle.HeaderStyle = ColumnHeaderStyle.Clickable
        lvArticle.FullRowSelect = True
        lvArticle.View = View.Details

        Me.fillArticles()
    End Sub

    Private Sub fillArticles()
        Dim vec As ArrayList = Nothing
        If PostForm.Status_Saved.Equals(status) Then
            ' For server 3 the filter reads " where serverid = 3 and status = '" followed by the
            ' saved-status character and a closing quote.
            vec = DBOper.getSaveArticle(" where serverid = " & Me.serverId & " and status = '" & PostForm.Status_Saved & "'")
        ElseIf PostForm.Status_Posted.Equals(status) Then
            vec = DBOper.getSaveArticle(" where serverid = " & Me.serverId & " and status = '" & PostForm.Status_Posted & "'")
        End If
        ' No list comes back when the status matched neither branch, so the rows already shown
        ' stay as they are.
        If vec Is Nothing Then Return
        lvArticle.BeginUpdate()
        ' Clearing first lets a reload after the view dialog replace the rows rather than append
        ' duplicates.
        lvArticle.Items.Clear()
        Dim saItem As SaveArticleItem
        Dim lvitem As ListViewItemWithTag

        Dim sbi, dti As System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim i As Integer
        For i = 0 To vec.Count - 1
            saItem = CType(vec.Item(i), SaveArticleItem)
            ' The row's tag holds the article itself so the menu handlers can recover its id and
            ' content.
            lvitem = New ListViewItemWithTag(saItem.groupName, saItem)
            lvArticle.Items.Add(lvitem)

            sbi = New System.Windows.Forms.ListViewItem.ListViewSubItem
            sbi.Text = saItem.subject
            lvitem.SubItems.Add(sbi)

            dti = New System.Windows.Forms.ListViewItem.ListViewSubItem
            ' Only month and day are shown, so 3 February 2020 appears as "02/03".
            dti.Text = saItem.postDate.ToString("MM/dd")
            lvitem.SubItems.Add(dti)

        Next
        lvArticle.EndUpdate()
    End Sub

    Private Sub lvArticle_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvArticle.ColumnClick
        SortableColHeader.columnSort(lvArticle, e.Column)
    End Sub

    Private Sub mnuDelSavePostArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelSavePostArticle.Click
        If lvArticle.SelectedIndices IsNot Nothing AndAlso lvArticle.SelectedIndices.Count > 0 Then
            Dim item As ListViewItemWithTag
            ' Acts on the focused row, so at most one article is affected even when several rows
            ' are selected.
            item = CType(lvArticle.FocusedItem, ListViewItemWithTag)
            Dim saItem As SaveArticleItem
            saItem = CType(item.tag, SaveArticleItem)
            ' The database row is removed first, then the list row, so the list never drops an
            ' article that is still stored.
            DBOper.deleteSaveArticle(saItem.saveArticleId)
            lvArticle.Items.Remove(item)
        End If
    End Sub

    Private Sub mnuViewSavePostArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewSavePostArticle.Click
        If lvArticle.SelectedIndices IsNot Nothing AndAlso lvArticle.SelectedIndices.Count > 0 Then
            Dim item As ListViewItemWithTag
            item = CType(lvArticle.FocusedItem, ListViewItemWithTag)
            Dim saItem As SaveArticleItem
            saItem = CType(item.tag, SaveArticleItem)
            Dim frmPost As PostForm
            frmPost = New PostForm(Me.curSession, serverId, saItem.groupName, _
                        saItem.reference, saItem.subject, saItem.body, saItem.status, saItem.saveArticleId, "")
            frmPost.ShowDialog()
            frmPost.Dispose()
            ' Reloading after the dialog closes lets the list reflect whatever the dialog changed
            ' in the database.
            fillArticles()
        End If
    End Sub

    Private Sub cmSavePostArticle_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSavePostArticle.Popup
        ' Both menu items are enabled only while a row is selected, which keeps the handlers from
        ' running on an empty selection.
        If lvArticle.SelectedIndices IsNot Nothing AndAlso lvArticle.SelectedIndices.Count > 0 Then
            Me.mnuDelSavePostArticle.Enabled = True
            Me.mnuViewSavePostArticle.Enabled = True
        Else
            Me.mnuDelSavePostArticle.Enabled = False
            Me.mnuViewSavePostArticle.Enabled = False
        End If
    End Sub
End Class
