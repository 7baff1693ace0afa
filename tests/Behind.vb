Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts tests behind the licence check, as the program is once a key has passed: the shared
''' pens and sprite names set up, or Form1 shown with its check already passed.
''' </summary>
Module Behind

    Sub SetUpGlobals()
        AssemblyNanme = GetType(Form1).Assembly.GetName().Name
        If g_blackPen Is Nothing Then g_InitializeGlobals()
    End Sub

    ''' <summary>
    ''' Runs the test's forms on a thread of their own, as a program's own UI thread, so that a
    ''' form closed or an Application.Exit there stays apart from other tests.
    ''' </summary>
    Sub OnUiThread(ByVal action As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     action()
                                 Catch ex As Exception
                                     failure = ex
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.ToString())
    End Sub

    Function PrivateField(ByVal owner As Object, ByVal name As String) As FieldInfo
        Return owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>Form1 shown with its licence check passed, as with a valid key.</summary>
    Function ShownForm1() As Form1
        Dim game As New Form1()
        PrivateField(game, "KeyCodeChecked").SetValue(game, True)
        game.Show()
        Application.DoEvents()
        Return game
    End Function

    Function PlayfieldOf(ByVal game As Form1) As PlayFieldManager
        Return CType(PrivateField(game, "m_playfieldManager").GetValue(game), PlayFieldManager)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does for the user's key, tap or click.</summary>
    Sub Raise(ByVal target As Control, ByVal handler As String, ByVal args As EventArgs)
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {args})
    End Sub

    Sub Press(ByVal target As Control, ByVal key As Keys, Optional ByVal up As Boolean = False)
        Raise(target, If(up, "OnKeyUp", "OnKeyDown"), New KeyEventArgs(key))
    End Sub

    Sub Tap(ByVal target As Control, ByVal x As Integer, ByVal y As Integer)
        Raise(target, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

End Module
