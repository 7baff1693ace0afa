Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents TrackBarCursorSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents LabelCursorSpeed As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonConfigureFireButton As System.Windows.Forms.Button
    Friend WithEvents ChkGunsight As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents ChkGunAutoLoad As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TrackBarCursorSpeed = New System.Windows.Forms.TrackBar
        Me.LabelCursorSpeed = New System.Windows.Forms.Label
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ButtonConfigureFireButton = New System.Windows.Forms.Button
        Me.ChkGunsight = New System.Windows.Forms.CheckBox
        Me.ChkGunAutoLoad = New System.Windows.Forms.CheckBox
        '
        'TrackBarCursorSpeed
        '
        Me.TrackBarCursorSpeed.Location = New System.Drawing.Point(16, 16)
        Me.TrackBarCursorSpeed.Maximum = 100
        Me.TrackBarCursorSpeed.Size = New System.Drawing.Size(184, 42)
        Me.TrackBarCursorSpeed.Value = 15
        Me.TrackBarCursorSpeed.Visible = False
        '
        'LabelCursorSpeed
        '
        Me.LabelCursorSpeed.Location = New System.Drawing.Point(24, 0)
        Me.LabelCursorSpeed.Size = New System.Drawing.Size(176, 16)
        Me.LabelCursorSpeed.Text = "Gun Speed"
        Me.LabelCursorSpeed.Visible = False
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(72, 216)
        Me.ButtonClose.Size = New System.Drawing.Size(72, 32)
        Me.ButtonClose.Text = "ok"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(16, 112)
        Me.TextBox1.Size = New System.Drawing.Size(216, 20)
        Me.TextBox1.Text = "TextBox1"
        '
        'ButtonConfigureFireButton
        '
        Me.ButtonConfigureFireButton.Location = New System.Drawing.Point(56, 80)
        Me.ButtonConfigureFireButton.Size = New System.Drawing.Size(112, 24)
        Me.ButtonConfigureFireButton.Text = "Setup Fire Button"
        '
        'ChkGunsight
        '
        Me.ChkGunsight.Checked = True
        Me.ChkGunsight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkGunsight.Location = New System.Drawing.Point(16, 144)
        Me.ChkGunsight.Size = New System.Drawing.Size(144, 16)
        Me.ChkGunsight.Text = "Show Gun Sight"
        '
        'ChkGunAutoLoad
        '
        Me.ChkGunAutoLoad.Location = New System.Drawing.Point(16, 168)
        Me.ChkGunAutoLoad.Size = New System.Drawing.Size(136, 16)
        Me.ChkGunAutoLoad.Text = "Gun AutoLoad"
        '
        'FrmSettings
        '
        Me.BackColor = System.Drawing.Color.LemonChiffon
        Me.ClientSize = New System.Drawing.Size(240, 303)
        Me.Controls.Add(Me.ChkGunAutoLoad)
        Me.Controls.Add(Me.ChkGunsight)
        Me.Controls.Add(Me.ButtonConfigureFireButton)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.LabelCursorSpeed)
        Me.Controls.Add(Me.TrackBarCursorSpeed)
        Me.Text = "Settings"

    End Sub

End Class
