' Flies a bird from right to left across the playfield, bobbing up and down, and sends it back to
' the right edge once it leaves on the left or falls below the bottom. MoveMe runs
' MoveBoris_Flying only in Flying mode. That method moves the bird, swaps its two wing frames on
' the world's tick count, and calls BorrisResurrected to respawn it. Setting Dead makes later
' moves drop the bird faster and faster, and makes DrawMe step past the two flying frames.
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.drawing
Public Class BorisTheMenacingBird

    Inherits DrawablePlayfieldMultiFrameBitmap

    Private Enum BorisImagesIndexes
        flyLeft1 = 1
        flyLeft2 = 2
    End Enum

    ''' <summary>
    ''' Vertical speed in pixels per move. It starts at zero and, while the bird is alive, swings
    ''' between -5 and 5, because the acceleration only flips after the speed passes 4 or -4.
    ''' </summary>
    Private m_yVelocityBoris As Integer
    Private m_xVelocityBoris As Integer
    Private Const MAX_DY_BORIS_FLYING = 4

    Private m_y_accelerationBorris As Integer
    Private m_world_I_Inhabit As PlayFieldManager

    Public Enum ModeOfMovement
        Flying = 1
        Dead = 2
    End Enum

    Private m_myModeOfMovement As ModeOfMovement
    Private m_dead As Boolean = False
    Private m_Visible As Boolean = True

    Private sound As New ClsSound

    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
            If Not Visible Then
                Me.CollisionDetectionEnabled = False
            Else
                Me.CollisionDetectionEnabled = True
            End If
        End Set
    End Property

    Public Property Dead() As Boolean
        Get
            Return m_dead
        End Get
        Set(ByVal Value As Boolean)
            m_dead = Value
            ' The sound plays on every assignment of True, even when the bird is already dead.
            If m_dead Then
                sound.Play("duck")
            End If
        End Set

    End Property

    Sub New(ByVal x As Integer, ByVal y As Integer, ByVal world_I_Inhabit As PlayFieldManager)
        MyBase.New()
        Dim FlyingBirdImages As Collection
        FlyingBirdImages = g_FlyingBirdPictureCollection()

        m_world_I_Inhabit = world_I_Inhabit
        ChangeMyMovementState(ModeOfMovement.Flying)
        Me.Initialize_DrawableMultiPlayfiedBitmapObject(x, y, FlyingBirdImages, True)
        ' Frames 1 and 2 are the wing positions; DrawMe moves to frames 3 and 4 after death.
        Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft1
        m_xVelocityBoris = -4 'fly left
        m_y_accelerationBorris = 1
        Me.CollisionRectangle = New Rectangle(11, 6, 31, 7)

    End Sub

    Private Sub ChangeMyMovementState(ByVal newState As ModeOfMovement)
        m_myModeOfMovement = newState

    End Sub

    Public Sub MoveMe()
        If m_myModeOfMovement = ModeOfMovement.Flying Then
            MoveBoris_Flying()
        End If
    End Sub

    ''' <summary>
    ''' Tick count at the last wing swap. Because it starts at 0, the first swap comes once the
    ''' world's count is 400 or more.
    ''' </summary>
    Dim m_lastTickCountWhenImageFlipped As Integer
    Private Const DTIME_TO_FLAP_WINGS = 400
    Private Sub MoveBoris_Flying()
        Dim x As Integer = Me.X
        Dim y As Integer = Me.Y
        Dim yVelocityWhenDead As Integer = 2
        ' Example from rest: the speed runs 1, 2, 3, 4, 5. At 5 the acceleration becomes -1, so
        ' the speed runs back down to -5 and then turns again.
        m_yVelocityBoris += m_y_accelerationBorris
        If m_yVelocityBoris > MAX_DY_BORIS_FLYING And m_y_accelerationBorris > 0 Then
            m_y_accelerationBorris = -m_y_accelerationBorris
        End If
        If m_yVelocityBoris < -MAX_DY_BORIS_FLYING And m_y_accelerationBorris < 0 Then
            m_y_accelerationBorris = -m_y_accelerationBorris
        End If

        x = x + m_xVelocityBoris
        y = y + m_yVelocityBoris

        ' A dead bird drops 2 more pixels per move (CInt of 2.2 is 2). Its speed is also made
        ' positive and multiplied by 1.5, so the fall keeps speeding up: a speed of 4 becomes 6.
        If Dead Then
            yVelocityWhenDead = CInt(yVelocityWhenDead * 1.1)
            y += yVelocityWhenDead

            m_yVelocityBoris = CInt(Abs(m_yVelocityBoris) * 1.5)
        End If

        ' The bird respawns once it is more than 10 pixels past the left edge. The locals are
        ' reloaded because Me.X and Me.Y are set from them at the end, which would otherwise undo
        ' the new position.
        If (x + MyBase.m_dxBitmap + 10) < 0 Then
            BorrisResurrected()
            y = Me.Y
            x = Me.m_world_I_Inhabit.PlayfieldWidth + 10

        End If
        If y > Me.m_world_I_Inhabit.PlayfieldHeight Then
            BorrisResurrected()
            ' As above, the locals take up the position that resurrection gave the bird.
            y = Me.Y
            x = Me.m_world_I_Inhabit.PlayfieldWidth + 10

        End If
        ' Wings flap only while the bird is alive. Abs keeps the gap between tick counts positive
        ' whichever way they differ.
        If Not Me.Dead Then
            Dim currentTickCount As Integer
            currentTickCount = Me.m_world_I_Inhabit.GetLastTickCount
            Dim tickCountSinceLastFlip As Integer = Abs(currentTickCount - m_lastTickCountWhenImageFlipped)
            If tickCountSinceLastFlip >= DTIME_TO_FLAP_WINGS Then
                m_lastTickCountWhenImageFlipped = currentTickCount
                If Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft1 Then
                    Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft2
                Else
                    Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft1

                End If 'If Me.CurrentFrameIndex = BorisImagesIndexes.fly1 Then
            End If ' If tickCountSinceLastFlip >= DTIME_TO_FLAP_WINGS Then
        End If 'If Not Me.Dead then
        Me.X = x
        Me.Y = y
    End Sub

    Function RandomNos(ByVal Min As Integer, ByVal max As Integer) As Integer

        Return Me.m_world_I_Inhabit.RandomGenerator.Next(Min, max)

    End Function


    Public Sub BorrisResurrected()
        ' Static locals keep their values between calls, separately for each bird. The starting 2
        ' means no threshold has been drawn yet; the first call replaces it with a value from
        ' RandomNos(3, 12).
        Static c_minTimeInvisible As Integer = 2
        Static m_timeInVisible As Integer
        m_timeInVisible += 1
        If c_minTimeInvisible = 2 Then
            c_minTimeInvisible = RandomNos(3, 12)
        End If
        ' The bird is made visible on the call whose count reaches the drawn number, and the
        ' count starts again. Every other call hides it.
        If m_timeInVisible = c_minTimeInvisible Then
            Visible = True
            m_timeInVisible = 0
        Else
            Visible = False
        End If
        ' Clearing Dead plays no sound, because the setter plays it only for True.
        Me.Dead = False
        Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft1
        ' Example: a playfield 480 high gives a respawn height from 15 up to about 240. The bird
        ' starts 10 pixels past the right edge so that it flies in.
        Dim y As Integer = RandomNos(15, CInt(Me.m_world_I_Inhabit.PlayfieldHeight / 2))
        Me.SetPosition(Me.m_world_I_Inhabit.PlayfieldWidth + 10, y)

    End Sub

    Public Overrides Sub DrawMe(ByVal gfxDestination As System.Drawing.Graphics)
        If Not Visible Then Exit Sub
        MyBase.DrawMe(gfxDestination)
        If Dead Then
            ' The frame changes after drawing, so a dead bird shows its current frame once, then
            ' frame 3, and then stays on frame 4.
            If Me.CurrentFrameIndex < BorisImagesIndexes.flyLeft2 + 1 Then
                Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft2 + 1
            ElseIf Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft2 + 1 Then
                Me.CurrentFrameIndex = BorisImagesIndexes.flyLeft2 + 2
            End If

        End If

    End Sub

    Protected Overrides Sub Initialize_DrawablePlayfieldBitmapObject(ByVal x As Integer, ByVal y As Integer, ByVal imageBitmap As System.Drawing.Bitmap, ByVal isWhiteTransparent As Boolean)


    End Sub
End Class
