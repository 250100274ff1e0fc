' Test helper (no test): runs a UI test's body on an STA thread, as Windows Forms wants, and closes the message boxes it opens.
Imports System.Threading
Imports System.Windows.Forms

Module Sta
    ''' <summary>The texts of the message boxes closed during the last Run.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>Runs body on a new STA thread; throws what it threw, or TimeoutException after ms.</summary>
    Sub Run(ByVal body As Action, Optional ByVal ms As Integer = 30000)
        Dim err As Exception = Nothing
        Messages.Clear()
        Dim t As New Thread(Sub()
                                ' ticks while a modal loop (ShowDialog, MsgBox) runs
                                Using closer As New Windows.Forms.Timer With {.Interval = 100}
                                    AddHandler closer.Tick, AddressOf CloseMessageBoxes
                                    closer.Start()
                                    Try
                                        body()
                                    Catch ex As Exception
                                        err = ex
                                    End Try
                                End Using
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(ms) Then
            t.Abort()
            Throw New TimeoutException("UI test body ran over " & ms & " ms")
        End If
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>Mono's MessageBox is a form of its own (MessageBoxForm); its text is in msgbox_text.</summary>
    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            Dim text As Reflection.FieldInfo = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(f)))
                f.Close()
            End If
        Next
    End Sub
End Module
