Imports System.Drawing
Imports System.Drawing.Imaging
''' <summary>
''' Third level: three traps, the third built disabled, plus the gun and Boris. Completing it hands
''' over to Playfield_Level4.
''' </summary>
Public Class Playfield_Level3
    Inherits PlayFieldManager

    Private m_BitmapOfPlayfield As Bitmap

    Const SCORE_MAXIMUM_BONUS As Integer = 4000
    Const SCORE_MINUMUM_BONUS As Integer = 0
    Const SCORE_TIME_TO_COMPLETE_BOARD_WITH_BOUNUS As Integer = 120000

    Public Overrides Function GetNextLevel() As PlayFieldManager

        Dim strtemp As String

        ' Misses are clays to fire minus hits, so 20 to fire with 14 hits gives "14 Direct Hits 6
        ' Misses Out of 20".
        strtemp = "Level " & CurrentLevelNo.ToString() & "  ::- " & No_Of_Hits & " Direct Hits " & (No_Of_Clays_To_Fire - No_Of_Hits) & " Misses Out of " & No_Of_Clays_To_Fire & vbLf

        ' The new line is appended to the existing text, so the summary keeps one line for every
        ' level played.
        SetScore(Score & strtemp)
        ' The constructor adds one to the number it is given, so passing this level's number
        ' yields level 4.
        Return New Playfield_Level4(CurrentLevelNo, Score)
    End Function

    Public Overrides Function RestartLevel() As PlayFieldManager
        Return New Playfield_Level3(CurrentLevelNo - 1, Score)
    End Function

    ''THIS BEHAVES DIFFERENTLY FOR EACH LEVEL, HANCE THE REASON
    ''TO OVVERIDE THE MOTHER CLASS DEFAULT ACTION
    Protected Overrides Sub UpdateBonusScoreValue()
        ''IF GAME IS RUNNING 
        If (m_GameState = PlayFieldManager.GameState.levelRunning) Then

            Dim BonusValue As Double
            ''FRACTION OF THE 120000 MILLISECONDS (2 MINUTES) ALREADY TAKEN, CAPPED AT 1
            BonusValue = (System.Math.Abs(GetLastTickCount - GameStartTickCount)) / SCORE_TIME_TO_COMPLETE_BOARD_WITH_BOUNUS
            If BonusValue > 1 Then BonusValue = 1
            m_Score_CurrentBonus = CInt(SCORE_MAXIMUM_BONUS - (SCORE_MAXIMUM_BONUS - SCORE_MINUMUM_BONUS) * BonusValue)
        End If
    End Sub

    Public Sub New(ByVal LastLevelNo As Integer, Optional ByVal score As String = "")

        MyBase.New()

        ' This must be set before InitializePlayfieldBitmap, which picks the background file by
        ' this number.
        CurrentLevelNo = LastLevelNo + 1

        InitializePlayfieldBitmap()  ''THIS COMES FROM GLOBAL FUNCTIONS THAT DEFINE IMAGES
        InitializePlayfield(m_BitmapOfPlayfield)
        InitializeComputerControledCharacters()
        InitializeGamePlayersCharacter()

        SetScore(score)

    End Sub

    Public Overrides Sub MoveCharactersOnPlayfield()

        ''MOVE EACH OF THE TRAPS AROUND THEIR DEFINED AREA
        Trap1.TrapTick(GetLastTickCount)
        Trap2.TrapTick(GetLastTickCount)
        Trap3.TrapTick(GetLastTickCount)

        ''NOW THAT WE HAVE MOVED ANY TRAP ALL THE BIRDS THAT ARE SITING ON IT,
        ''WE CAN NOW MOVE ALL THE CONTROLED DrawingObjects 
        If m_ColClays.Count > 0 Then
            ' Indices run from 1 to Count. Each entry is a key string that is resolved to its clay
            ' on the next line.
            For clayIndex As Integer = 1 To m_ColClays.Count

                Dim clayTemp As ClsClayPigeon
                clayTemp = GetClayPigeonDrawingObjectFromList(CType(m_ColClays(clayIndex), String))

                ''IF NOT DEATH OR IF MOVING OF OBJECT IS REQURED 
                ''TO SHOW IT DYING OR MOVING AWAY FROM GUN
                If Not (clayTemp.Dead And clayTemp.TimeDead > 5) Or clayTemp.OutofBounds Then
                    ' A clay keeps moving until it has been dead for more than 5. An out-of-bounds
                    ' clay always moves.
                    clayTemp.MoveMe()
                End If
            Next
        End If

        BorisTheMenacingBird1.MoveMe()

        ''FOR GAME INTERACTIVITY MOVE IT ALWAYS
        WindSpeed.MoveMe()

    End Sub

    Private Sub LevelCompletedSuccessfully()
        ''LEVEL COMPLETED, INFORM CALLING PROJECT AND CHANGE
        '' TO NEXT LEVEL
        ChangeGameState(PlayFieldManager.GameState.levelFinishedSuccessfully)
    End Sub


    ''AS I COMPLETE EACH LEVEL I WILL JUST CREATE A NEW ONE AS MOST COULD BE DIFERENT FROM THE LAST
    Protected Overrides Sub InitializeGamePlayersCharacter()

        mygun = New ClssGun(155, 250, Me, 2)
        addObjectToDrawList(mygun)   ''ADD TO GLOBAL DRAW ORDER LIST

        ' Fired and hit counts start from zero for this level.
        No_ClaysFired = 0
        No_Of_Hits = 0

    End Sub


    Private Sub InitializeComputerControledCharacters()

        ''ADD THE BORIS CONTROL OBJECT, NOTE that BORIS IS A SINGLE OBJECT 
        BorisTheMenacingBird1 = New BorisTheMenacingBird(60, 40, Me)
        addObjectToDrawList(BorisTheMenacingBird1)

        ' Point is a structure, so reusing pt for the next trap leaves the traps already built
        ' where they were.
        Dim pt As Point
        pt = New Point

        pt.X = 0
        pt.Y = 145
        Trap1 = New ClsTrap(pt, 4000, 10, 15, True, Me, True)
        Trap1.TrapEnabled = True

        pt.X = 215
        pt.Y = 160
        Trap2 = New ClsTrap(pt, 3500, 6, 13, True, Me, False)
        Trap2.TrapEnabled = True

        pt.X = 75
        pt.Y = 275
        ' Trap3 is built even though it is disabled, because every tick calls TrapTick on all
        ' three traps.
        Trap3 = New ClsTrap(pt, 1000, 4, 3, True, Me, False)
        Trap3.TrapEnabled = False


    End Sub


    Private Sub InitializePlayfieldBitmap()
        m_BitmapOfPlayfield = Get_Background(CurrentLevelNo)

        Dim g As Graphics = Graphics.FromImage(m_BitmapOfPlayfield)
        Dim br As Brush = New SolidBrush(Color.Gray)

        g.Dispose()
        br.Dispose()
    End Sub

    Private Sub Playfield_Level3_GameStateChanged(ByVal gameUpdateMessage As PlayFieldManager.GameUpdate) Handles Me.GameStateChanged

        ' This runs on every state change, so the hits are added once per change.
        Runningtotal = Runningtotal + No_Of_Hits

    End Sub
End Class
