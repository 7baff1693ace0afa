Partial Public Class FrmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelNameVersion As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Textcopyright As System.Windows.Forms.TextBox
    Friend WithEvents LblKeycode As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Clay_Pigeon.FrmAbout))
        Me.LabelNameVersion = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Textcopyright = New System.Windows.Forms.TextBox
        Me.LblKeycode = New System.Windows.Forms.Label
        '
        'LabelNameVersion
        '
        Me.LabelNameVersion.Location = New System.Drawing.Point(0, 184)
        Me.LabelNameVersion.Size = New System.Drawing.Size(248, 16)
        Me.LabelNameVersion.Text = "Clay Pigeon shoot Version 1.0"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 200)
        Me.Label2.Size = New System.Drawing.Size(248, 16)
        Me.Label2.Text = "http://www.gamesoft.example"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(0, 216)
        Me.Label3.Size = New System.Drawing.Size(248, 16)
        Me.Label3.Text = "support@gamesoft.example"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(0, 264)
        Me.Button1.Size = New System.Drawing.Size(248, 24)
        Me.Button1.Text = "Help"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Size = New System.Drawing.Size(248, 104)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Textcopyright
        '
        Me.Textcopyright.Location = New System.Drawing.Point(8, 104)
        Me.Textcopyright.Multiline = True
        Me.Textcopyright.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Textcopyright.Size = New System.Drawing.Size(235, 72)
        Me.Textcopyright.Text = "Copyright © Example Software Co  2003. All rights reserved"
        '
        'LblKeycode
        '
        Me.LblKeycode.Location = New System.Drawing.Point(8, 240)
        Me.LblKeycode.Size = New System.Drawing.Size(232, 24)
        Me.LblKeycode.Text = "Product Keycode"
        '
        'FrmAbout
        '
        Me.ClientSize = New System.Drawing.Size(242, 287)
        Me.Controls.Add(Me.LblKeycode)
        Me.Controls.Add(Me.Textcopyright)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelNameVersion)
        Me.Text = "About Clay Pigeon"

    End Sub

End Class
