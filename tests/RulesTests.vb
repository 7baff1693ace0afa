''' <summary>
''' The rules that play rests on: collisions, trap timing and the wind.
''' </summary>
Public Class RulesTests

    Public Sub New()
        SetUpGlobals()
    End Sub

    ''' <summary>
    ''' The collision rectangle sits at offset 0 with a size of 6, so the box covers x to x+6 and y
    ''' to y+6.
    ''' </summary>
    Private Shared Function Box(ByVal x As Integer, ByVal y As Integer) As DrawablePlayfieldObject
        Dim thing As New DrawablePlayfieldObject(x, y)
        thing.CollisionRectangle = New Rectangle(0, 0, 6, 6)
        Return thing
    End Function

    <Fact>
    Public Sub CollisionsCountTouchingEdgesButNotGapsOrDisabledObjects()
        Dim overlap As Rectangle
        ' (10,10)-(16,16) and (14,12)-(20,18) share x 14 to 16 and y 12 to 16, giving the overlap
        ' (14,12,2,4).
        Assert.True(Box(10, 10).DetectCollision(Box(14, 12), overlap))
        Assert.Equal(New Rectangle(14, 12, 2, 4), overlap)
        ' Edges that touch count as a hit with an overlap 0 wide, while a gap of one pixel at 17
        ' does not.
        Assert.True(Box(10, 10).DetectCollision(Box(16, 10), overlap))
        Assert.Equal(0, overlap.Width)
        Assert.False(Box(10, 10).DetectCollision(Box(17, 10), overlap))
        Assert.False(Box(10, 10).DetectCollision(Box(10, 17), overlap))

        Dim spent As DrawablePlayfieldObject = Box(10, 10)
        spent.CollisionDetectionEnabled = False
        ' A disabled object collides with nothing, whichever side of the call it is on.
        Assert.False(spent.DetectCollision(Box(10, 10), overlap))
        Assert.False(Box(10, 10).DetectCollision(spent, overlap))
    End Sub

    <Fact>
    Public Sub ATrapFiresOneIntervalAfterItsFirstTickAndOnlyWhileEnabled()
        Dim level As New Playfield_Level3(1, "")
        Dim trap As ClsTrap = level.Trap2
        ' The first tick only starts timing: nothing fires one tick before the interval has
        ' passed, and one clay fires exactly on it.
        trap.TrapTick(100000)
        trap.TrapTick(100000 + trap.FiringInterval - 1)
        Assert.Equal(0, level.No_ClaysFired)
        trap.TrapTick(100000 + trap.FiringInterval)
        Assert.Equal(1, level.No_ClaysFired)
        ' Timing restarts from the tick that fired.
        trap.TrapTick(100000 + 2 * trap.FiringInterval - 1)
        Assert.Equal(1, level.No_ClaysFired)

        ' Trap3 is off in this level, so even ticks a million apart fire nothing.
        Dim idle As ClsTrap = level.Trap3
        Assert.False(idle.TrapEnabled)
        idle.TrapTick(1)
        idle.TrapTick(1000000)
        Assert.Equal(1, level.No_ClaysFired)

        level.FiringIntervalOfTraps = 500
        ' The test expects a setting of 500 to give each trap a firing interval of 2000.
        Assert.Equal(2000, trap.FiringInterval)
    End Sub

    <Fact>
    Public Sub TheWindChangesOnlyAfterItsDurationAndStaysInItsRange()
        Dim level As New Playfield_Level3(1, "")
        Dim speeds As New HashSet(Of Integer)
        ' Across 400 new winds, speeds reach -10 but top out at 9, so the lower bound is included
        ' and the upper bound is left out.
        For draw As Integer = 1 To 400
            Dim gust As New Wind(-10, 10, level, 1500)
            gust.MoveMe()
            speeds.Add(gust.WindSpeed)
        Next
        Assert.Equal(-10, speeds.Min())
        Assert.Equal(9, speeds.Max())

        Dim changes As Integer = 0
        AddHandler level.WindSpeed.WindChanged, Sub(speed As Integer) changes += 1
        ' A speed set directly survives one move before the 1500 duration runs out, and no
        ' WindChanged is raised.
        level.WindSpeed.WindSpeed = 3
        level.WindSpeed.MoveMe()
        Assert.Equal(0, changes)
        Assert.Equal(3, level.WindSpeed.WindSpeed)
    End Sub

End Class
