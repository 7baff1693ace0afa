' Edits the shared game settings held in GlobalFunctions. SetupForm copies those values into the
' controls on load and whenever the form gets focus, and each control writes back to
' GlobalFunctions as it changes. Cursor speed is not stored here; it is only announced through
' CursorSpeedChange. Closing hides the form and raises UserFinished, so the same instance keeps
' its state and can be shown again.
Option Strict On

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' This is raised for every trackbar change, including an assignment in SetupForm that alters
    ''' the value.
    ''' </summary>
    Public Event CursorSpeedChange(ByVal value As Integer)

    ''' <summary>
    ''' This counts KeyDown events since the last configure click and is copied to
    ''' GlobalFunctions.EnterClicks on each key.
    ''' </summary>
    Dim mycount As Integer
    Private Sub TrackBarCursorSpeed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBarCursorSpeed.ValueChanged
        RaiseEvent CursorSpeedChange(TrackBarCursorSpeed.Value)
        LabelCursorSpeed.Text = "Gun cursor Speed :-" & TrackBarCursorSpeed.Value.ToString
    End Sub

    Private Sub ButtonConfigureFireButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConfigureFireButton.Click
        TextBox1.Focus()
        ' The count is reset so that only key events after this click are counted; for example,
        ' three KeyDown events from one press, such as auto-repeat, store 3.
        mycount = 0
        TextBox1.Text = "Press the fire Button once Now"

    End Sub


    Private Sub TextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        '  only detects KeyDown events
        mycount = mycount + 1
        GlobalFunctions.EnterClicks = mycount
        TextBox1.Text = "Button Configured ticks:=" & mycount.ToString

    End Sub
    Private Sub ChkGunsight_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkGunsight.CheckStateChanged
        GlobalFunctions.ShowGunsight = ChkGunsight.Checked
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        SetupForm()
    End Sub
    Private Sub SetupForm()
        ' Assigning a value outside the trackbar's Minimum to Maximum range throws, and a changed
        ' value raises ValueChanged and CursorSpeedChange.
        TrackBarCursorSpeed.Value = GlobalFunctions.ScrollMouseValues
        LabelCursorSpeed.Text = "Gun cursor Speed :-" & TrackBarCursorSpeed.Value.ToString
        TextBox1.Text = "Button Configured ticks:=" & GlobalFunctions.EnterClicks
        ' Assigning Checked can raise CheckStateChanged, which writes the value just read back to
        ' GlobalFunctions.
        ChkGunsight.Checked = GlobalFunctions.ShowGunsight
        ChkGunAutoLoad.Checked = GlobalFunctions.GunAutoload
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' The form is hidden instead of closed, so its controls and mycount survive until it is
        ' shown again.
        Visible = False
        RaiseEvent UserFinished()
    End Sub
    Public Event UserFinished()
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        SetupForm()
    End Sub
    Private Sub ChkGunAutoLoad_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkGunAutoLoad.CheckStateChanged
        GlobalFunctions.GunAutoload = ChkGunAutoLoad.Checked
    End Sub

End Class
