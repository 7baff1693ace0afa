''' <summary>
''' Playing a level: traps, clays, firing, reloading, the level's end and the level classes.
''' </summary>
Public Class PlayTests

    Public Sub New()
        SetUpGlobals()
        GunAutoload = False
    End Sub

    ''' <summary>
    ''' Points the gun as the pointer does, draws it as every frame does (which places its sight)
    ''' and fires: returns the shot.
    ''' </summary>
    Private Shared Function FireFrom(ByVal level As PlayFieldManager, ByVal x As Integer, ByVal y As Integer) As Gunshot
        ' The bitmap matches the playfield size so drawing and sight placement use the level's
        ' real bounds; Move runs before DrawMe so the drawn sight follows the new X and Y.
        Using field As New Bitmap(level.PlayfieldWidth, level.PlayfieldHeight), gfx As Graphics = Graphics.FromImage(field)
            level.mygun.X = x
            level.mygun.Y = y
            level.mygun.Move()
            level.mygun.DrawMe(gfx)
            level.mygun.FireGun(gfx)
        End Using
        Return level.mygun.Gunshot
    End Function

    ''' <summary>
    ''' Tick times only grow across launches, so a launch never hands a trap a time earlier than its
    ''' last tick; xUnit builds a new instance for each test, so each test starts again at 1000.
    ''' </summary>
    Private m_tick As Integer = 1000

    ''' <summary>Launches one clay from Trap1, its ticks one interval apart.</summary>
    Private Function LaunchClay(ByVal level As PlayFieldManager) As ClsClayPigeon
        ' The first tick starts the trap's timing and the tick one interval later fires, which the
        ' rules tests show; the new clay is the last key in the 1-based m_ColClays collection.
        level.Trap1.TrapTick(m_tick)
        m_tick += level.Trap1.FiringInterval
        level.Trap1.TrapTick(m_tick)
        Return level.GetClayPigeonDrawingObjectFromList(CStr(level.m_ColClays(level.m_ColClays.Count)))
    End Function

    <Fact>
    Public Sub TrapsLaunchClaysAndAShotOnAClayIsAHit()
        Dim level As New Playfield_Level3(1, "")
        ' Nothing is in flight, so this shot misses; its X and Y show where a shot from this aim
        ' lands, and the clay is moved there before the same shot is fired again.
        Dim miss As Gunshot = FireFrom(level, 155, 250)
        Dim clay As ClsClayPigeon = LaunchClay(level)
        Assert.Equal(1, level.No_ClaysFired)
        Assert.Equal(0, level.No_Of_Hits)

        clay.SetPosition(miss.X, miss.Y)
        FireFrom(level, 155, 250)

        Assert.True(clay.Dead)
        Assert.Equal(1, level.No_Of_Hits)
    End Sub

    <Fact>
    Public Sub AShotOnBorisKillsHimAndHeFalls()
        Dim level As New Playfield_Level3(1, "")
        Dim boris As BorisTheMenacingBird = level.BorisTheMenacingBird1
        boris.SetPosition(0, 0)
        Dim shot As Gunshot = FireFrom(level, 155, 250)
        Assert.False(boris.Dead)

        ' Boris is shifted by his collision rectangle's offset, so the rectangle's corner lands on
        ' the shot's point.
        boris.SetPosition(shot.X - boris.CollisionRectangle.Left, shot.Y - boris.CollisionRectangle.Top)
        FireFrom(level, 155, 250)
        Assert.True(boris.Dead)
        Dim y As Integer = boris.Y
        boris.MoveMe()
        Assert.True(boris.Y > y)

        ' Past the bottom edge he comes back alive at the right edge, inside the field.
        Do While boris.Dead AndAlso boris.Y < 2 * level.PlayfieldHeight
            boris.MoveMe()
        Loop
        Assert.Equal(level.PlayfieldWidth + 10, boris.X)
        Assert.True(boris.Y < level.PlayfieldHeight)

        ' He shows again after a number of passes, and again after that many more.
        Dim returns As Integer = 0
        ' A thousand-tick window would not be enough; 3000 moves leave room for at least two
        ' hidden-to-visible changes.
        For tick As Integer = 1 To 3000
            Dim wasVisible As Boolean = boris.Visible
            boris.MoveMe()
            If boris.Visible And Not wasVisible Then returns += 1
        Next
        Assert.True(returns >= 2)
    End Sub

    <Fact>
    Public Sub TheGunEmptiesAfterItsMagazineAndRefillsOnTheLastReloadStep()
        Dim level As New Playfield_Level3(1, "")
        Dim gun As ClssGun = level.mygun
        ' The magazine holds two, so two shots empty it; each further fire advances the reload
        ' frame through 2, 3 and 4 with no shot, and the next one returns to frame 1 with two
        ' shots loaded.
        FireFrom(level, 155, 250)
        FireFrom(level, 155, 250)
        Assert.Equal(0, gun.NoOfshotsLeft)

        For reloadStep As Integer = 2 To 4
            FireFrom(level, 155, 250)
            Assert.Equal(reloadStep, gun.CurrentFrameIndex)
            Assert.Equal(0, gun.NoOfshotsLeft)
        Next
        FireFrom(level, 155, 250)
        Assert.Equal(1, gun.CurrentFrameIndex)
        Assert.Equal(2, gun.NoOfshotsLeft)

        GunAutoload = True
        ' With autoload on, the gun is expected to hold two shots again after three more fires.
        FireFrom(level, 155, 250)
        FireFrom(level, 155, 250)
        FireFrom(level, 155, 250)
        Assert.Equal(2, gun.NoOfshotsLeft)
    End Sub

    <Fact>
    Public Sub TheLastClayEndsTheLevelAndTheNextLevelCarriesTheSummary()
        Dim level As New Playfield_Level3(1, "")
        ' Two clays: the first is hit and the second is moved off the left edge as a miss, which
        ' makes one hit out of two.
        level.No_Of_Clays_To_Fire = 2
        Dim before As Integer = Runningtotal
        Dim miss As Gunshot = FireFrom(level, 155, 250)
        LaunchClay(level).SetPosition(miss.X, miss.Y)
        FireFrom(level, 155, 250)
        Dim last As ClsClayPigeon = LaunchClay(level)
        ' Once the last clay has been launched the trap turns off, but the level keeps running
        ' until that clay has left.
        Assert.False(level.Trap1.TrapEnabled)
        Assert.Equal(PlayFieldManager.GameState.levelRunning, level.CurrentGameState)

        last.SetPosition(-10, 100)
        level.MoveCharactersOnPlayfield()
        Assert.Equal(PlayFieldManager.GameState.levelFinishedSuccessfully, level.CurrentGameState)
        ' The running total grows by the level's one hit.
        Assert.Equal(before + 1, Runningtotal)
        Assert.NotNull(level.RenderPlayField())

        Dim nextLevel As PlayFieldManager = level.GetNextLevel()
        Assert.IsType(Of Playfield_Level4)(nextLevel)
        Assert.Equal(3, nextLevel.CurrentLevelNo)
        ' The summary line for the finished level, ending in a line feed, is handed to the next
        ' level's Score.
        Assert.Equal("Level 2  ::- 1 Direct Hits 1 Misses Out of 2" & vbLf, nextLevel.Score)
        Assert.Equal(PlayFieldManager.GameState.levelRunning, nextLevel.CurrentGameState)
    End Sub

    <Fact>
    Public Sub ATapInTheBottomRightQuarterOfTheScoreScreenStartsTheLastRound()
        Dim levels As New List(Of PlayFieldManager)
        OnUiThread(Sub()
                       Dim game As Form1 = ShownForm1()
                       Dim finished As PlayFieldManager = PlayfieldOf(game)
                       finished.CurrentGameState = PlayFieldManager.GameState.levelFinishedSuccessfully
                       ' Neither tap falls in the bottom-right quarter: the first is just left of
                       ' half the width, the second just above three-quarters of the height. So
                       ' the game stays on Level3 until the corner tap.
                       Tap(game, game.Width \ 2 - 1, game.Height - 1)
                       Tap(game, game.Width - 1, game.Height * 3 \ 4 - 1)
                       levels.Add(PlayfieldOf(game))
                       Tap(game, game.Width - 1, game.Height - 1)
                       levels.Add(PlayfieldOf(game))
                       game.Close()
                   End Sub)
        Assert.IsType(Of Playfield_Level3)(levels(0))
        Assert.IsType(Of Playfield_Level4)(levels(1))
        Assert.True(levels(1).LastRound)
    End Sub

    <Fact>
    Public Sub EachLevelClassBuildsOnItsBackgroundAndHandsOn()
        ' Level2 fires 20 clays with its second trap off; four GetNextLevel steps are expected to
        ' lead to Level3, Level4, Level5 and Level5 again.
        Dim level As PlayFieldManager = New Playfield_Level2(0)
        Assert.Equal(20, level.No_Of_Clays_To_Fire)
        Assert.False(level.Trap2.TrapEnabled)
        Dim expected() As Type = {GetType(Playfield_Level3), GetType(Playfield_Level4), GetType(Playfield_Level5), GetType(Playfield_Level5)}
        For Each nextType As Type In expected
            Dim background As Bitmap = Get_Background(level.CurrentLevelNo)
            Assert.Equal(New Size(240, 320), New Size(level.PlayfieldWidth, level.PlayfieldHeight))
            ' The bottom-right pixel of the rendered field is expected to match the level's
            ' background, so the background is drawn first.
            Assert.Equal(background.GetPixel(239, 319), level.RenderPlayField().GetPixel(239, 319))
            ' A restart keeps the level's class, number and score summary.
            Dim again As PlayFieldManager = level.RestartLevel()
            Assert.IsType(level.GetType(), again)
            Assert.Equal(level.CurrentLevelNo, again.CurrentLevelNo)
            Assert.Equal(level.Score, again.Score)
            level = level.GetNextLevel()
            Assert.IsType(nextType, level)
        Next
        Assert.Equal(5, level.CurrentLevelNo)
        Assert.True(level.Trap3.TrapEnabled)
        ' Four summary lines, each ending in a line feed, so Split yields five parts.
        Assert.Equal(4, level.Score.Split(CChar(vbLf)).Length - 1)
        Assert.StartsWith("Level 1  ::- 0 Direct Hits 20 Misses Out of 20", level.Score)
    End Sub

End Class
