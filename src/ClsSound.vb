Imports System
Imports System.Runtime.InteropServices
''' <summary>
''' Plays wave files from the program folder through the PlaySound function exported by coredll.
''' </summary>
Public Class ClsSound
    Class Helpers
        <System.Flags()> _
        Enum PlaySoundFlags
            SND_SYNC = &H0 ' play synchronously (default)
            SND_ASYNC = &H1 ' play asynchronously
            SND_NODEFAULT = &H2 ' silence (!default) if sound not found
            SND_MEMORY = &H4 ' pszSound points to a memory file
            SND_LOOP = &H8 ' loop the sound until next sndPlaySound
            SND_NOSTOP = &H10 ' don't stop any currently playing sound
            SND_NOWAIT = &H2000 ' don't wait if the driver is busy
            SND_ALIAS = &H10000 ' name is a registry alias
            SND_ALIAS_ID = &H110000 ' alias is a predefined ID
            SND_FILENAME = &H20000 ' name is file name
            SND_RESOURCE = &H40004 ' name is resource name or atom
        End Enum

        Public Declare Function PlaySound Lib "coredll.dll" (ByVal szSound() As Char, _
            ByVal hMod As IntPtr, ByVal flags As PlaySoundFlags) As Integer
    End Class

    Private Const FILE_NAME As String = "\Windows\mysound.wav"

    Public Sub New()

    End Sub
    ''' <summary>
    ''' strFileName is relative to the program folder, for example "Gun.wav".
    ''' </summary>
    Public Sub Play(ByVal strFileName As String)

        Dim strPath As String
        Try
            If strPath = "" Then
                strPath = System.IO.Path.GetDirectoryName( _
                     System.Reflection.Assembly.GetExecutingAssembly().Location) & "\\"

            End If
            ' SND_FILENAME is passed without SND_ASYNC, so by the flag comments above the call
            ' plays synchronously and the caller waits until the sound ends.
            Helpers.PlaySound((strPath & strFileName).ToCharArray(), IntPtr.Zero, _
                Helpers.PlaySoundFlags.SND_FILENAME)
        Catch ex As Exception
        End Try

    End Sub

End Class
