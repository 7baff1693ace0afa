Option Strict On

Partial Public Class FrmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' The base OnLoad runs first, so Load handlers run before these labels are filled.
        LabelNameVersion.Text = System.Reflection.Assembly.GetExecutingAssembly.FullName

        LblKeycode.Text = " Product Key Code " & GlobalFunctions.CurrentKeyCode
        Textcopyright.Text = "Copyright © Example Software Co  2003. All rights reservedWarning: this computer program is protected by copyright law and international Treaties. Unauthorized reproduction or distribution of this program, or any portion of it, may result in severe civil and criminal penalties and will be prosecuted to the maximum extent possible under the law."
    End Sub

    ''' <summary>
    ''' Sequential layout keeps the two handles and the two integer IDs in declared order, so the
    ''' native call writes each value into the matching field.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Class ProcessInfo
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class

    ''' <summary>
    ''' The native call returns nonzero on success; the attribute, environment and current directory
    ''' pointers are all passed as zero.
    ''' </summary>
    Declare Function CreateProcess Lib "CoreDll.dll" (ByVal imageName As String, _
    ByVal cmdLine As String, _
    ByVal lpProcessAttributes As IntPtr, _
    ByVal lpThreadAttributes As IntPtr, _
    ByVal boolInheritHandles As Integer, _
    ByVal dwCreationFlags As Integer, _
    ByVal lpEnvironment As IntPtr, _
    ByVal lpszCurrentDir As IntPtr, _
    ByVal si() As Byte, _
    ByVal pi As ProcessInfo) As Integer


    Public Shared Function CreateProcess(ByVal ExeName As String, _
                 ByVal CmdLine As String, _
                 ByVal pi As ProcessInfo) As Boolean
        Dim success As Boolean
        Dim iReturn As Integer
        Dim bArray() As Byte
        ' A Nothing argument is replaced with a local instance so the native call always gets an
        ' object to fill.
        If pi Is Nothing Then pi = New ProcessInfo

        ' New Byte(128) gives 129 zeroed elements, indexes 0 to 128.
        bArray = New Byte(128) {}
        iReturn = CreateProcess(ExeName, CmdLine, IntPtr.Zero, IntPtr.Zero, _
                                0, 0, IntPtr.Zero, IntPtr.Zero, bArray, pi)

        If 0 = iReturn Then
            success = False
        Else
            pi = Nothing
            success = True
        End If

        CreateProcess = success
    End Function
    ''' <summary>
    ''' The command line is GlobalFunctions.Path plus a backslash and the help file name; the
    ''' Boolean result is ignored, so a failed launch shows nothing.
    ''' </summary>
    Public Sub Help()
        Dim file_name As String = "iexplore.exe"
        Dim p As New ProcessInfo
        CreateProcess(file_name, GlobalFunctions.Path & "\Clay_Pigeon_Help.htm", p)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Help()
    End Sub
End Class
