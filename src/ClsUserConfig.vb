' Stores four user settings held in GlobalFunctions in a Config.txt file next to the program and
' loads them back. SaveUserSettings writes them as one comma-separated line of name=value pairs,
' and GetUserSettings splits that line and assigns each recognised pair back to GlobalFunctions.
' Both report failure by returning False instead of raising an exception. ReadTextFile creates an
' empty file when none exists, so a first load succeeds with nothing changed.
Option Strict On
Public Class ClsUserConfig


    Private m_world_I_Inhabit As PlayFieldManager
    ''' <summary>
    ''' Folder prefix for Config.txt, set in the constructor, so both methods read and write the
    ''' same file.
    ''' </summary>
    Private Ppath As String
#Region "SaveUserSettings"
    Public Function SaveUserSettings() As Boolean
        Dim RetBool As Boolean = True
        Try
            ' Produces a line such as CursorSetting=3,EnterSetting=2,ShowGunsight=1,GunAutoload=0;
            ' the booleans are stored as 1 or 0, and the last pair has no trailing comma.
            Dim Paramdata As String = "CursorSetting=" & GlobalFunctions.ScrollMouseValues.ToString & ","
            Paramdata = Paramdata & "EnterSetting=" & GlobalFunctions.EnterClicks.ToString & ","
            If GlobalFunctions.ShowGunsight = True Then
                Paramdata = Paramdata & "ShowGunsight=1,"
            Else
                Paramdata = Paramdata & "ShowGunsight=0,"
            End If
            If GlobalFunctions.GunAutoload = True Then
                Paramdata = Paramdata & "GunAutoload=1"
            Else
                Paramdata = Paramdata & "GunAutoload=0"
            End If

            WriteTextFile(Ppath & "Config.txt", Paramdata)

        Catch ex As Exception
            RetBool = False
        End Try
        Return RetBool
    End Function
#End Region

#Region "GetUserSettings"
    Public Function GetUserSettings() As Boolean
        Dim RetBool As Boolean = True
        Dim gz As Integer
        Dim TempStr As String
        Dim Tempvalue As Integer
        Dim TmpList() As String = {}
        Dim TempLine, tmpstring As String
        Try


            tmpstring = ReadTextFile(Ppath & "Config.txt")


            ' A missing or empty file gives Nothing or an empty string, and in VB both compare
            ' equal to "", so TmpList stays empty, the loop is skipped and the method returns
            ' True.
            If tmpstring <> "" Then
                TmpList = tmpstring.Split(","c)

            End If
            For gz = 0 To TmpList.Length - 1
                TempLine = CType(TmpList.GetValue(gz), String)
                ' Pairs are told apart by their first three letters only, so any new setting needs
                ' a distinct three-letter start; unknown prefixes are ignored.
                TempStr = Mid(TempLine, 1, 3)

                Select Case TempStr
                    Case "Cur"
                        Tempvalue = Convert.ToInt32(Mid(TempLine, Len("CursorSetting=") + 1))
                        GlobalFunctions.ScrollMouseValues = Tempvalue
                    Case "Ent"
                        ' Mid is one-based, so starting at the key length plus one skips the name
                        ' and the equals sign: EnterSetting= is 13 characters long, and Mid from
                        ' 14 of EnterSetting=2 gives "2".
                        Tempvalue = Convert.ToInt32(Mid(TempLine, Len("EnterSetting=") + 1))
                        GlobalFunctions.EnterClicks = Tempvalue
                    Case "Sho"
                        Tempvalue = Convert.ToInt32(Mid(TempLine, Len("ShowGunsight=") + 1))
                        ' Any nonzero number counts as true, which matches the 1 that
                        ' SaveUserSettings writes.
                        If Tempvalue <> 0 Then
                            GlobalFunctions.ShowGunsight = True
                        Else
                            GlobalFunctions.ShowGunsight = False
                        End If
                    Case "Gun"
                        Tempvalue = Convert.ToInt32(Mid(TempLine, Len("GunAutoload=") + 1))
                        If Tempvalue <> 0 Then
                            GlobalFunctions.GunAutoload = True
                        Else
                            GlobalFunctions.GunAutoload = False
                        End If

                End Select
            Next
        Catch ex As Exception
            ' A value that is not a number ends the loop here; settings assigned before it keep
            ' their new values, while the rest stay unchanged.
            RetBool = False
        End Try
        Return RetBool
    End Function
#End Region

    Private Function ReadTextFile(ByVal path As String) As String
        Dim value As String
        Try
            ' When the file is missing, the catch below creates it empty and value is returned as
            ' Nothing; other read errors are swallowed the same way, while an error from that
            ' WriteTextFile call propagates to the caller.
            Dim reader As New System.IO.StreamReader(path)
            value = reader.ReadToEnd()
            reader.Close()
        Catch ex As System.IO.FileNotFoundException
            ' The file does not exist. 
            WriteTextFile(path, "")
        Catch ex As Exception
        End Try
        Return value
    End Function

    Private Sub WriteTextFile(ByVal path As String, ByVal value As String)
        Dim writer As System.IO.StreamWriter
        Try
            writer = New System.IO.StreamWriter(path)
            writer.Write(value)
            writer.Close()
        Catch ex As Exception
            ' The caller reports the failure: SaveUserSettings returns False.
            Throw
        End Try
        writer = Nothing
    End Sub


#Region " Constructor  "

    Public Sub New(ByVal world_I_Inhabit As PlayFieldManager)
        m_world_I_Inhabit = world_I_Inhabit
        ' Location is the program file's path, and GetDirectoryName keeps its folder part. In VB
        ' "\\" is two backslash characters, not an escape.
        Ppath = System.IO.Path.GetDirectoryName( _
               System.Reflection.Assembly.GetExecutingAssembly().Location) & "\\"
    End Sub

#End Region ' Constructor 


End Class
