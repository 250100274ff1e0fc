Imports System.Windows.Forms
Imports Xunit
Imports zalmeno.happy
Imports zalmeno.QBox.QBox30

''' <summary>
''' The start: formContent as Main.start shows it (ShowDialog), connecting in its Shown handler to a stand-in box of
''' each type on a port of its own; no dongle is ever found.
''' </summary>
Public Class StartTests
    Implements IDisposable
    Private Const PORT As String = "/dev/ttyUSB20"
    Private box As StandInBox

    ''' <summary>formContent; after its own Shown handler (the connect) runs after(Me).</summary>
    Private Class StartedContent
        Inherits formContent
        ''' <summary>
        ''' When after is Nothing, the form stays open until its own code closes it.
        ''' </summary>
        Private ReadOnly after As Action(Of StartedContent)

        Sub New(ByVal after As Action(Of StartedContent))
            Me.after = after
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            ' MyBase.OnShown raises Shown, so the form's own connect handler finishes before after
            ' runs.
            MyBase.OnShown(e)
            If after IsNot Nothing Then after(Me)
        End Sub

        ReadOnly Property FailureShown As Boolean
            Get
                ' The failure counts as shown only when the label and the connect button are
                ' visible and the progress bar is hidden.
                Return lblConnectingFailed.Visible And cmdConnect.Visible And Not pgbConnecting.Visible
            End Get
        End Property

        ''' <summary>Waits (the box's events reach the form through its message loop) for the panel called name.</summary>
        Function Panel(ByVal name As String) As Control
            ' The wait gives up after 10000. DoEvents lets queued box events reach the form
            ' between checks.
            StandInBox.WaitFor(Function()
                                   Application.DoEvents()
                                   Return programControls.ContainsKey(name)
                               End Function, 10000)
            Return programControls(name)
        End Function

        Sub Retry()
            ' PerformClick raises the button's Click just as a user's click would.
            cmdConnect.PerformClick()
        End Sub
    End Class

    Private Function Start(ByVal boxArgs As String, Optional ByVal after As Action(Of StartedContent) = Nothing) As DialogResult
        ' With boxArgs Nothing no box is started, so the connect in the Shown handler fails.
        If boxArgs IsNot Nothing Then box = New StandInBox(PORT, boxArgs)
        Dim result As DialogResult
        Drive(Sub()
                    Using f As New StartedContent(after)
                        ' ShowDialog blocks until after, or the form itself, closes it. The result
                        ' is kept before Using disposes the form.
                        result = f.ShowDialog()
                    End Using
                End Sub)
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Main's box and portal client are shared state, so they are closed and cleared to keep
        ' them from leaking into the next test.
        If Main.qBox IsNot Nothing Then Main.qBox.close()
        Main.qBox = Nothing
        Main.qhappyClient = Nothing
        If box IsNot Nothing Then box.Dispose()
    End Sub

    <Theory>
    <InlineData("enduser")>
    <InlineData("medical")>
    Sub Enduser_box_and_medical_box_without_dongle_close_with_OK_and_a_portal_client(ByVal type As String)
        ' Without a dongle both an enduser box and a medical box end OK, and the program runs as
        ' enduser.
        Assert.Equal(DialogResult.OK, Start("--type " & type))
        Assert.Equal(Main.ProgramFunctionType.enduser, Main.EnabledProgramType)
        Assert.NotNull(Main.qhappyClient)
        ' The box reports the type it was started with.
        Assert.Equal(type, Main.qBox.functionType.ToString)
    End Sub

    <Fact>
    Sub Test_box_builds_the_test_panels()
        Dim sel As Control = Nothing, results As Control = Nothing
        ' after closes the form once both test panels exist, which ends ShowDialog.
        Start("--type testbox", Sub(f)
                                    sel = f.Panel("panelSelectTest")
                                    results = f.Panel("panelTestResults")
                                    f.Close()
                                End Sub)
        Assert.Equal(Main.ProgramFunctionType.testbox, Main.EnabledProgramType)
        Assert.NotNull(sel)
        Assert.NotNull(results)
    End Sub

    <Fact>
    Sub Patient_box_without_dongle_runs_medical_with_its_slots_locked()
        Dim slots As New List(Of panelDrop)
        ' A medicalPatient box with 5 programs gives panels panelProgram0 to panelProgram4. Each
        ' one is a panelDrop.
        Start("--type medicalPatient --programs 5", Sub(f)
                                                        For n As Integer = 0 To 4
                                                            slots.Add(CType(f.Panel("panelProgram" & n), panelDrop))
                                                        Next
                                                        f.Close()
                                                    End Sub)
        Assert.Equal(Main.ProgramFunctionType.medical, Main.EnabledProgramType)
        Assert.All(slots, Sub(p) Assert.True(p.Lock))
    End Sub

    <Fact>
    Sub Unsupported_type_is_told_and_shows_the_retry_controls()
        Dim failed As Boolean
        ' An unknown box type leaves Main.qBox Nothing, shows the retry controls, and puts exactly
        ' one message in Said.
        Start("--type pollen", Sub(f)
                                   failed = f.FailureShown
                                   f.Close()
                               End Sub)
        Assert.True(failed)
        Assert.Null(Main.qBox)
        Assert.Single(Said)
    End Sub

    <Fact>
    Sub No_box_shows_the_failure_link_and_retry_connects_once_a_box_is_there()
        Dim failed As Boolean
        Assert.Equal(DialogResult.OK, Start(Nothing, Sub(f)
                                                         failed = f.FailureShown
                                                         ' no box yet: a double-click on the help picture, also with Alt, does nothing
                                                         Fire(f, "picHelp_DoubleClick", f, EventArgs.Empty)
                                                         ' Keys.Menu is the Alt key. It is held only for the
                                                         ' second double-click and released afterwards.
                                                         Hold(Keys.Menu, True)
                                                         Fire(f, "picHelp_DoubleClick", f, EventArgs.Empty)
                                                         Hold(Keys.Menu, False)
                                                         ' The box is started only after the failure has been
                                                         ' seen. Retry then connects, and the dialog ends OK
                                                         ' with no message told.
                                                         box = New StandInBox(PORT, "--type enduser")
                                                         f.Retry()
                                                     End Sub))
        Assert.True(failed)
        Assert.NotNull(Main.qBox)
        Assert.Empty(Said)
    End Sub

    <Fact>
    Sub Culture_comes_from_the_registry()
        ' CreateSubKey opens the key if it already exists. With lng set to "1", setCulture ends
        ' with a UI culture whose name starts with "de".
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\BelneTia\ZalmenoBox3")
        Dim culture As String = Nothing
        Try
            key.SetValue("lng", "1")
            Drive(Sub()
                        ' setCulture is a non-public shared method, so it is reached by reflection
                        ' and invoked with no instance.
                        GetType(Main).GetMethod("setCulture", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
                        culture = Threading.Thread.CurrentThread.CurrentUICulture.Name
                    End Sub)
        Finally
            ' Passing False means no exception is thrown if the value is already gone. The key
            ' itself is left in place.
            key.DeleteValue("lng", False)
        End Try
        Assert.StartsWith("de", culture)
    End Sub
End Class
