Imports System.IO
Public Class ClsHighScore

    Private pmyKeys() As Integer
    Private pmyValues() As String
    Private myComparer As System.Collections.IComparer
    Private Ppath As String
    'High Score Class.
    'Responsible for loading and saving game high scores.
    'Helper functions are provided for adding high scores and converting to a string format ready for display

    Public Class myReverserClass
        Implements System.Collections.IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                        Implements System.Collections.IComparer.Compare
            Return New _
                System.Collections.CaseInsensitiveComparer().Compare(y, x)
        End Function 'IComparer.Compare

    End Class
    Public Property myKeys() As Integer()
        Get
            If IsNothing(myKeys) Then
                ReDim myKeys(0)
            End If
            myKeys = pmyKeys
        End Get
        Set(ByVal Value As Integer())
            pmyKeys = Value
        End Set
    End Property
    Public Property MyValues() As String()
        Get
            If IsNothing(pmyValues) Then
                ReDim pmyValues(0)
            End If
            MyValues = pmyValues
        End Get

        Set(ByVal Value As String())
            pmyValues = Value
        End Set
    End Property
    Public ReadOnly Property LowestHighScore() As Integer

        Get
            If IsNothing(myKeys) Then
                LowestHighScore = 0
            ElseIf (myKeys.GetUpperBound(0) > 0) Then
                LowestHighScore = myKeys(myKeys.GetUpperBound(0))
            Else
                LowestHighScore = 0
            End If
        End Get
    End Property
    Public ReadOnly Property NoOfHighScores() As Integer
        Get
            NoOfHighScores = myKeys.GetUpperBound(0)
        End Get
    End Property
    Public Function SaveHighScores()
        Call WriteTextFile(ConvertArrayToString(","))
    End Function
    Private Function GetHighScoresFromFile() As String
        Dim BufferString As String
        Dim KeyArrayIndexCounter As Integer


        Try
            BufferString = ReadTextFile()

            Select Case BufferString
                Case ""
                Case Else
                    MyValues = BufferString.Split(",")
                    'Limit to top 10 maybe a game setting?
                    If MyValues.GetUpperBound(0) > 10 Then
                        ReDim Preserve MyValues(9)
                    End If

            End Select
            'Resize The myKeys Array
            ReDim Preserve myKeys(MyValues.GetUpperBound(0))

            For KeyArrayIndexCounter = 0 To MyValues.Length - 1
                'Strip the Array to get Number Value of highscore
                'strip the array into bufferstring
                BufferString = MyValues.GetValue(KeyArrayIndexCounter)
                If Len(BufferString) > Len("123456789abcdef:: ") Then
                    myKeys(KeyArrayIndexCounter) = _
                        Convert.ToInt32((Mid(BufferString, _
                                            Len("123456789abcdef:: ") + _
                                            1)))
                End If
            Next
            BufferString = ConvertArrayToString(vbLf)
            Return BufferString
        Catch ex As Exception
            BufferString = ""

        End Try
        Return BufferString
    End Function
    Public Function GetHighScores() As String
        Return ConvertArrayToString(vbLf)
    End Function
    Private Function ConvertArrayToString(ByVal Seperator As Object) As String
        Dim KeyArrayIndexCounter As Integer
        Dim FormattedString As String
        For KeyArrayIndexCounter = 0 To MyValues.GetUpperBound(0)
            If KeyArrayIndexCounter = MyValues.GetUpperBound(0) Then
                FormattedString = FormattedString + MyValues(KeyArrayIndexCounter)
            Else
                FormattedString = FormattedString + MyValues(KeyArrayIndexCounter) & Seperator
            End If
            '***Ugly but effective limit to the number of High score displayed and saved
            'this is only here as others wanted to see how many high scores can be saved. 
            'Called Version when recomending a feature be disabled as a possibility for a game :-)
            If KeyArrayIndexCounter = 11 Then
                Exit For
            End If
        Next
        ConvertArrayToString = FormattedString
    End Function
    Public Function InsertNewHighScore(ByVal Name As String, ByVal Value As Integer)
        'To keep the array formatted correctly name must be exactly 15 chars long
        'includes the name and spaces and value seperator just to spice it up
        If Len(Name) > 15 Then
            Name = Mid(Name, 1, 15)
        End If
        If Len(Name) < 15 Then
            Name = Name.PadRight(15)
        End If
        Name = Name + "::      " + Value.ToString

        Call InsertInList(Name, Value)

        Call SaveHighScores()

    End Function
    Private Function InsertInList(ByVal pitem As String, ByVal key As Integer)
        Dim Added As Boolean = False, i As Integer
        Dim NewValue, BufferValue As String
        Dim NewKey, BufferKey As Integer
        If IsNothing(MyValues) Then
            ReDim Preserve MyValues(0)
            ReDim Preserve myKeys(0)
        Else
            ReDim Preserve MyValues(MyValues.GetUpperBound(0) + 1)
            ReDim Preserve myKeys(myKeys.GetUpperBound(0) + 1)
        End If

        For i = 0 To myKeys.GetUpperBound(0)
            If (key > myKeys(i)) And (Added = False) Then
                Added = True
                NewValue = pitem
                NewKey = key
            End If

            If Added Then
                BufferValue = MyValues(i)
                BufferKey = myKeys(i)
                MyValues(i) = NewValue
                myKeys(i) = NewKey
                NewKey = BufferKey
                NewValue = BufferValue
            End If
        Next

    End Function
    Private Function ReadTextFile() As String
        Dim Strm As StreamReader
        Dim Buff As String
        Try
            ' Opens a StreamReader to read from the file
            Strm = New StreamReader(Ppath)
            Buff = Strm.ReadToEnd()
            Strm.Close() 'Close to unlock
            Strm = Nothing

        Catch ex As FileNotFoundException 'Create the file when it is not found
            WriteTextFile("")

        Catch exGeneral As Exception 'This line is Neccasey to prevent a crash when the file cannot be read

        End Try
        ReadTextFile = Buff
    End Function
    Private Sub WriteTextFile(ByVal value As String)
        Dim Strmwriter As StreamWriter
        Try


            Strmwriter = New StreamWriter(Ppath)
            Strmwriter.Write(value)
            Strmwriter.Close() 'Close to unlock

        Catch exGeneral As Exception 'This line is Neccasey to prevent a crash when the file cannot be written

        End Try
        Strmwriter = Nothing

    End Sub
    Public Sub New()
        Ppath = GlobalFunctions.Path + "\highscores.txt"
        myComparer = New myReverserClass()
        GetHighScoresFromFile()
    End Sub
End Class 'ClsHighScores
