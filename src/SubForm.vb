' Lets the user move newsgroups between an unsubscribed pane and a subscribed pane for one server,
' and saves the subscribed ones when the form closes. The constructor stores the server id and the
' caller's group list, then initGUI builds one sortable column per ListView and fills the
' unsubscribed pane. The add and remove buttons move the selected item between panes while keeping
' unsubGroups and subedGroups in step with the views. Filtering rebuilds only the unsubscribed
' pane from unsubGroups, and closing passes each subscribed name to DBOper.updateGroupSubed.
Imports Microsoft.WindowsCE.Forms
Imports System.Windows.Forms

Partial Public Class SubForm

    Public Sub New(ByVal serverId As Int32, ByRef groups As ArrayList)
        MyBase.New()

        Me.serverId = serverId
        ' The form keeps the caller's ArrayList object rather than a copy, so groups moved between
        ' panes are removed from or added to the caller's list as well.
        Me.unsubGroups = groups

        'Windows 窗体设计器支持所必需的
        InitializeComponent()

        ' The form fields must be set before this call, because initGUI fills the unsubscribed
        ' pane from unsubGroups.
        initGUI()
    End Sub

    Private serverId As Int32
    Private unsubGroups As ArrayList
    ''' <summary>
    ''' Starts empty on every form, so the subscribed pane only ever holds groups moved there while
    ''' this form is open.
    ''' </summary>
    Private subedGroups As New ArrayList()

#Region "私有函数"

    Private Sub initGUI()
        Me.Text = Constant.Sub_Newsgroup
        Dim colSub As New SortableColHeader(True)
        colSub.Text = "Group Name"
        ' Each ListView has a single column, sized 5 pixels narrower than the form so the name
        ' column spans nearly the whole width.
        colSub.Width = Me.Width - 5
        colSub.TextAlign = HorizontalAlignment.Center

        Dim colUnsub As New SortableColHeader(True)
        colUnsub.Text = "Group Name"
        colUnsub.Width = Me.Width - 5
        colUnsub.TextAlign = HorizontalAlignment.Center

        lstSub.View = View.Details
        lstSub.FullRowSelect = True
        lstSub.HeaderStyle = ColumnHeaderStyle.Clickable

        lstSub.Columns.Clear()
        lstSub.Columns.Add(colSub)


        lstUnsub.View = View.Details
        lstUnsub.FullRowSelect = True
        lstUnsub.HeaderStyle = ColumnHeaderStyle.Clickable

        lstUnsub.Columns.Clear()
        lstUnsub.Columns.Add(colUnsub)


        ' A Nothing list leaves the pane empty instead of failing in the loop.
        If Not unsubGroups Is Nothing Then
            lstUnsub.BeginUpdate()

            Dim groupItem As GroupItem
            Dim subItem As ListViewItemWithTag
            For Each groupItem In unsubGroups
                ' Each row carries its GroupItem as a tag so the button handlers can recover the
                ' object without looking it up by name.
                subItem = New ListViewItemWithTag(groupItem.groupName, groupItem)
                lstUnsub.Items.Add(subItem)
            Next

            lstUnsub.EndUpdate()
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

#End Region


    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        If Not lstUnsub.SelectedIndices Is Nothing AndAlso lstUnsub.SelectedIndices.Count > 0 Then

            Dim idx As Integer = lstUnsub.SelectedIndices(0)
            Dim item As ListViewItemWithTag = CType(lstUnsub.Items(idx), ListViewItemWithTag)
            Dim group As GroupItem = CType(item.tag, GroupItem)
            Dim subItem As New ListViewItemWithTag(group.groupName, group)

            lstUnsub.Items.RemoveAt(idx)
            unsubGroups.Remove(group)

            lstSub.Items.Add(subItem)
            subedGroups.Add(group)

            ' Selection moves to the row that now occupies the removed position, or to the one
            ' before it if the last row was removed. For example, removing index 2 from three rows
            ' leaves two rows, so Count = idx and index 1 is selected.
            If lstUnsub.Items.Count > 0 Then
                If lstUnsub.Items.Count = idx Then
                    lstUnsub.Items.Item(idx - 1).Selected = True
                Else
                    lstUnsub.Items.Item(idx).Selected = True
                End If
            End If

        End If

    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        If Not lstSub.SelectedIndices Is Nothing AndAlso lstSub.SelectedIndices.Count > 0 Then

            Dim idx As Integer = lstSub.SelectedIndices(0)
            Dim item As ListViewItemWithTag = CType(lstSub.Items(idx), ListViewItemWithTag)
            Dim group As GroupItem = CType(item.tag, GroupItem)
            Dim subItem As New ListViewItemWithTag(group.groupName, group)

            lstSub.Items.RemoveAt(idx)
            subedGroups.Remove(group)

            lstUnsub.Items.Add(subItem)
            unsubGroups.Add(group)

            ' Uses the same reselection rule as btnAdd_Click, applied to the subscribed pane.
            If lstSub.Items.Count > 0 Then
                If lstSub.Items.Count = idx Then
                    lstSub.Items.Item(idx - 1).Selected = True
                Else
                    lstSub.Items.Item(idx).Selected = True
                End If
            End If
        End If

    End Sub

    Private Sub SubForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim i As Integer
        ' Only names still in the subscribed pane are written, each with True and this form's
        ' server id.
        For i = 0 To lstSub.Items.Count - 1
            Dim group As String = lstSub.Items(i).Text
            DBOper.updateGroupSubed(serverId, group, True)
        Next

        WindowUtil.hiddenSip()
    End Sub

    Private Sub btnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter.Click
        lstUnsub.BeginUpdate()
        lstUnsub.Items.Clear()

        Dim groupItem As GroupItem
        Dim subItem As ListViewItemWithTag

        ' Matching is a case-sensitive substring test. Because the rows are rebuilt from
        ' unsubGroups, groups already moved to the subscribed pane never reappear here.
        If Util.isBlankOrNull(txtFilter.Text) Then
            For Each groupItem In unsubGroups
                subItem = New ListViewItemWithTag(groupItem.groupName, groupItem)
                lstUnsub.Items.Add(subItem)
            Next
        Else
            For Each groupItem In unsubGroups
                If groupItem.groupName.IndexOf(txtFilter.Text) >= 0 Then
                    subItem = New ListViewItemWithTag(groupItem.groupName, groupItem)
                    lstUnsub.Items.Add(subItem)
                End If
            Next
        End If

        lstUnsub.EndUpdate()
    End Sub

    Private Sub txtFilter_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.GotFocus
        ' Registers this box as the focused text field in FormMain and attaches its shared edit
        ' menu to the box.
        FormMain.focusedText = txtFilter

        WindowUtil.showSip()

        txtFilter.ContextMenu = FormMain.cmEdit
    End Sub

    Private Sub txtFilter_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.LostFocus
        WindowUtil.hiddenSip()
    End Sub

    Private Sub lstUnsub_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstUnsub.ColumnClick
        ' Sorting is delegated to SortableColHeader using the clicked column index.
        SortableColHeader.columnSort(lstUnsub, e.Column)
    End Sub

    Private Sub lstSub_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstSub.ColumnClick
        SortableColHeader.columnSort(lstSub, e.Column)
    End Sub
End Class
