' Launches clay pigeons on a timer from a fixed point in the play field. The owner feeds TrapTick
' a running tick count. While the trap is enabled, each time FiringInterval ticks have passed
' since the last launch, it builds a ClsClayPigeon at the trap's position with its angle, velocity
' and direction settings, and hands it out through the Fire event.
Imports System
Imports System.Drawing
Public Class ClsTrap

    Public Event Fire(ByVal clay As ClsClayPigeon)
    Private p_FiringInterval As Integer = 20000
    Private P_Max_Firing_Angle As Integer = 5
    Private P_Firing_Velocity As Integer
    Private P_Enabled As Boolean = False
    Private mylocation As Point
    Private m_Startticks As Integer = 0
    Private m_world_I_Inhabit As PlayFieldManager
    Private m_left_To_Right As Boolean = False

    Public Property FiringInterval() As Integer
        Get
            Return p_FiringInterval
        End Get
        Set(ByVal Value As Integer)
            p_FiringInterval = Value
        End Set
    End Property

    ''' <summary>
    ''' Asks the world's RandomGenerator for a value with lower bound 3 and upper bound
    ''' P_Max_Firing_Angle; TrapTick passes the maximum angle itself to each clay, not this value.
    ''' </summary>
    Public Function RandomAngle() As Integer
        Dim minimumangle As Integer = 3
        Return m_world_I_Inhabit.RandomGenerator.Next(minimumangle, P_Max_Firing_Angle)
    End Function
    Public Sub TrapTick(ByVal tickcount As Integer)
        If P_Enabled Then
            ' Zero marks that no start has been recorded, so the first enabled tick only sets the
            ' baseline; with interval 20000 and a first tick of 1000, the first launch happens at
            ' tick 21000 or later.
            If m_Startticks = 0 Then
                m_Startticks = tickcount
            End If
            If tickcount - m_Startticks >= p_FiringInterval Then


                Dim newclay As ClsClayPigeon = New ClsClayPigeon(mylocation.X, mylocation.Y, m_world_I_Inhabit, P_Max_Firing_Angle, P_Firing_Velocity, m_left_To_Right)
                RaiseEvent Fire(newclay)
                m_Startticks = tickcount

            End If
        End If
    End Sub
    ''' <summary>
    ''' Turning the trap off does not clear the start tick, so after re-enabling, elapsed time is
    ''' still measured from the last launch.
    ''' </summary>
    Public Property TrapEnabled() As Boolean
        Get
            Return P_Enabled
        End Get
        Set(ByVal Value As Boolean)

            P_Enabled = Value

        End Set
    End Property

    Public Sub New(ByVal location As Point, ByVal interval As Integer, ByVal Maxangle As Integer, ByVal FiringVelocity As Integer, ByVal enabled As Boolean, ByVal myworld As PlayFieldManager, ByVal Left_To_Right As Boolean)
        p_FiringInterval = interval
        P_Max_Firing_Angle = Maxangle
        P_Firing_Velocity = FiringVelocity
        P_Enabled = enabled
        m_world_I_Inhabit = myworld
        m_left_To_Right = Left_To_Right
        mylocation = location
        ' Keeps the trap inside the play field: a position beyond the width or height moves to 10
        ' pixels inside it, so X 300 on a 240-wide field becomes 230; a value exactly at the edge
        ' is kept.
        If mylocation.X > m_world_I_Inhabit.PlayfieldWidth Then
            mylocation.X = m_world_I_Inhabit.PlayfieldWidth - 10
        End If
        If mylocation.Y > m_world_I_Inhabit.PlayfieldHeight Then
            mylocation.Y = m_world_I_Inhabit.PlayfieldHeight - 10
        End If

    End Sub
End Class
