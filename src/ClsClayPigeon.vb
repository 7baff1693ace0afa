' Flies a clay target across the playfield in an arc and plays a short explosion when it is hit.
' The constructor draws a random climb and side speed. It also marks the target as the level's
' last when the world's fired count is one short of the total. MoveMe advances the flight, or
' after a hit counts moves in TimeDead, which DrawMe uses to pick the explosion frames before
' hiding the target. A last target that is hit or leaves the bounds sets the world's state to
' level finished successfully.
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports VB = Microsoft.VisualBasic
Public Class ClsClayPigeon

    Inherits DrawablePlayfieldMultiFrameBitmap

    Private m_yVelocityClayPigeon As Integer
    Private m_xVelocityClayPigeon As Integer
    Private Const MAX_DY_ClayPigeon_FLYING = 4
    Private Enum ClayPigeonImagesIndexes
        flyLeft1 = 1
        flyLeft2 = 2
    End Enum
    Private m_y_accelerationClayPigeon As Integer
    Private m_AngleofFlight As Integer
    Public Enum ModeOfMovement
        Flying = 1
        Exploded = 2
    End Enum
    Private m_dead As Boolean = False
    Private m_TimeDead As Integer = 0
        Private m_OutOfBounds As Boolean = False
        ''' <summary>
        ''' Only stored here, for use by callers.
        ''' </summary>
        Private m_IndexInDrawableObjectsColl As String
        Public Visible As Boolean = True

        Private m_world_I_Inhabit As PlayFieldManager
        Private m_LastPigeon As Boolean = False

        ''' <summary>
        ''' Horizontal limits checked in MoveClayPigeon_Flying. The constructor sets them to -3 and
        ''' to the playfield width minus 4.
        ''' </summary>
        Private m_minXPositionForClay As Integer = 0
        Private m_maxXPositionForClay As Integer = 0

        Private m_myModeOfMovement As ModeOfMovement

#Region "Properties"
    Public ReadOnly Property TimeDead() As Integer

        Get
            Return m_TimeDead
        End Get
    End Property
    Public Property IndexInDrawableObjectsColl() As String

        Get
            Return m_IndexInDrawableObjectsColl
        End Get
        Set(ByVal Value As String)
            m_IndexInDrawableObjectsColl = Value
        End Set
    End Property

    Public Property OutofBounds() As Boolean
        Get
            Return m_OutOfBounds
        End Get
        Set(ByVal Value As Boolean)
            m_OutOfBounds = Value
            ' Any assignment hides the target, even False; only True on the last target ends the
            ' level.
            Me.Visible = False
            If Value And m_LastPigeon Then
                m_world_I_Inhabit.CurrentGameState = PlayFieldManager.GameState.levelFinishedSuccessfully
            End If

        End Set
    End Property

    Public Property Dead() As Boolean
        Get

            Return m_dead
        End Get
        Set(ByVal Value As Boolean)

            ' Dead latches. Only the first change to True has any effect, so a second hit isn't
            ' counted again and the target can't be brought back.
            If Not m_dead Then
                m_dead = Value
                If m_dead Then
                    Me.CurrentFrameIndex = ClayPigeonImagesIndexes.flyLeft2
                    Me.ChangeMyMovementState(ModeOfMovement.Exploded)
                    Me.m_world_I_Inhabit.No_Of_Hits += 1
                    If m_LastPigeon Then
                        m_world_I_Inhabit.CurrentGameState = PlayFieldManager.GameState.levelFinishedSuccessfully
                    End If
                End If
            End If

        End Set
    End Property
#End Region
    Sub New(ByVal x As Integer, ByVal y As Integer, ByVal world_I_Inhabit As PlayFieldManager, ByVal MaxAngleFlight As Integer, ByVal MaxVelocity As Integer, Optional ByVal left_to_Right As Boolean = False)
        MyBase.New()

        Dim FlyingClayPigeonImages As Collection


        FlyingClayPigeonImages = g_ClayPigeonPictureCollection()


        Me.m_world_I_Inhabit = world_I_Inhabit
        Me.m_AngleofFlight = RandomNos(1, MaxAngleFlight)

        ' Example: with 10 clays to fire and 9 already fired, this target is the last.
        If Me.m_world_I_Inhabit.No_ClaysFired = m_world_I_Inhabit.No_Of_Clays_To_Fire - 1 Then
            m_LastPigeon = True
        End If
        Me.ChangeMyMovementState(ModeOfMovement.Flying)
        Me.Initialize_DrawableMultiPlayfiedBitmapObject(x, y, FlyingClayPigeonImages, True)
        Me.CurrentFrameIndex = ClayPigeonImagesIndexes.flyLeft1
        If left_to_Right = True Then
            ' Targets going left to right get a random speed of 4 or more; all others move 4
            ' pixels left per move.
            Me.m_xVelocityClayPigeon = RandomNos(4, MaxVelocity)
        Else
            Me.m_xVelocityClayPigeon = -MAX_DY_ClayPigeon_FLYING 'fly left
        End If
        Me.m_y_accelerationClayPigeon = RandomNos(1, MaxVelocity)
        Me.CollisionRectangle = New Rectangle(0, 0, 15, 7)
        Me.m_collisionDetectionEnabled = True
        Me.m_minXPositionForClay = -3
        Me.m_maxXPositionForClay = m_world_I_Inhabit.PlayfieldWidth - 4


    End Sub

    Private Sub ChangeMyMovementState(ByVal newState As ModeOfMovement)
        m_myModeOfMovement = newState

    End Sub

    Function RandomNos(ByVal Min As Integer, ByVal max As Integer) As Integer

        Return Me.m_world_I_Inhabit.RandomGenerator.Next(Min, max)

    End Function

    Public Sub MoveMe()

        If Me.m_myModeOfMovement = ModeOfMovement.Flying And Not Dead Then


            MoveClayPigeon_Flying()

        ElseIf Me.m_myModeOfMovement = ModeOfMovement.Exploded Then

            ' Counts moves since the hit; DrawMe picks its frames from this count.
            m_TimeDead += 1
        End If
    End Sub
    Private Sub MoveClayPigeon_Flying()
        If OutofBounds Or Me.Dead Then Exit Sub
        ' Static, so each target keeps its own factor. It grows by 3% on every flying move and
        ' pulls the target down.
        Static expFact As Double = 1.03
        expFact *= 1.03
        Dim x As Integer = Me.X
        Dim y As Integer = Me.Y
        ' Bounds are tested on the position from before this move. The target therefore still
        ' takes this step, and stops at the next call.
        If Me.X <= m_minXPositionForClay Then OutofBounds = True
        If Me.X >= m_maxXPositionForClay Then OutofBounds = True
        If Me.Y <= 0 Then OutofBounds = True

        m_yVelocityClayPigeon += m_y_accelerationClayPigeon
        If m_yVelocityClayPigeon > MAX_DY_ClayPigeon_FLYING And m_y_accelerationClayPigeon > 0 Then
            m_y_accelerationClayPigeon = -m_y_accelerationClayPigeon
        End If
        If m_yVelocityClayPigeon < -MAX_DY_ClayPigeon_FLYING And m_y_accelerationClayPigeon < 0 Then
            m_y_accelerationClayPigeon = -m_y_accelerationClayPigeon
        End If

        x += m_xVelocityClayPigeon
        ' Each move lifts the target by its angle and lowers it by expFact, so it rises until
        ' expFact passes the angle and then falls ever faster. With an angle of 3, expFact reaches
        ' 3 after about 37 moves.
        y -= m_AngleofFlight
        y = CInt(y + expFact)

        Me.X = x
        Me.Y = y
    End Sub

    Public Overrides Sub DrawMe(ByVal gfxDestination As System.Drawing.Graphics)
        If Not Visible Then Exit Sub


        If Me.Dead Then
            ' With TimeDead from 0 to 2 the burst frame is drawn. From 3 on, the final frame is
            ' drawn once and then the target is hidden.
            If Me.TimeDead <= 2 Then
                Me.CurrentFrameIndex = ClayPigeonImagesIndexes.flyLeft2
            Else
                Me.CurrentFrameIndex = ClayPigeonImagesIndexes.flyLeft2 + 1
            End If

            MyBase.DrawMe(gfxDestination)

            If CurrentFrameIndex = (ClayPigeonImagesIndexes.flyLeft2 + 1) Then
                Me.Visible = False
            End If
        Else
            MyBase.DrawMe(gfxDestination)
        End If


    End Sub

    Protected Overrides Sub Initialize_DrawablePlayfieldBitmapObject(ByVal x As Integer, ByVal y As Integer, ByVal imageBitmap As System.Drawing.Bitmap, ByVal isWhiteTransparent As Boolean)

    End Sub
End Class
