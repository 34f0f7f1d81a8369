Partial Class DLStatusForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Server As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents progBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnCls As System.Windows.Forms.Button

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DLStatusForm))
        Me.Server = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblGroup = New System.Windows.Forms.Label
        Me.progBar = New System.Windows.Forms.ProgressBar
        Me.btnCls = New System.Windows.Forms.Button
        '
        'Server
        '
        Me.Server.Location = New System.Drawing.Point(6, 18)
        Me.Server.Size = New System.Drawing.Size(48, 18)
        Me.Server.Text = "Server:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 48)
        Me.Label2.Size = New System.Drawing.Size(48, 18)
        Me.Label2.Text = "Group:"
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(60, 18)
        Me.lblServer.Size = New System.Drawing.Size(174, 18)
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(6, 78)
        Me.lblStatus.Size = New System.Drawing.Size(228, 18)
        '
        'lblGroup
        '
        Me.lblGroup.Location = New System.Drawing.Point(60, 48)
        Me.lblGroup.Size = New System.Drawing.Size(174, 18)
        '
        'progBar
        '
        Me.progBar.Location = New System.Drawing.Point(6, 108)
        Me.progBar.Size = New System.Drawing.Size(222, 24)
        '
        'btnCls
        '
        Me.btnCls.Location = New System.Drawing.Point(66, 144)
        Me.btnCls.Size = New System.Drawing.Size(84, 24)
        Me.btnCls.Text = "Cancel"
        '
        'DLStatusForm
        '
        Me.Controls.Add(Me.btnCls)
        Me.Controls.Add(Me.progBar)
        Me.Controls.Add(Me.lblGroup)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Server)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Text = "Downloading..."

    End Sub

End Class
