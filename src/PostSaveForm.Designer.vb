Partial Class PostSaveForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmSavePostArticle As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDelSavePostArticle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewSavePostArticle As System.Windows.Forms.MenuItem
    Friend WithEvents colGroupName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPostDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvArticle As System.Windows.Forms.ListView
    Friend WithEvents colSubject As System.Windows.Forms.ColumnHeader
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PostSaveForm))
        Me.lvArticle = New System.Windows.Forms.ListView
        Me.cmSavePostArticle = New System.Windows.Forms.ContextMenu
        Me.mnuViewSavePostArticle = New System.Windows.Forms.MenuItem
        Me.mnuDelSavePostArticle = New System.Windows.Forms.MenuItem
        Me.colGroupName = New System.Windows.Forms.ColumnHeader
        Me.colSubject = New System.Windows.Forms.ColumnHeader
        Me.colPostDate = New System.Windows.Forms.ColumnHeader
        '
        'lvArticle
        '
        Me.lvArticle.ContextMenu = Me.cmSavePostArticle
        Me.lvArticle.Location = New System.Drawing.Point(56, 24)
        '
        'cmSavePostArticle
        '
        Me.cmSavePostArticle.MenuItems.Add(Me.mnuViewSavePostArticle)
        Me.cmSavePostArticle.MenuItems.Add(Me.mnuDelSavePostArticle)
        '
        'mnuViewSavePostArticle
        '
        Me.mnuViewSavePostArticle.Text = "View"
        '
        'mnuDelSavePostArticle
        '
        Me.mnuDelSavePostArticle.Text = "Delete"
        '
        'colGroupName
        '
        Me.colGroupName.Text = "ColumnHeader"
        Me.colGroupName.Width = 60
        '
        'colSubject
        '
        Me.colSubject.Text = "ColumnHeader"
        Me.colSubject.Width = 60
        '
        'colPostDate
        '
        Me.colPostDate.Text = "ColumnHeader"
        Me.colPostDate.Width = 60
        '
        'PostSaveForm
        '
        Me.Controls.Add(Me.lvArticle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Text = "PostSave"

    End Sub

End Class
