''' <summary>
''' Settings, the high-score table and the name entry at the end of the game.
''' </summary>
Public Class MenuTests
    Implements IDisposable

    ''' <summary>
    ''' Both files sit in the program folder; the constructor and Dispose delete them so each test
    ''' starts and ends without saved settings or scores.
    ''' </summary>
    Private ReadOnly m_configFile As String = System.IO.Path.Combine(GlobalFunctions.Path, "Config.txt")
    Private ReadOnly m_scoresFile As String = System.IO.Path.Combine(GlobalFunctions.Path, "highscores.txt")

    Public Sub New()
        SetUpGlobals()
        File.Delete(m_configFile)
        File.Delete(m_scoresFile)
    End Sub

    ''' <summary>
    ''' Shared settings that these tests change are set back here, so a later test does not inherit
    ''' them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(m_configFile)
        File.Delete(m_scoresFile)
        EnterClicks = 1
        ShowGunsight = True
        GunAutoload = False
        ScrollMouseValues = 1
    End Sub

    <Fact>
    Public Sub SettingsMadeInTheDialogAreSavedAndFirePressesCountToOneShot()
        Dim saved As String = Nothing
        Dim shotsAfterPresses As New List(Of Integer)
        OnUiThread(Sub()
                       Dim game As Form1 = ShownForm1()
                       game.MenuItem3.PerformClick()
                       ' Single fails if the menu item opened no settings dialog or more than one.
                       Dim settings As FrmSettings = Application.OpenForms.OfType(Of FrmSettings)().Single()
                       settings.ButtonConfigureFireButton.PerformClick()
                       ' After Configure Fire Button, each Space press counts once, so two presses
                       ' store EnterSetting=2; the Click turns the gunsight off.
                       Press(settings.TextBox1, Keys.Space)
                       Press(settings.TextBox1, Keys.Space)
                       Raise(settings.ChkGunsight, "OnClick", EventArgs.Empty)
                       settings.ButtonClose.PerformClick()
                       saved = File.ReadAllText(m_configFile)

                       Dim gun As ClssGun = PlayfieldOf(game).mygun
                       ' With two presses per shot the magazine of 2 reads 2, 1, 1, 0: presses 2
                       ' and 4 fire and presses 1 and 3 only count.
                       For pressCount As Integer = 1 To 4
                           Press(game.TextBox1, Keys.Space)
                           shotsAfterPresses.Add(gun.NoOfshotsLeft)
                       Next
                       settings.Close()
                       game.Close()
                   End Sub)
        Assert.Equal("CursorSetting=1,EnterSetting=2,ShowGunsight=0,GunAutoload=0", saved)
        Assert.Equal(New Integer() {2, 1, 1, 0}, shotsAfterPresses.ToArray())
    End Sub

    <Fact>
    Public Sub ANewPlayfieldReadsTheSettingsBackAndAMalformedEntryIsReported()
        ' The settings are saved and then overwritten in memory, so the values seen after the
        ' playfield is built can only come from the file.
        EnterClicks = 3
        GunAutoload = True
        Dim config As New ClsUserConfig(Nothing)
        Assert.True(config.SaveUserSettings())
        EnterClicks = 1
        GunAutoload = False
        Dim level As New Playfield_Level3(1, "")
        Assert.Equal(3, EnterClicks)
        Assert.True(GunAutoload)

        ' The test expects entries to be applied in order until the malformed one: CursorSetting=5
        ' is taken, "two" makes GetUserSettings return False, and the GunAutoload=0 after it is
        ' never applied.
        File.WriteAllText(m_configFile, "CursorSetting=5,EnterSetting=two,GunAutoload=0")
        Assert.False(config.GetUserSettings())
        Assert.Equal(5, ScrollMouseValues)
        Assert.True(GunAutoload)
    End Sub

    <Fact>
    Public Sub HighScoresComeBackBestFirstAfterASaveAndAReload()
        ' The scores are inserted out of order and read back by a fresh instance, so the table
        ' comes from the file and lists the highest first; each line is the name padded to 15
        ' characters, "::", six spaces and the score.
        Dim scores As New ClsHighScore()
        scores.InsertNewHighScore("Bob", 20)
        scores.InsertNewHighScore("Ann", 50)
        scores.InsertNewHighScore("Cy", 35)
        Dim table() As String = New ClsHighScore().GetHighScores().Split(CChar(vbLf))
        Assert.Equal("Ann            ::      50", table(0))
        Assert.Equal("Cy             ::      35", table(1))
        Assert.Equal("Bob            ::      20", table(2))
    End Sub

    <Fact>
    Public Sub HighScoresFromTheMenuStopPlayAndATapResumes()
        Dim shown, resumed As Boolean
        Dim timerWhileShown As Boolean = True
        OnUiThread(Sub()
                       Dim game As Form1 = ShownForm1()
                       game.MenuItem4.PerformClick()
                       ' Enter on the table is no name entry: nothing is saved, play goes on.
                       Press(game.TextBox1, Keys.Enter, up:=True)
                       shown = game.ShowHighScores AndAlso game.Visible
                       timerWhileShown = game.Timergame.Enabled
                       Tap(game, 10, 10)
                       resumed = Not game.ShowHighScores AndAlso game.Timergame.Enabled
                       game.Close()
                   End Sub)
        Assert.True(shown)
        Assert.False(timerWhileShown)
        Assert.True(resumed)
        ' ReadAllText throws on a missing file, so showing the table must leave a scores file, yet
        ' it must be empty.
        Assert.Equal("", File.ReadAllText(m_scoresFile))
    End Sub

    <Fact>
    Public Sub AtTheGamesEndATapAsksForTheNameAndEnterSavesItOnOneLine()
        Dim ended As Boolean
        OnUiThread(Sub()
                       Dim game As Form1 = ShownForm1()
                       ' A finished last round is placed in the game, and Runningtotal 7 is the
                       ' score the name entry should save.
                       Dim lastRound As New Playfield_Level4(2, "")
                       lastRound.LastRound = True
                       lastRound.CurrentGameState = PlayFieldManager.GameState.levelFinishedSuccessfully
                       PrivateField(game, "m_playfieldManager").SetValue(game, lastRound)
                       Runningtotal = 7

                       ' Bottom-right corner of the score screen, the tap that starts name entry
                       ' after the last round.
                       Tap(game, game.Width - 1, game.Height - 1)
                       Assert.True(CBool(PrivateField(game, "EnteringHighScore").GetValue(game)))
                       ' The text ends with a line feed, yet the saved entry is expected to be a
                       ' single table line.
                       game.TextBox1.Text = "Ann" & vbLf
                       Press(game.TextBox1, Keys.Enter, up:=True)
                       ended = game.IsDisposed OrElse Not game.Visible
                   End Sub)
        Assert.True(ended)
        ' Saving the name resets the running total to 0 and closes the game.
        Assert.Equal(0, Runningtotal)
        Dim table() As String = New ClsHighScore().GetHighScores().Split(CChar(vbLf))
        Assert.Equal("Ann            ::      7", table(0))
    End Sub

End Class
