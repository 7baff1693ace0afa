Imports System.Drawing
Imports System.Drawing.Imaging
''' <summary>
''' Second level: only Trap1 is enabled and 20 clays are to be fired. Completing it leads to
''' Playfield_Level3.
''' </summary>
Public Class Playfield_Level2
    Inherits Playfieldmanager

    Private m_BitmapOfPlayfield As Bitmap

    Const SCORE_MAXIMUM_BONUS As Integer = 4000
    Const SCORE_MINUMUM_BONUS As Integer = 0
    Const SCORE_TIME_TO_COMPLETE_BOARD_WITH_BOUNUS As Integer = 120000

    Public Overrides Function GetNextLevel() As PlayFieldManager

        Dim strtemp As String

        ' Misses are counted as clays to fire minus hits. With 20 to fire and 17 hits, the line
        ' ends "3 Misses Out of 20".
        strtemp = "Level " & CurrentLevelNo.ToString() & "  ::- " & No_Of_Hits & " Direct Hits " & (No_Of_Clays_To_Fire - No_Of_Hits) & " Misses Out of " & No_Of_Clays_To_Fire & vbLf

        SetScore(Score & strtemp)
        ' CurrentLevelNo is passed as the last level number, so the next board becomes this number
        ' plus one.
        Return New Playfield_Level3(CurrentLevelNo, Score)
    End Function

    Public Overrides Function RestartLevel() As PlayFieldManager
        Return New Playfield_Level2(CurrentLevelNo - 1, Score)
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

        ' This is set before the bitmap is loaded, since Get_Background chooses the file from it.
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
            ' Indices run from 1 to Count. The entries are key strings, not the clays themselves.
            For clayIndex As Integer = 1 To m_ColClays.Count

                Dim clayTemp As ClsClayPigeon
                clayTemp = GetClayPigeonDrawingObjectFromList(CType(m_ColClays(clayIndex), String))

                ''IF NOT DEATH OR IF MOVING OF OBJECT IS REQURED 
                ''TO SHOW IT DYING OR MOVING AWAY FROM GUN
                If Not (clayTemp.Dead And clayTemp.TimeDead > 5) Or clayTemp.OutofBounds Then
                    ' Not binds tighter than Or. An out-of-bounds clay always moves; any other
                    ' clay stops once it has been dead for more than 5.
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

    End Sub


    Private Sub InitializeComputerControledCharacters()

        ''ADD THE BORIS CONTROL OBJECT, NOTE that BORIS IS A SINGLE OBJECT 
        BorisTheMenacingBird1 = New BorisTheMenacingBird(60, 60, Me)
        addObjectToDrawList(BorisTheMenacingBird1)

        Dim pt As Point
        pt = New Point

        pt.X = 0
        pt.Y = 150
        Trap1 = New ClsTrap(pt, 4000, 26, 15, True, Me, True)
        Trap1.TrapEnabled = True

        pt.X = 250
        pt.Y = 250
        Trap2 = New ClsTrap(pt, 2000, 24, 3, True, Me, False)
        ' Trap2 and Trap3 are disabled but must still exist, since MoveCharactersOnPlayfield ticks
        ' all three.
        Trap2.TrapEnabled = False
        pt.X = 75
        pt.Y = 275
        Trap3 = New ClsTrap(pt, 1000, 4, 23, True, Me, False)
        Trap3.TrapEnabled = False

        ' GetNextLevel uses this total to work out misses as 20 minus hits.
        No_Of_Clays_To_Fire = 20
    End Sub


    Private Sub InitializePlayfieldBitmap()
        m_BitmapOfPlayfield = Get_Background(CurrentLevelNo)

        Dim g As Graphics = Graphics.FromImage(m_BitmapOfPlayfield)
        Dim br As Brush = New SolidBrush(Color.Gray)

        g.Dispose()
        br.Dispose()
    End Sub

    Private Sub Playfield_Level2_GameStateChanged(ByVal gameUpdateMessage As PlayFieldManager.GameUpdate) Handles Me.GameStateChanged

        ' Runningtotal is module-wide, so this level's hits are added to it on every state change.
        Runningtotal = Runningtotal + No_Of_Hits

    End Sub
End Class
