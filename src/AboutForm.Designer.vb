Partial Class AboutForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutForm))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Size = New System.Drawing.Size(192, 16)
        Me.Label1.Text = "RenriTor Newsreader V1.5"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Size = New System.Drawing.Size(208, 16)
        Me.Label2.Text = "Copyright 2004 by RenriTor .Inc"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label3.Location = New System.Drawing.Point(8, 88)
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.Text = "Home page:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label4.Location = New System.Drawing.Point(8, 120)
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.Text = "Order Now:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label5.Location = New System.Drawing.Point(16, 152)
        Me.Label5.Size = New System.Drawing.Size(200, 16)
        Me.Label5.Text = "Support: support@newsreader.example"

        Me.Label6.Location = New System.Drawing.Point(80, 88)
        Me.Label6.Size = New System.Drawing.Size(152, 16)
        Me.Label6.Text = "http://www.newsreader.example"

        Me.Label7.Location = New System.Drawing.Point(80, 120)
        Me.Label7.Size = New System.Drawing.Size(152, 16)
        Me.Label7.Text = "http://www.newsreader.example/orderlink.htm"

        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Text = "About"

    End Sub

End Class
