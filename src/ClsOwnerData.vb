' Reads the device owner record from the Owner value under ControlPanel\Owner in the current
' user's registry hive and turns it into readable text. GetOwnerInfo opens the key, reads up to
' 1024 bytes, decodes five fixed slices of UTF-16 bytes into lines joined with CRLF, closes the
' key, and passes the result to sTrim.
Option Explicit On 
Imports System
Imports System.Runtime.InteropServices

Public Class ClsOwnerData

    Private Const HKEY_CURRENT_USER As Integer = &H80000001

    Declare Function RegCloseKey Lib "coredll" (ByVal hKey As Integer) As Integer
    Declare Function RegOpenKeyEx Lib "coredll" Alias "RegOpenKeyExW" (ByVal hKey As Integer, ByVal lpSubKey As Char(), ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Declare Function RegQueryValueEx Lib "coredll" Alias "RegQueryValueExW" (ByVal hKey As Integer, ByVal lpValueName As Char(), ByVal Reserved As Integer, ByRef dwType As Integer, ByVal lpValue As Byte(), ByRef cbData As Integer) As Integer

    Public Sub New()

    End Sub

    Public Function GetOwnerInfo() As String
        Dim hKey, lType As Integer
        Dim sVal As String
        Dim ret As Integer
        Dim bVal(1023) As Byte
        Dim keyPath As String = "\ControlPanel\Owner"

        ret = RegOpenKeyEx(HKEY_CURRENT_USER, keyPath.ToCharArray, _
          0, 0, hKey)
        ' A return of 87 is the only result that stops here with a fixed message; any other result
        ' goes on to query the value.
        If ret = 87 Then
            sVal = "Owner info has not been set."
            Return sVal
        End If

        Dim valName As String = "Owner"
        ret = RegQueryValueEx(hKey, valName.ToCharArray, _
          0, lType, bVal, 1024)
        ' Offsets and lengths are in bytes and UTF-16 uses two bytes per character, so this
        ' 72-byte slice yields 36 characters and the next slice starts at byte 72.
        sVal = System.Text.Encoding.Unicode.GetString(bVal, _
          0, 72)
        sVal += vbCrLf
        sVal += System.Text.Encoding.Unicode.GetString(bVal, _
          72, 72)
        sVal += vbCrLf
        sVal += System.Text.Encoding.Unicode.GetString(bVal, _
          144, 372)
        sVal += vbCrLf
        sVal += System.Text.Encoding.Unicode.GetString(bVal, _
          516, 50)
        sVal += vbCrLf
        sVal += System.Text.Encoding.Unicode.GetString(bVal, _
          566, 128)
        sVal += vbCrLf

        RegCloseKey(hKey)

        sVal = sTrim(sVal)
        Return sVal
    End Function

    ''' <summary>
    ''' Keeps only the text before the first null character, then trims spaces; for "Bob" followed
    ''' by nulls, InStr returns 4 and Left keeps 3 characters. The slices are joined before this
    ''' runs, so a null inside an early slice also drops every later line.
    ''' </summary>
    Function sTrim(ByVal s As String) As String
        Dim iPos As Integer

        iPos = InStr(s, vbNullChar)

        If iPos > 0 Then
            sTrim = Trim(Left(s, iPos - 1))
        Else
            sTrim = Trim(s)
        End If

    End Function
End Class
