' Builds and runs level four of the clay shoot on top of PlayFieldManager. The constructor loads
' this level's background, passes it to the base initialiser, and then creates the bird, three
' traps and the gun. Each of these is registered in the base draw list so that RenderPlayField can
' draw it. Every frame, MoveCharactersOnPlayfield ticks the traps and moves the clays, the bird
' and the wind. When the level completes, the base GameStateChanged event fires, and GetNextLevel
' carries the accumulated score text forward into a new Playfield_Level5.
Imports System
Imports System.Drawing

Public Class Playfield_Level4
    Inherits PlayFieldManager
#Region " Shared Terms "

    Private m_BitmapOfPlayfield As Bitmap
    Private Const SCORE_MAXIMUM_BONUS As Integer = 4000
    Private Const SCORE_MINUMUM_BONUS As Integer = 0
    ''' <summary>
    ''' Bonus window in milliseconds, set against differences of Environment.TickCount, so 120000 is
    ''' two minutes.
    ''' </summary>
    Private Const SCORE_TIME_TO_COMPLETE_BOARD_WITH_BOUNUS As Integer = 120000


#End Region

#Region " Inherited functions from Abstract base class "

    Public Overrides Function GetNextLevel() As PlayFieldManager
        'Need to LeveLNumber to work out what level to create :-P
        Dim tempString As String = "Level " & Me.CurrentLevelNo.ToString & "  ::- " & Me.No_Of_Hits & " Direct Hits " & (No_Of_Clays_To_Fire - Me.No_Of_Hits) & " Misses Out of " & Me.No_Of_Clays_To_Fire & vbLf
        ' Appends a summary line for this level to the running score text, so the next level
        ' inherits the history of every earlier level.
        Me.SetScore(Me.Score & tempString)
        Return New Playfield_Level5(Me.CurrentLevelNo, Me.Score)
    End Function

    Public Overrides Function RestartLevel() As PlayFieldManager
        ' Passing CurrentLevelNo - 1 lets the constructor's +1 rebuild the same level number,
        ' while the score text is kept unchanged.
        Return New Playfield_Level4(Me.CurrentLevelNo - 1, Me.Score)
    End Function

    Protected Overrides Sub UpdateBonusScoreValue()
        If Me.m_GameState = GameState.levelRunning Then
            'Work out the current time since the game started & then make the bonus change the longer the game runs for
            Dim percentageResult As Double = Math.Abs(Me.GetLastTickCount - Me.GameStartTickCount) / SCORE_TIME_TO_COMPLETE_BOARD_WITH_BOUNUS
            If percentageResult > 1 Then percentageResult = 1
            Me.m_Score_CurrentBonus = CInt(SCORE_MAXIMUM_BONUS - (SCORE_MAXIMUM_BONUS - SCORE_MINUMUM_BONUS) * percentageResult)
        End If
    End Sub

    Public Sub New(ByVal LastLevelNo As Integer, Optional ByVal score As String = "0")
        ' Set first, because InitializePlayfieldBitmap chooses the background by CurrentLevelNo.
        Me.CurrentLevelNo = LastLevelNo + 1
        InitializePlayfieldBitmap()
        ' The base initialiser sets the size, random generator, wind and score text before any
        ' character is created with Me.
        MyBase.InitializePlayfield(m_BitmapOfPlayfield)
        InitializeComputerControledCharacters()
        Me.InitializeGamePlayersCharacter()
        MyBase.SetScore(score)
    End Sub


    Public Overrides Sub MoveCharactersOnPlayfield()
        Me.Trap1.TrapTick(Me.GetLastTickCount)
        Me.Trap2.TrapTick(Me.GetLastTickCount)
        Me.Trap3.TrapTick(Me.GetLastTickCount)
        ' m_ColClays holds only draw-list keys, so each clay object is looked up by key.
        If Me.m_ColClays.Count > 0 Then
            For i As Integer = 1 To Me.m_ColClays.Count
                Dim clay As ClsClayPigeon = GetClayPigeonDrawingObjectFromList(CStr(Me.m_ColClays.Item(i)))
                ' Not binds tighter than Or, so a clay stops moving only when it is dead with
                ' TimeDead above 5 and is still in bounds.
                If Not (clay.Dead And clay.TimeDead > 5) Or clay.OutofBounds Then clay.MoveMe()
            Next
        End If

        Me.BorisTheMenacingBird1.MoveMe()
        Me.WindSpeed.MoveMe()
    End Sub

    Private Sub LevelCompletedSuccessfully()
        Me.ChangeGameState(GameState.levelFinishedSuccessfully)
    End Sub


    Protected Overrides Sub InitializeGamePlayersCharacter()
        MyBase.mygun = New ClssGun(155, 250, Me, 2)
        Me.addObjectToDrawList(MyBase.mygun)
        ' Runs after the traps exist, because the No_ClaysFired setter disables all three traps
        ' when the count equals No_Of_Clays_To_Fire.
        Me.No_ClaysFired = 0
        Me.No_Of_Hits = 0
    End Sub

    Private Sub InitializeComputerControledCharacters()
        Me.BorisTheMenacingBird1 = New BorisTheMenacingBird(60, 50, Me)
        Me.addObjectToDrawList(Me.BorisTheMenacingBird1)
        Dim trapPoint As Point = New Point
        'Create the Drawabletrap object for the Bird
        trapPoint.X = 0
        trapPoint.Y = 150
        Me.Trap1 = New ClsTrap(trapPoint, 4000, 12, 13, True, Me, True)
        Me.Trap1.TrapEnabled = True
        trapPoint.X = 205
        trapPoint.Y = 166
        Me.Trap2 = New ClsTrap(trapPoint, 3500, 16, 13, True, Me, False)
        Me.Trap2.TrapEnabled = True
        trapPoint.X = 106
        trapPoint.Y = 141
        Me.Trap3 = New ClsTrap(trapPoint, 5000, 20, 18, True, Me, False)
        ' Trap3 starts disabled, so only Trap1 and Trap2 fire clays on this level.
        Me.Trap3.TrapEnabled = False
    End Sub

    Private Sub InitializePlayfieldBitmap()
        ' The background is picked from the level number, so this must run after CurrentLevelNo is
        ' set.
        m_BitmapOfPlayfield = Get_Background(CurrentLevelNo)
        Dim gfxDestination As Graphics = Graphics.FromImage(m_BitmapOfPlayfield)
        Dim myTextSolidBrush As Brush
        myTextSolidBrush = New SolidBrush(Color.Gray)
        gfxDestination.Dispose()
        myTextSolidBrush.Dispose()
    End Sub

    Private Sub Playfield_Level4_GameStateChanged(ByVal gameUpdateMessage As PlayFieldManager.GameUpdate) Handles MyBase.GameStateChanged
        ' Adds this level's hits to the shared Runningtotal each time the base raises
        ' GameStateChanged, which happens on levelFinishedSuccessfully.
        Runningtotal = Runningtotal + Me.No_Of_Hits
    End Sub

#End Region

End Class
