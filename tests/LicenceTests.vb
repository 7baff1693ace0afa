''' <summary>
''' The licence check at start, and the device owner it is built from.
''' </summary>
Public Class LicenceTests

    ''' <summary>
    ''' The test sets and clears this environment variable to control what GetOwnerInfo returns.
    ''' </summary>
    Private Const OWNER_VARIABLE As String = "CLAY_PIGEON_OWNER"

    <Fact>
    Public Sub WithNoKeyTheCheckShowsItsMessageAndRefuses()
        Dim valid As Boolean = True
        Dim messagesShown As Integer = 0
        OnUiThread(Sub()
                       ' Forms open before the check are excluded, so only the forms the check
                       ' itself opens are counted and closed.
                       Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
                       ' ValidateKeycode blocks this thread, so this UI-thread timer ticks only
                       ' while a form shown by the check runs its message loop; each tick closes
                       ' the new forms so that the check can return.
                       Dim dismiss As New Timer()
                       dismiss.Interval = 200
                       AddHandler dismiss.Tick, Sub()
                                                    ' ToList copies the forms first, because closing a
                                                    ' form while enumerating OpenForms would change the
                                                    ' collection.
                                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().Except(before).ToList()
                                                        messagesShown += 1
                                                        shown.Close()
                                                    Next
                                                End Sub
                       dismiss.Start()
                       valid = New ClsGetRegCode().ValidateKeycode()
                       dismiss.Stop()
                   End Sub)
        Assert.False(valid)
        Assert.Equal(1, messagesShown)
    End Sub

    <Fact>
    Public Sub TheOwnerComesFromTheRegistryOrReadsAsNotSet()
        Try
            Environment.SetEnvironmentVariable(OWNER_VARIABLE, "Jane Smith")
            Assert.Equal("Jane Smith", New ClsOwnerData().GetOwnerInfo())
            Environment.SetEnvironmentVariable(OWNER_VARIABLE, Nothing)
            Assert.Equal("Owner info has not been set.", New ClsOwnerData().GetOwnerInfo())
        Finally
            ' The variable is cleared even after a failure, so later tests do not read this owner.
            Environment.SetEnvironmentVariable(OWNER_VARIABLE, Nothing)
        End Try
    End Sub

End Class
