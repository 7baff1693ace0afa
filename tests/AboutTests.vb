''' <summary>
''' Help > About, and the help page that About's Help button and Help > Contents open.
''' </summary>
Public Class AboutTests

    <Fact>
    Public Sub AboutShowsItsPictureTheProgramsNameAndVersionAndTheKeyCode()
        Dim nameAndVersion As String = Nothing
        Dim keyCode As String = Nothing
        Dim picture As Size
        ' The form is disposed when the Using block ends, so its label texts and picture size are
        ' copied out inside it and checked only after the thread has finished.
        OnUiThread(Sub()
                       Using about As New FrmAbout()
                           about.Show()
                           nameAndVersion = about.LabelNameVersion.Text
                           keyCode = about.LblKeycode.Text
                           picture = about.PictureBox1.Image.Size
                       End Using
                   End Sub)
        ' The label is expected to hold the assembly's full display name (name, version, culture
        ' and key token), and the next line pins the assembly's simple name at its start.
        Assert.Equal(GetType(FrmAbout).Assembly.FullName, nameAndVersion)
        Assert.StartsWith("Clay_Pigeon, Version=", nameAndVersion)
        Assert.Equal(" Product Key Code " & CurrentKeyCode, keyCode)
        Assert.Equal(New Size(248, 104), picture)
    End Sub

    <Fact>
    Public Sub HelpStartsTheBrowserWithTheHelpPageInTheProgramFolder()
        Dim browserFolder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "clay-pigeon-browser")
        Directory.CreateDirectory(browserFolder)
        Dim asked As String = System.IO.Path.Combine(browserFolder, "asked.txt")
        File.Delete(asked)
        Dim browser As String = System.IO.Path.Combine(browserFolder, "iexplore.exe")
        ' The fake "browser" is a shell script that writes its first argument to a .part file and
        ' then renames it, so the poll below never reads a half-written path.
        File.WriteAllText(browser, "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & asked & ".part"" && mv """ & asked & ".part"" """ & asked & """" & vbLf)
        Process.Start("chmod", "+x " & browser).WaitForExit()
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        Try
            ' The script's folder is put first on the search path, with ':' as the Unix separator,
            ' so a start of iexplore.exe by name finds the script before anything else.
            Environment.SetEnvironmentVariable("PATH", browserFolder & ":" & searchPath)
            OnUiThread(Sub()
                           Using about As New FrmAbout()
                               about.Show()
                               about.Button1.PerformClick()
                           End Using
                       End Sub)
        Finally
            ' The search path is restored even if the click throws, so later tests start programs
            ' from the usual places.
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
        ' The browser is a separate process and may finish after the click returns, so this polls
        ' every 50 ms for up to 5000 ms; if the file never appears, ReadAllText below throws.
        Dim waited As Integer = 0
        While Not File.Exists(asked) AndAlso waited < 5000
            Threading.Thread.Sleep(50)
            waited += 50
        End While

        Dim page As String = File.ReadAllText(asked)
        Assert.Equal(System.IO.Path.Combine(GlobalFunctions.Path, "Clay_Pigeon_Help.htm"), page)
        ' The page is read as well, to show that the path passed to the browser names the real
        ' help page.
        Assert.Contains("Clay Pigeon Shoot", File.ReadAllText(page))
    End Sub

End Class
