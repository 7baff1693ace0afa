Imports System
Imports System.Drawing

''' <summary>
''' Base for each level. A derived constructor must call InitializePlayfield and then create the
''' traps, mygun and BorisTheMenacingBird1, because rendering, hit checks and the firing
''' interval use them without checking for Nothing.
''' </summary>
Public MustInherit Class PlayFieldManager
'This is the Base Class for the actions that commence play
'This class generates the playfield bmp using the background image
'Draws and updates position of users instrumentation and any other text to be rendered onto the playfield
'Raises the GameStateChanged event when the game has been finished
#Region "Events & Enums"
    'Event to be raised when the status of the game changes
    Public Event GameStateChanged(ByVal gameUpdateMessage As GameUpdate)

    Public Enum GameUpdate
        levelSuccesfullyCompleted
    End Enum
    'This enumeration will be used to identify the current state of the game
    Public Enum GameState
        levelRunning
        levelFinishedSuccessfully
        levelFinishedUnuccessfully
    End Enum
#End Region

#Region " MustInherit Methods of this class "
    Public MustOverride Function GetNextLevel() As PlayFieldManager
    Public MustOverride Function RestartLevel() As PlayFieldManager
    Protected MustOverride Sub UpdateBonusScoreValue() '<-- this includes any bonus score if the level has been successfull
    Protected MustOverride Sub InitializeGamePlayersCharacter()
    Public MustOverride Sub MoveCharactersOnPlayfield() ' <-- The player and the computer will have their own characters implemented in its own version of this file, so instead we leave it up to them to move themselves
#End Region

#Region " Properties "

    '
    Public WithEvents Trap1 As ClsTrap

    Public WithEvents Trap2 As ClsTrap

    Public WithEvents Trap3 As ClsTrap
    '
    Public WithEvents mygun As ClssGun
    '
    Public WithEvents WindSpeed As Wind

    Private m_LastRound As Boolean = False

    Public Property LastRound() As Boolean
        Get
            Return m_LastRound
        End Get
        Set(ByVal Value As Boolean)
            m_LastRound = Value
        End Set
    End Property

    Private m_TextColour As DrawablePlayFieldText.Textcolours
    Public Property TextColour() As DrawablePlayFieldText.Textcolours
        Get
            Return m_TextColour
        End Get
        Set(ByVal Value As DrawablePlayFieldText.Textcolours)
            m_TextColour = Value
            ' This writes through to the score text object, which InitializePlayfield creates,
            ' so set it only after that call.
            m_Score_DisplayText.TextColour = Value
        End Set
    End Property

    'Property to track the current levelnumber
    Private m_LevelNo As Integer = 0 '<-- The level of this playfield
    Public Property CurrentLevelNo() As Integer
        Get
            Return m_LevelNo
        End Get
        Set(ByVal Value As Integer)
            m_LevelNo = Value
        End Set
    End Property

    Protected m_Score_CurrentBonus As Integer
    Private m_Score_DisplayText As DrawablePlayFieldText

    Protected m_GameState As GameState = PlayFieldManager.GameState.levelRunning

    Public Property CurrentGameState() As GameState
        Get
            Return m_GameState
        End Get
        Set(ByVal Value As GameState)
            ' Unlike ChangeGameState, this raises the event on every set to finished, even if
            ' the state was already finished.
            m_GameState = Value
            'Raise game status changed event, also test to see if the current gamestate is at a state that it needs to be raised
            If m_GameState = GameState.levelFinishedSuccessfully Then
                RaiseEvent GameStateChanged(GameUpdate.levelSuccesfullyCompleted)
            End If
        End Set
    End Property

    Public Property FiringIntervalOfTraps() As Integer
        Get
            Return Trap1.FiringInterval
        End Get
        Set(ByVal Value As Integer)
            ' Intervals below 2000 ms are raised to 2000. All three traps get the same value,
            ' and the getter reads only Trap1.
            If Value < 2000 Then Value = 2000
            Trap1.FiringInterval = Value
            Trap2.FiringInterval = Value
            Trap3.FiringInterval = Value
        End Set
    End Property


    '
    Private m_No_of_ClaysToFire As Integer = 25
    Private m_No_Fired As Integer = 0

    Public Property No_Of_Hits() As Integer
        Get
            Return m_No_Of_Hits
        End Get
        Set(ByVal Value As Integer)
            m_No_Of_Hits = Value
        End Set
    End Property
    Private m_No_Of_Hits As Integer = 0 'This keeps track of the number that the player has hit


    Public Property No_ClaysFired() As Integer
        Get
            Return m_No_Fired
        End Get
        Set(ByVal Value As Integer)
            m_No_Fired = Value
            ' Traps are switched off only when the count equals the target exactly. With the
            ' default of 25, the 25th clay fired turns them off.
            If No_Of_Clays_To_Fire = m_No_Fired Then
                Trap1.TrapEnabled = False
                Trap2.TrapEnabled = False
                Trap3.TrapEnabled = False
            End If
        End Set
    End Property
    Public Property No_Of_Clays_To_Fire() As Integer
        Get
            Return m_No_of_ClaysToFire
        End Get
        Set(ByVal Value As Integer)
            m_No_of_ClaysToFire = Value
        End Set
    End Property
    'property to track the current gunshot fired by the player
    Public Property Gunshot1() As Gunshot
        Get
            Return m_GunShot1
        End Get
        Set(ByVal Value As Gunshot)
            m_GunShot1 = Value
            ' Assigning a shot runs the hit check at once, so Gunshot1 is never tested later
            ' for the same shot unless it is reassigned.
            CheckForHittingClays()
        End Set
    End Property
    Public m_GunShot2 As Gunshot
    Public Property Gunshot2() As Gunshot
        Get
            ' Created lazily at 0,0 on first read, so this getter never returns Nothing.
            If IsNothing(m_GunShot2) Then
                m_GunShot2 = New Gunshot(0, 0, Me)
            End If
            Return m_GunShot2
        End Get
        Set(ByVal Value As Gunshot)
            m_GunShot2 = Value
        End Set
    End Property

    'Property to track how long this playfield has been running for, this is used to calculate bonus score
    Private m_GameStartedTickCount As Integer
    Public ReadOnly Property GameStartTickCount() As Integer
        Get
            Return m_GameStartedTickCount
        End Get
    End Property
    'This variable contains the score so far
    Private m_Score_GameScore As String
    Protected Sub SetScore(ByVal score As String)
        m_Score_GameScore = score
    End Sub

    Public ReadOnly Property Score() As String
        Get
            Return m_Score_GameScore
        End Get
    End Property

    Public Sub AddToScore(ByVal scoreToAdd As Integer)
        ' The score is kept as text, so it must hold a number here. For example "120" plus 30
        ' gives "150". CDbl throws InvalidCastException on any other text.
        m_Score_GameScore = CStr(CDbl(m_Score_GameScore) + scoreToAdd)
    End Sub

    'Private random number generator to be used by the playfield & any other characters whilst playing the game
    Private m_RandomNumberGenerator As Random
    Public ReadOnly Property RandomGenerator() As Random
        Get
            Return m_RandomNumberGenerator
        End Get
    End Property

#End Region

#Region " Methods "
    'Helper Method to change the current game state
    Protected Sub ChangeGameState(ByVal newGameState As GameState)
        ' Setting the same state again does nothing, so the event and the running total update
        ' happen once per change.
        If m_GameState = newGameState Then Exit Sub
        m_GameState = newGameState
        If m_GameState = GameState.levelFinishedSuccessfully Then
            ' The event is raised before Runningtotal is updated below, so handlers see the
            ' total without this level's hits.
            RaiseEvent GameStateChanged(GameUpdate.levelSuccesfullyCompleted)
            'Make sure we add the current hit number to the overall runningtotal
            Runningtotal += Me.No_Of_Hits
        End If
    End Sub
    'Properties to track width and size of the playfield area
    Private m_BitmapWidth As Integer
    Public ReadOnly Property PlayfieldWidth() As Integer  '<-- The current playfieldarea's width
        Get
            Return m_BitmapWidth
        End Get
    End Property

    Private m_BitmapHeight As Integer
    Public ReadOnly Property PlayfieldHeight() As Integer '<-- The current playfieldarea's height
        Get
            Return m_BitmapHeight
        End Get
    End Property

    'Method to render the current playfield, including all characters.
    Private m_BackgroundImage As Bitmap

    Private m_LastImageRendered As Bitmap

    Private m_TempTextDrawableObject As DrawablePlayFieldText
    Private m_ListOfDrawableObjects As New Collection

    Private m_lastTickCountRecorded As Integer
    Public ReadOnly Property GetLastTickCount() As Integer '<-- Holds last tickcount used to move characters, used by each character when asking thelast tickcount when absolute position is needed.
        Get
            Return m_lastTickCountRecorded
        End Get
    End Property

    Private m_nextUniqueKeyID As Integer
    Public Function RenderPlayField() As Bitmap
        ' Traps, clays and wind read this value through GetLastTickCount, so all movement
        ' timing advances only when a frame is rendered.
        m_lastTickCountRecorded = Environment.TickCount
        'First update the current score for the playfield
        Dim scoreText As String = Me.No_Of_Hits.ToString() & " Hits out of : " & Me.No_ClaysFired.ToString()
        If mygun.NoOfshotsLeft <= 0 Then
            scoreText &= vbLf & "Gun needs Reloading"
        End If
        m_Score_DisplayText.ShowText(scoreText)
        'First create bitmap to hold the playfield
        Dim gfxPlayField As Graphics
        'Create the playfield bitmap that the above Graphics will draw too.
        If m_LastImageRendered Is Nothing Then
            ' One bitmap is created as a copy of the background and redrawn every frame. The
            ' same instance is always returned, so callers must not dispose it.
            m_LastImageRendered = New Bitmap(m_BackgroundImage)
        End If
        'Update the Gfx holder object with the new bitmap
        gfxPlayField = Graphics.FromImage(m_LastImageRendered)
        'If the gamestate is complete then draw the scores etc. into the m_BitmapOfPlayfield.
        If CurrentGameState = GameState.levelFinishedSuccessfully Then
            ' In the finished state only the score screen is drawn, and drawable objects are
            ' not drawn.
            DrawScoresSoFar(gfxPlayField)
        Else
            'If the game state is still running then Draw the background,
            gfxPlayField.DrawImage(m_BackgroundImage, 0, 0)
            'then get the Playfield to draw the instrumentation that is required for the player to play
            DrawPlayerInstrumentation(gfxPlayField)
            'then loop around the collection of drawable objects, asking each to draw itself.
            For i As Integer = 1 To m_ListOfDrawableObjects.Count
                Dim objToDraw As DrawablePlayfieldObject = CType(m_ListOfDrawableObjects.Item(i), DrawablePlayfieldObject)
                objToDraw.DrawMe(gfxPlayField)
            Next
        End If

        gfxPlayField.Dispose()
        Return m_LastImageRendered
    End Function

    'Methord to draw the extra instrumentation text & that will be required for the user to play the game.
    Public Overridable Sub DrawPlayerInstrumentation(ByVal gfxDestination As Graphics)
        ' The wind gauge is a 100 by 6 outline whose centre is at x = 53.
        gfxDestination.DrawRectangle(g_whitePen, 2, 2, 100, 6)

        Dim eraseBrush As Brush
        Dim currentValue As Integer = WindSpeed.WindSpeed
        If WindSpeed.WindSpeed < 0 Then
            'This is negative so lets draw a filled in red
            currentValue = Math.Abs(currentValue)
            ' Width is |speed| + 20 with the default limits. Speed -5 gives a red bar 25 wide
            ' from x 28 to 53. Speed 3 gives a yellow bar 23 wide from x 53.
            currentValue = currentValue + (MaxWind + Math.Abs(Minwind))
            eraseBrush = g_redBrush
            gfxDestination.FillRectangle(eraseBrush, (53 - currentValue), 3, currentValue, 5)
        Else
            currentValue = Math.Abs(currentValue) '<-- Ensure the current value is is an absolute number so we dont get 
            currentValue = currentValue + (MaxWind + Math.Abs(Minwind))
            eraseBrush = g_yellowBrush
            gfxDestination.FillRectangle(eraseBrush, 53, 3, currentValue, 5)
        End If
        Dim textupdate As String = "Windspeed is now " & WindSpeed.WindSpeed
        ' Reuses the single temporary text object, so each frame replaces the wind text
        ' instead of adding another.
        AddTemporaryTextToDrawList(3, 8, textupdate, 200)
    End Sub
    Private Function DrawScoresSoFar(ByVal gfxDestination As Graphics)
        gfxDestination.DrawImage(g_m_ScoreBackground, 0, 0)
        ' The score background is drawn before this check, so it is drawn even when the text
        ' is skipped.
        If m_GameState <> PlayFieldManager.GameState.levelFinishedSuccessfully Then Exit Function

        Dim textdisplay As String

        ' Score begins with the per-level summary lines that GetNextLevel appended.
        textdisplay = Me.Score & "Level " & Me.CurrentLevelNo.ToString & " ::- " & Me.No_Of_Hits & " Direct Hits " & (No_Of_Clays_To_Fire - Me.No_Of_Hits) & " Misses Out of " & Me.No_Of_Clays_To_Fire
        textdisplay &= vbLf & "Total Clay Hits  " & Runningtotal.ToString
        If Me.LastRound Then
            textdisplay &= vbLf & "Congratulations" & vbLf & "you have completed Clay Pigeon Shoot" & vbLf & "Click on Ok button To Restart" & vbLf
            textdisplay &= vbLf & "Trial Version only " & vbLf & " Please purchase Full Version"
            textdisplay &= vbLf & vbLf & CurrentKeyCode
        End If
        ' The text starts one eighth of the way across and down the playfield.
        gfxDestination.DrawString(textdisplay, g_smallTextFont, g_yellowBrush, CSng(PlayfieldWidth / 8), CSng(PlayfieldHeight / 8))

    End Function

    Public Sub AddTemporaryTextToDrawList(ByVal x As Integer, ByVal y As Integer, ByVal textToDraw As String, ByVal durration As Integer)
        ' Only one temporary text object exists. Later calls move it and change its text
        ' rather than creating a new one.
        If m_TempTextDrawableObject Is Nothing Then
            m_TempTextDrawableObject = New DrawablePlayFieldText(x, y, textToDraw, Me)
            m_TempTextDrawableObject.AddTextToPlayfieldDrawList()
        Else
            'Move this 
            m_TempTextDrawableObject.X = x
            m_TempTextDrawableObject.Y = y
        End If
        m_TempTextDrawableObject.ShowText(textToDraw, durration)
    End Sub

    Public Function addObjectToDrawList(ByVal drawableObject As DrawablePlayfieldObject) As String

        ' The counter keeps keys unique, because Collection.Add throws on a duplicate key.
        Dim KeyID As String = "Key-" & Me.m_nextUniqueKeyID
        Me.m_nextUniqueKeyID += 1
        m_ListOfDrawableObjects.Add(drawableObject, KeyID)
        Return KeyID
    End Function
    Public Sub removeObjectFromDrawList(ByVal keyName As String)
        Try
            ' An empty key is ignored, and errors for missing keys are swallowed, so removing
            ' the same key twice does nothing.
            If keyName <> "" Then m_ListOfDrawableObjects.Remove(keyName)
        Catch ex As Exception

        End Try
    End Sub
    Public Function GetClayPigeonDrawingObjectFromList(ByVal Keyname As String) As ClsClayPigeon
        Dim objFound As ClsClayPigeon
        Try
            ' Collection.Item throws for an unknown key, so this returns Nothing instead.
            ' Callers that loop over m_ColClays use the result without a check, so every key
            ' in m_ColClays must still be in the draw list.
            objFound = CType(Me.m_ListOfDrawableObjects.Item(Keyname), ClsClayPigeon)
        Catch ex As Exception
            objFound = Nothing
        End Try
        Return objFound
    End Function
#End Region

#Region " Constructors"
    Public m_ColClays As New Collection
    Public Sub New(ByVal background As Image)
        InitializePlayfield(background)
        ' The protected constructor does not run this, so derived levels keep the collection
        ' from the field initializer.
        m_ColClays = New Collection
    End Sub
    Protected Sub New()
        ' NOP
    End Sub
    Protected Sub InitializePlayfield(ByVal background As Image)
        ' The background must be a Bitmap, because RenderPlayField copies it and draws it
        ' every frame.
        m_BackgroundImage = CType(background, Bitmap)
        m_BitmapWidth = background.Width
        m_BitmapHeight = background.Height
        m_RandomNumberGenerator = New Random()
        m_lastTickCountRecorded = Environment.TickCount()
        ' Wind picks a new speed every 1500 ms between Minwind and MaxWind.
        WindSpeed = New Wind(Minwind, MaxWind, Me, 1500)
        m_Score_DisplayText = New DrawablePlayFieldText(115, 0, "", Me)
        ' The score text is created before mygun exists, so RenderPlayField must not run until
        ' a derived class has created the gun.
        m_Score_DisplayText.AddTextToPlayfieldDrawList()
        m_GameStartedTickCount = Environment.TickCount()
        m_UserConfig = New ClsUserConfig(Me)
        m_UserConfig.GetUserSettings()
        ' The field is set directly because the property setter can switch off the traps, and
        ' those are created only after this method returns.
        m_No_Fired = 0
        No_Of_Hits = 0
    End Sub
#End Region

#Region " Shared Terms "
    Public m_UserConfig As ClsUserConfig
    Public BorisTheMenacingBird1 As BorisTheMenacingBird
    Private m_clay As ClsClayPigeon
    Public m_GunShot1 As Gunshot
    Dim MaxWind As Integer = 10
    Dim Minwind As Integer = -10


    Private Sub Trap1_Fire(ByVal clay As ClsClayPigeon) Handles Trap1.Fire
        m_clay = clay
        ' The draw list key is stored in the clay. m_ColClays holds that same key as both
        ' value and key, and uses it to look the clay up again.
        m_clay.IndexInDrawableObjectsColl = addObjectToDrawList(m_clay) '<-- Stores a clay's position in the Drawable objects collection so that we can find it later when we need to remove it using its keyname in this property in the clay being fired.
        Me.m_ColClays.Add(m_clay.IndexInDrawableObjectsColl, m_clay.IndexInDrawableObjectsColl.ToString, , )
        ' Goes through the property so the traps stop once the target count is reached.
        No_ClaysFired += 1
    End Sub
    Private Sub Trap2_Fire(ByVal clay As ClsClayPigeon) Handles Trap2.Fire
        m_clay = clay
        m_clay.IndexInDrawableObjectsColl = addObjectToDrawList(m_clay)
        Me.m_ColClays.Add(m_clay.IndexInDrawableObjectsColl, m_clay.IndexInDrawableObjectsColl.ToString, , )
        No_ClaysFired += 1
    End Sub
    Private Sub Trap3_Fire(ByVal clay As ClsClayPigeon) Handles Trap3.Fire
        Me.m_clay = clay
        m_clay.IndexInDrawableObjectsColl = addObjectToDrawList(m_clay)
        Me.m_ColClays.Add(m_clay.IndexInDrawableObjectsColl, m_clay.IndexInDrawableObjectsColl.ToString, , )
        No_ClaysFired += 1
    End Sub

    Private Sub CheckForHittingClays()
        Dim tempRectangle As Rectangle
        'Check for collision of gunshot Against all the trap fired Clays
        For i As Integer = 1 To Me.m_ColClays.Count
            'Loop throug this collection of clays, check for a collision with the gunshot
            Dim clay As ClsClayPigeon = GetClayPigeonDrawingObjectFromList(CStr(Me.m_ColClays.Item(i)))
            If clay.Dead = False And clay.OutofBounds = False Then
                ' Only a live clay still on the field is tested; a hit marks it dead.
                clay.Dead = Gunshot1.DetectCollision(clay, tempRectangle)
            End If
        Next

        'Check for collision of the bird Against the gunshot
        If Not Me.BorisTheMenacingBird1.Dead Then Me.BorisTheMenacingBird1.Dead = Me.BorisTheMenacingBird1.DetectCollision(mygun.Gunshot, tempRectangle)
        ' The shot is marked spent and its detection switched off once every clay and the bird
        ' have been tested against it.
        Gunshot1.spentshot = True
        Gunshot1.CollisionDetectionEnabled = False
    End Sub
#End Region

    ''' <summary>
    ''' Gunshot1 must already be assigned when the gun fires, because the check uses it without
    ''' testing for Nothing.
    ''' </summary>
    Private Sub mygun_Gunfired() Handles mygun.Gunfired
        CheckForHittingClays()
    End Sub
End Class
