' Builds and runs level five of the clay shoot as a PlayFieldManager subclass. Its construction
' order matches level four: background first, then the base initialiser, then the bird, the traps
' and the gun, each added to the shared draw list. Here all three traps start enabled, and the
' score text is recoloured yellow. The per-frame MoveCharactersOnPlayfield uses the tick count
' recorded by the base RenderPlayField. GetNextLevel appends this level's summary to the score
' text and constructs another Playfield_Level5 one level number higher.
Imports System
Imports System.Drawing

Public Class Playfield_Level5
    Inherits PlayFieldManager
#Region " Shared Terms "

    Private m_BitmapOfPlayfield As Bitmap
    Private Const SCORE_MAXIMUM_BONUS As Integer = 4000
    Private Const SCORE_MINUMUM_BONUS As Integer = 0
    ''' <summary>
    ''' Milliseconds over which the bonus falls from its maximum to its minimum.
    ''' </summary>
    Private Const SCORE_TIME_TO_COMPLETE_BOARD_WITH_BOUNUS As Integer = 120000


#End Region

#Region " Inherited functions from Abstract base class "

    Public Overrides Function GetNextLevel() As PlayFieldManager
        'Need to LeveLNumber to work out what level to create :-P
        Dim tempString As String = "Level " & Me.CurrentLevelNo.ToString & "  ::- " & Me.No_Of_Hits & " Direct Hits " & (No_Of_Clays_To_Fire - Me.No_Of_Hits) & " Misses Out of " & Me.No_Of_Clays_To_Fire & vbLf
        Me.SetScore(Me.Score & tempString)
        ' The constructor adds 1 to the number passed in, so the returned playfield is numbered
        ' one above this one.
        Return New Playfield_Level5(Me.CurrentLevelNo, Me.Score)
    End Function

    Public Overrides Function RestartLevel() As PlayFieldManager
        ' CurrentLevelNo - 1 plus the constructor's +1 recreates the current level number with the
        ' same score text.
        Return New Playfield_Level5(Me.CurrentLevelNo - 1, Me.Score)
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
        ' Must precede InitializePlayfieldBitmap, which loads the background for CurrentLevelNo.
        Me.CurrentLevelNo = LastLevelNo + 1
        InitializePlayfieldBitmap()
        MyBase.InitializePlayfield(m_BitmapOfPlayfield)
        InitializeComputerControledCharacters()
        Me.InitializeGamePlayersCharacter()
        ' Must come after InitializePlayfield, because the TextColour setter also recolours the
        ' score text object that the base creates there.
        Me.TextColour = DrawablePlayFieldText.Textcolours.YellowPen
        MyBase.SetScore(score)
    End Sub


    Public Overrides Sub MoveCharactersOnPlayfield()
        Me.Trap1.TrapTick(Me.GetLastTickCount)
        Me.Trap2.TrapTick(Me.GetLastTickCount)
        Me.Trap3.TrapTick(Me.GetLastTickCount)
        If Me.m_ColClays.Count > 0 Then
            For i As Integer = 1 To Me.m_ColClays.Count
                Dim clay As ClsClayPigeon = GetClayPigeonDrawingObjectFromList(CStr(Me.m_ColClays.Item(i)))
                ' Parsed as (Not (Dead And TimeDead > 5)) Or OutofBounds, so live clays, freshly
                ' hit clays and out-of-bounds clays all keep moving.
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
        ' Safe only once the traps exist: the setter turns all three traps off whenever this count
        ' reaches No_Of_Clays_To_Fire.
        Me.No_ClaysFired = 0
        Me.No_Of_Hits = 0
    End Sub

    Private Sub InitializeComputerControledCharacters()
        Me.BorisTheMenacingBird1 = New BorisTheMenacingBird(60, 50, Me)
        Me.addObjectToDrawList(Me.BorisTheMenacingBird1)
        Dim trapPoint As Point
        'Create the Drawabletrap object for the Bird
        trapPoint = New Point
        trapPoint.X = 0
        trapPoint.Y = 140
        Me.Trap1 = New ClsTrap(trapPoint, 4000, 12, 17, True, Me, True)
        Me.Trap1.TrapEnabled = True
        trapPoint.X = 205
        trapPoint.Y = 166
        Me.Trap2 = New ClsTrap(trapPoint, 3500, 16, 13, True, Me, False)
        Me.Trap2.TrapEnabled = True
        trapPoint.X = 96
        trapPoint.Y = 131
        Me.Trap3 = New ClsTrap(trapPoint, 5000, 20, 18, True, Me, False)
        ' Unlike level four, Trap3 is enabled, so three traps fire from the start.
        Me.Trap3.TrapEnabled = True
    End Sub

    Private Sub InitializePlayfieldBitmap()
        m_BitmapOfPlayfield = Get_Background(CurrentLevelNo)
        Dim gfxDestination As Graphics = Graphics.FromImage(m_BitmapOfPlayfield)
        Dim myTextSolidBrush As Brush
        myTextSolidBrush = New SolidBrush(Color.Gray)
        gfxDestination.Dispose()
        myTextSolidBrush.Dispose()
    End Sub

    Private Sub Playfield_Level5_GameStateChanged(ByVal gameUpdateMessage As PlayFieldManager.GameUpdate) Handles MyBase.GameStateChanged
        ' Runs on every GameStateChanged raised by the base, adding this level's hits to
        ' Runningtotal.
        Runningtotal = Runningtotal + Me.No_Of_Hits
    End Sub

#End Region

End Class
