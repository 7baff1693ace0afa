Imports System.IO
Public Class ClsGetRegCode
    Private ppath As String
    Public Function SetKeycode(ByVal code As String) As Boolean
        Call WriteTextFile(ppath, code)

    End Function
    Public Function ValidateKeycode() As Boolean
        Dim GetCodeFromFile As String, BufferString As String, IntBufferString As Int16
        Dim ObjClsDynamicReg As clsDynamicReg
        Dim strOwner As String
        Dim OwnerObj As ClsOwnerData
        ValidateKeycode = False
        '*******************************
        ' check File exist if
        '   check For TrailKey
        '*******************************

        If IsNothing(OwnerObj) Then OwnerObj = New ClsOwnerData
        strOwner = OwnerObj.GetOwnerInfo
        If IsNothing(ObjClsDynamicReg) Then ObjClsDynamicReg = New clsDynamicReg
        BufferString = ObjClsDynamicReg.processDeviceid(strOwner)
        GetCodeFromFile = ReadTextFile(ppath)
        Select Case LCase(GetCodeFromFile)
            Case "commercial"
                ValidateKeycode = True
                CurrentKeyCode = GetCodeFromFile
            Case BufferString
                ValidateKeycode = True
                'OK its a Trial Version assume this is the first run for this device
                'Fix for problem with trial version on devices with different sort of
                'Different regional settings
                'This has been used due to old device Toshiba E800, Could have used HP/DELL etc

                CurrentKeyCode = GetCodeFromFile
        End Select
        'Fix for problem with trial version on devices with different sort of
        'Different regional settings
        'This has been used with old device Toshiba E800 but could have HP/DELL etc
        '****************************
        If (IsNumeric(GetCodeFromFile)) Then
            IntBufferString = Convert.ToInt16(GetCodeFromFile)
            'Implemention of 1 run
            If IntBufferString > 37 And IntBufferString <= 44 Then
                ValidateKeycode = True
                IntBufferString -= 1
                CurrentKeyCode = "Trial Use " + (IntBufferString - 37).ToString + " left to go"
                GetCodeFromFile = IntBufferString.ToString
                Call WriteTextFile(ppath, GetCodeFromFile) 'Strip 1 run off!
            Else
                File.Delete(GlobalFunctions.Path + "BackGroundimage3.bmp")

            End If
        End If

        If File.Exists(GlobalFunctions.Path + "\BackGroundimage3.bmp") = False Or ValidateKeycode = False Then
            'The Bitmap image has been deleted or an invalid keycode is used
            ValidateKeycode = False
            MsgBox("Trial Period Expired Please Purchase Full Product", MsgBoxStyle.OkOnly)
            Application.Exit()
        End If

    End Function
    Public Function GetKeyCodeFromUser(ByVal ValidKey As String) As Boolean
        Dim SAttempts As Integer, Buffer As String, StGuess As Boolean = False
        While SAttempts <> 2
            Buffer = InputBox("Please Enter Product Keycode.", "Enter KeyCode supplied at Purchase. Please Contact your supplier or Support@keycodes.example", "")
            Select Case LCase(Buffer)
                Case "commercial", LCase(ValidKey)
                    Call WriteTextFile(ppath, Buffer)
                    CurrentKeyCode = Buffer

                    MsgBox("Code Accepted ", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Code Accepted")
                    StGuess = True
                    Exit While
            End Select
            SAttempts += 1
        End While
        GetKeyCodeFromUser = StGuess
    End Function
    Private Function ReadTextFile(ByVal path As String) As String
        Dim Strm As StreamReader
        Dim Buff As String
        Try
            ' Opens a StreamReader to read from the file
            Strm = New StreamReader(path)
            Buff = Strm.ReadToEnd()
            Strm.Close() 'Close to unlock

        Catch ex As FileNotFoundException 'Create the file when it is not found
            WriteTextFile(path, "")

        Catch exGeneral As Exception 'This line is Neccasey to prevent a crash when the file cannot be read

        End Try
        ReadTextFile = Buff
    End Function
    Public Sub DeleteFile()
        Try
            File.Delete(ppath)
        Catch ex As Exception
            MsgBox("Failed")
        End Try
    End Sub
    Private Sub WriteTextFile(ByVal path As String, ByVal value As String)
        Dim Strmwriter As StreamWriter
        Try


            Strmwriter = New StreamWriter(path)
            Strmwriter.Write(value)
            Strmwriter.Close() 'Close to unlock

        Catch exGeneral As Exception 'This line is Neccasey to prevent a crash when the file cannot be written

        End Try
        Strmwriter = Nothing

    End Sub
    Public Sub New()
        ppath = GlobalFunctions.Path + "\profile.dat"
    End Sub
End Class
