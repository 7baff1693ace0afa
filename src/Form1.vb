''' <summary>
''' Main window of the game: it shows a splash image, checks a registration key, then builds a
''' Playfield_Level3 and drives it with a 10 ms timer that moves the gun and characters and draws
''' the rendered playfield scaled onto the form. Mouse movement steers the gun, and Enter, Space or
''' F23 typed into a hidden text box fire it after EnterClicks presses. A click in the right half
''' and bottom quarter of a finished level either advances to the next level or, on the last round,
''' opens the high-score screen, where a qualifying score leads to name entry through the same text
''' box before the score is saved and the application exits. srcRect and targRect, set once by the
''' splash routine, govern the scaling of every later draw.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Entry point: runs the message loop with a new instance of this form until it closes.
    ''' </summary>
    Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' Offsets subtracted from the mouse position when placing the gun.
    ''' </summary>
    Const GAME_SCREEN_DX As Integer = 2
    Const GAME_SCREEN_DY As Integer = 1

    Dim m_playfieldManager As PlayFieldManager

    Dim ScrollMouserSettings As Integer = 4

    ''' <summary>
    ''' srcRect covers the whole splash bitmap and targRect the whole form; the timer and score
    ''' drawing reuse both, so a region the size of the splash image is taken from each later image
    ''' and stretched to the form's size.
    ''' </summary>
    Dim srcRect As Rectangle
    Dim targRect As Rectangle

    Private WithEvents m_FrmSettings As FrmSettings
    ''' <summary>
    ''' While True the timer skips drawing the playfield so the score screen stays on the form, and
    ''' Paint redraws that screen.
    ''' </summary>
    Dim b_ShowHighScores As Boolean = False
    Dim highscore As ClsHighScore

    ''' <summary>
    ''' True only while a name for a new high score is being typed; the click and KeyUp handlers
    ''' save a name only in this state.
    ''' </summary>
    Dim EnteringHighScore As Boolean = False

    Dim myabout As FrmAbout


    Public Property ShowHighScores() As Boolean
        Get
            Return Me.b_ShowHighScores
        End Get
        Set(ByVal Value As Boolean)
            Me.b_ShowHighScores = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by the registration check; it also decides whether the globals are freed at close.
    ''' </summary>
    Dim KeyCodeChecked As Boolean


    Dim codecheck As ClsGetRegCode

    ''' <summary>
    ''' Draws the embedded resource named after the assembly plus ".splash2.bmp" straight onto the
    ''' form, scaled to the form's size, through a Graphics kept for the whole run; the bitmap is
    ''' disposed once drawn.
    ''' </summary>
    Public Function DoSplashScreen()
        m_myFormsGraphics = Me.CreateGraphics

        Dim t_assembly As System.Reflection.Assembly
        t_assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim t_splashPic As System.Drawing.Bitmap = New System.Drawing.Bitmap( _
                                                   t_assembly.GetManifestResourceStream _
                                                   (AssemblyNanme + ".splash2.bmp"))
        srcRect.X = 0
        srcRect.Y = 0
        srcRect.Height = t_splashPic.Height
        srcRect.Width = t_splashPic.Width

        targRect.Y = 0
        targRect.X = 0
        targRect.Height = Me.Height
        targRect.Width = Me.Width

        m_myFormsGraphics.DrawImage(t_splashPic, targRect, srcRect, GraphicsUnit.Pixel)
        t_splashPic.Dispose()
        Me.Visible = True

    End Function

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Must be set before DoSplashScreen, which builds the resource name from it.
        AssemblyNanme = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
        DoSplashScreen()

        g_InitializeGlobals()

        ' The box is 4 pixels wide and pushed off the left edge, so it takes key input without
        ' being seen. Line breaks typed into it while multiline are replaced by StripEnters
        ' before a name is saved.
        Me.TextBox1.Width = 4
        Me.TextBox1.Multiline = True
        Me.TextBox1.Left = -20

        ' The key is checked once per run; on failure the application exits before StartGame is
        ' reached.
        If KeyCodeChecked = False Then


            If IsNothing(codecheck) = True Then
                codecheck = New ClsGetRegCode()

            End If

            KeyCodeChecked = codecheck.ValidateKeycode

            If KeyCodeChecked = False Then
                Application.Exit()
                ' The form is closed already, so it cannot go on to be shown: the program ends here.
                End
            End If


        End If


        StartGame()

    End Sub

    Private Sub InitializeNewLevel()
        ' Every StartGame makes a new manager, so the handler is attached to each one in turn;
        ' focus goes to the hidden text box so fire keys reach its KeyDown handler.
        AddHandler m_playfieldManager.GameStateChanged, AddressOf GameEventOccured

        Me.Timergame.Interval = 10
        Me.Timergame.Enabled = True
        Me.TextBox1.Visible = True
        Me.TextBox1.Focus()

    End Sub



    Dim m_myFormsGraphics As Graphics
    ''' <summary>
    ''' Replaces any current playfield with a fresh one and restarts the timer; the form's Graphics
    ''' is created here only if the splash did not already create it.
    ''' </summary>
    Private Sub StartGame()
        If m_myFormsGraphics Is Nothing Then
            m_myFormsGraphics = Me.CreateGraphics
        End If

        m_playfieldManager = New Playfield_Level3(1, "")

        InitializeNewLevel()

    End Sub


    ''' <summary>
    ''' Movement runs on every tick even while the score screen is up; only the drawing is skipped
    ''' then.
    ''' </summary>
    Private Sub timerGame_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timergame.Tick

        If m_playfieldManager Is Nothing Then
            Exit Sub
        End If

        m_playfieldManager.mygun.Move()
        m_playfieldManager.MoveCharactersOnPlayfield()

        If ShowHighScores = True Then

        Else

            'draw everything else
            m_myFormsGraphics.DrawImage(m_playfieldManager.RenderPlayField, targRect, srcRect, GraphicsUnit.Pixel)

        End If


    End Sub


    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles MyBase.Closing

        ' Clearing the manager first makes the timer, click and key handlers return early if they
        ' fire during shutdown.
        m_playfieldManager = Nothing
        If m_myFormsGraphics Is Nothing = False Then
            m_myFormsGraphics.Dispose()
            m_myFormsGraphics = Nothing

        End If

        ' The bird frames are loaded only once the game has started, after the licence check.
        If KeyCodeChecked Then g_DisposeAndFreeGlobals()

    End Sub

    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If m_playfieldManager Is Nothing Then
            Return

        End If

        ' In any state other than a finished level, a click only closes a score table that is up
        ' and restarts the timer.
        Select Case m_playfieldManager.CurrentGameState
            Case PlayFieldManager.GameState.levelFinishedSuccessfully
                If e.X > Me.Width / 2 And e.Y > Me.Height * 0.75 Then

                    If m_playfieldManager.LastRound = True Then


                        ' The first click on a finished last round shows the score screen and
                        ' stops the timer. The next click either saves a name being entered with
                        ' Runningtotal and resets the total, or finds no entry in progress; in
                        ' both cases ShowHighScores ends False and Application.Exit is called.
                        If ShowHighScores = True Then
                            ShowHighScores = False
                            Me.Timergame.Enabled = True

                        Else
                            ShowHighScores = True
                        End If
                        If EnteringHighScore = True Then
                            Me.TextBox1.Text = StripEnters(TextBox1.Text)
                            InsertHighScore(TextBox1.Text, Runningtotal)
                            TextBox1.Text = ""
                            EnteringHighScore = False

                            ShowHighScores = False
                            Runningtotal = 0
                        End If

                        If ShowHighScores = False Then
                            Application.Exit()
                        Else

                            Me.Timergame.Enabled = False

                            DohighScore()


                        End If



                    Else

                        ' Beyond level 3 Application.Exit is called; otherwise the manager is
                        ' replaced by the one GetNextLevel returns, and from level 2 onward that
                        ' level is marked as the last round.
                        If m_playfieldManager.CurrentLevelNo > 3 Then
                            Application.Exit()
                        End If

                        m_playfieldManager = m_playfieldManager.GetNextLevel
                        If m_playfieldManager.CurrentLevelNo >= 2 Then
                            m_playfieldManager.LastRound = True
                        End If

                    End If


                End If
            Case Else
                If ShowHighScores = True Then
                    ShowHighScores = False
                    Me.Timergame.Enabled = True
                End If

        End Select

    End Sub


    ''' <summary>
    ''' Each call makes its own ClsHighScore, inserts the name and score, and writes the table out
    ''' at once.
    ''' </summary>
    Private Sub InsertHighScore(ByVal userName As String, ByVal value As Integer)


        Dim highscore As ClsHighScore
        If IsNothing(highscore) = True Then
            highscore = New ClsHighScore
        End If
        highscore.InsertNewHighScore(userName, value)
        highscore.SaveHighScores()

    End Sub

    ''' <summary>
    ''' On a finished last round where Runningtotal beats the lowest stored score, name entry starts
    ''' instead of the table: with a lowest score of 500, a total of 620 brings the prompt and 480
    ''' shows the table. Outside a finished last round the table is drawn and the timer stops. The
    ''' field is released at the end, so each call reads the scores anew.
    ''' </summary>
    Private Sub DohighScore()

        ShowHighScores = True
        If IsNothing(highscore) = True Then
            highscore = New ClsHighScore
        End If

        If m_playfieldManager.LastRound = True And _
                    m_playfieldManager.CurrentGameState = PlayFieldManager.GameState.levelFinishedSuccessfully Then
            If Runningtotal > highscore.LowestHighScore Then

                EnteringHighScore = True
                TextBox1.Text = ""
                TextBox1.Focus()
                DrawUserName()


            Else

                m_myFormsGraphics.DrawImage(g_m_ScoreBackground, targRect, srcRect, GraphicsUnit.Pixel)

                m_myFormsGraphics.DrawString(highscore.GetHighScores, g_smallTextFont _
                 , g_yellowBrush, Me.Width / 8, Me.Height / 8)

            End If
        Else


            m_myFormsGraphics.DrawImage(g_m_ScoreBackground, targRect, srcRect, GraphicsUnit.Pixel)

            m_myFormsGraphics.DrawString(highscore.GetHighScores, g_smallTextFont _
            , g_yellowBrush, Me.Width / 8, Me.Height / 8)

            Me.Timergame.Enabled = False
        End If

        highscore = Nothing
    End Sub

    ''' <summary>
    ''' Fire-key presses since the last shot; reset after each shot.
    ''' </summary>
    Dim m_KeyDownCount As Integer


    ''' <summary>
    ''' Draws the background first, which clears the previous prompt, then the prompt with the name
    ''' typed so far.
    ''' </summary>
    Private Sub DrawUserName()
        EnteringHighScore = True
        m_myFormsGraphics.DrawImage(g_m_ScoreBackground, targRect, srcRect, GraphicsUnit.Pixel)
        m_myFormsGraphics.DrawString("Please Enter Name (Press Enter to finish)" + vbLf + TextBox1.Text, g_smallTextFont _
                 , g_yellowBrush, Me.Width / 8, Me.Height / 8)


    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        If m_playfieldManager Is Nothing Then
            Return
        End If


        ' Fire keys are ignored while the score screen is up and once a level has finished.
        If ShowHighScores = False Then
            If m_playfieldManager.CurrentGameState = PlayFieldManager.GameState.levelFinishedSuccessfully Then
                Return
            End If


            Select Case e.KeyValue
                ' Enter, Space and F23 (key value 134) all count as fire presses.
                Case Keys.Enter, Keys.F23, Keys.Space

                    m_KeyDownCount += 1

                    'only process every n keypresses


                    If m_KeyDownCount >= EnterClicks Then

                        ' With EnterClicks of 3, presses one and two do nothing, and the third
                        ' fires and restarts the count.
                        m_playfieldManager.mygun.FireGun(m_myFormsGraphics)

                        m_KeyDownCount = 0
                    End If




            End Select


        End If
        Exit Sub

    End Sub



    ''' <summary>
    ''' Handler for the manager's GameStateChanged; the levelSuccesfullyCompleted case takes no
    ''' action.
    ''' </summary>
    Private Sub GameEventOccured(ByVal gameUpdateMessage As PlayFieldManager.GameUpdate)

        Select Case gameUpdateMessage
            Case PlayFieldManager.GameUpdate.levelSuccesfullyCompleted

        End Select

    End Sub

    ''' <summary>
    ''' The gun follows the cursor, offset by 2 and 1 pixels, and is moved at once rather than
    ''' waiting for the next tick.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

        Me.m_playfieldManager.mygun.X = e.X - GAME_SCREEN_DX
        Me.m_playfieldManager.mygun.Y = e.Y - GAME_SCREEN_DY

        Me.m_playfieldManager.mygun.Move()

    End Sub

    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If m_playfieldManager Is Nothing Then
            Return
        End If

        ' Only name entry takes these keys, not the table shown from the menu.
        If ShowHighScores = True And EnteringHighScore = True Then

            ' Redrawn on every key release, so each typed character shows in the prompt.
            DrawUserName()


            ' Enter ends entry: the name is saved with the running total, the total resets and the
            ' application exits.
            If e.KeyValue = Keys.Enter Then
                Me.TextBox1.Text = StripEnters(TextBox1.Text)
                InsertHighScore(TextBox1.Text, Runningtotal)

                TextBox1.Text = ""
                EnteringHighScore = False

                ShowHighScores = False
                Runningtotal = 0
                Application.Exit()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Mid$ assignment replaces characters in place, so the length is unchanged: "Ann" followed by
    ''' CR LF comes back as "Ann" and two spaces.
    ''' </summary>
    Private Function StripEnters(ByVal ptext As String) As String
        Dim i As Integer
        Dim tempstring As String

        tempstring = ptext


        If ptext = "" Then
            Exit Function
        End If

        For i = 1 To Len(tempstring)
            ' CR (13) and LF (10) both become spaces, so the saved name stays on one line.
            If Asc(Mid$(tempstring, i, 1)) = 13 Or Asc(Mid$(tempstring, i, 1)) = 10 Then Mid$(tempstring, i, 1) = " "
        Next i
        StripEnters = tempstring

    End Function

    ''' <summary>
    ''' Copies the settings form's cursor speed into ScrollMouseValues.
    ''' </summary>
    Private Sub m_FrmSettings_CursorSpeedChange(ByVal value As Integer) Handles m_FrmSettings.CursorSpeedChange
        ScrollMouseValues = value
    End Sub

    ''' <summary>
    ''' Focus is passed on to the hidden text box so key presses always reach its handlers.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)

        Me.TextBox1.Focus()

    End Sub


    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click

        ' One settings form is created and reused; the WithEvents field routes its events to the
        ' handlers here.
        If IsNothing(m_FrmSettings) = True Then
            m_FrmSettings = New FrmSettings
        End If
        m_FrmSettings.Show()
        m_FrmSettings.Visible = True

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' A new game from the menu replaces the current playfield with a fresh one.
        StartGame()

    End Sub

    Private Sub m_FrmSettings_UserFinished() Handles m_FrmSettings.UserFinished

        ' Saves the current manager's user settings once the settings form reports that it is
        ' finished.
        m_playfieldManager.m_UserConfig.SaveUserSettings()

    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click

        ' Outside a finished last round this shows the table and stops the timer; the next click
        ' restarts it.
        DohighScore()

    End Sub


    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        ' The score screen is drawn directly onto the form, so a repaint has to draw it again.
        If ShowHighScores = True Then
            DohighScore()
        End If

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click


        ' One about form is created on first use and serves both the about and help menu items.
        If IsNothing(myabout) = True Then
            myabout = New FrmAbout()
        End If

        myabout.Visible = True

        myabout.Show()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click

        If IsNothing(myabout) = True Then
            myabout = New FrmAbout()
        End If


        myabout.Help()


    End Sub
End Class
