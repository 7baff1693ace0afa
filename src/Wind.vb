''' <summary>
''' Holds a wind speed that MoveMe replaces with a random value once the configured duration has
''' elapsed, timed against the owning playfield's last recorded tick count. PlayFieldManager reads
''' WindSpeed to draw its gauge, and the WindChanged event reports each new value.
''' </summary>
Public Class Wind
    Dim m_minwind As Integer = -10
    Dim m_maxwind As Integer = 10
    '*************************************


    Private m_Windspeed As Integer
    Public Property WindSpeed() As Integer
        Get
            Return m_Windspeed
        End Get
        Set(ByVal Value As Integer)
            m_Windspeed = Value
            ' Any direct assignment also restarts the change timer, so a new speed lasts a full
            ' duration.
            tickswhenWinspeedChanged = m_world_I_Inhabit.GetLastTickCount()
        End Set
    End Property

    Public Event WindChanged(ByVal WindSpeed As Integer)


    Private m_world_I_Inhabit As PlayFieldManager
    ''' <summary>
    ''' Starts at zero, so the first MoveMe changes the speed once the tick count is at least the
    ''' duration.
    ''' </summary>
    Private tickswhenWinspeedChanged As Integer
    Private m_lastTickCountWhenImageFlipped As Integer
    Private M_Time_ToChange_Windspeed As Integer = 10000
    Public Sub New(ByVal minwind As Integer, ByVal maxwind As Integer, ByVal world_I_Inhabit As PlayFieldManager, ByVal Duration As Integer)
        M_Time_ToChange_Windspeed = Duration
        m_minwind = minwind
        m_maxwind = maxwind
        m_world_I_Inhabit = world_I_Inhabit
    End Sub
    Public Sub MoveMe()
        Dim CurrentLastTickCount As Integer = m_world_I_Inhabit.GetLastTickCount()
        Dim MillisecondsSinceLastChanged As Integer = Math.Abs(CurrentLastTickCount - tickswhenWinspeedChanged)
        If MillisecondsSinceLastChanged >= M_Time_ToChange_Windspeed Then
            tickswhenWinspeedChanged = CurrentLastTickCount
            'Display a new random speed
            Me.WindSpeed = SetRandomWindspeed()
            RaiseEvent WindChanged(WindSpeed)
        End If
    End Sub
    Private Function SetRandomWindspeed() As Integer
        ' Random.Next excludes its upper bound, so with -10 and 10 the speed falls between -10 and
        ' 9.
        Return m_world_I_Inhabit.RandomGenerator.Next(m_minwind, m_maxwind)
    End Function
End Class
