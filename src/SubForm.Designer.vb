Partial Public Class SubForm
    Inherits System.Windows.Forms.Form

    'Form 重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器要求
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents lstUnsub As System.Windows.Forms.ListView
    Friend WithEvents lstSub As System.Windows.Forms.ListView
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents btnFilter As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SubForm))
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.lstUnsub = New System.Windows.Forms.ListView
        Me.lstSub = New System.Windows.Forms.ListView
        Me.txtFilter = New System.Windows.Forms.TextBox
        Me.btnFilter = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(32, 176)
        Me.btnAdd.Size = New System.Drawing.Size(56, 24)
        Me.btnAdd.Text = "Add"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(128, 176)
        Me.btnRemove.Size = New System.Drawing.Size(56, 24)
        Me.btnRemove.Text = "Remove"
        '
        'lstUnsub
        '
        Me.lstUnsub.Location = New System.Drawing.Point(0, 24)
        Me.lstUnsub.Size = New System.Drawing.Size(240, 152)
        '
        'lstSub
        '
        Me.lstSub.Location = New System.Drawing.Point(0, 200)
        Me.lstSub.Size = New System.Drawing.Size(240, 72)
        '
        'txtFilter
        '
        Me.txtFilter.Size = New System.Drawing.Size(168, 21)
        Me.txtFilter.Text = ""
        '
        'btnFilter
        '
        Me.btnFilter.Location = New System.Drawing.Point(168, 0)
        Me.btnFilter.Size = New System.Drawing.Size(72, 21)
        Me.btnFilter.Text = "Filter"
        '
        'SubForm
        '
        Me.Controls.Add(Me.btnFilter)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.lstSub)
        Me.Controls.Add(Me.lstUnsub)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Text = "SubForm"

    End Sub

End Class
