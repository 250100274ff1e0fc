' Test helper (no test): drives 002's forms as a user would: handlers called by name, dialogs answered, a stand-in box as Main.qBox.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports zalmeno.QBox
Imports zalmeno.happy

Module FormDriver
    ''' <summary>Message texts and cancelled dialogs' type names of the last Drive.</summary>
    Public ReadOnly Said As New List(Of String)
    Private replies As Queue(Of Object), job As Action, failure As Exception
    Private ReadOnly answered As New HashSet(Of Form)
    Private Const ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly Or BindingFlags.IgnoreCase

    Private Function Member(ByVal t As Type, ByVal name As String) As MemberInfo
        Do Until t.GetMember(name, ANY).Length > 0
            t = t.BaseType
        Loop
        Return t.GetMember(name, ANY)(0)
    End Function

    ''' <summary>Calls obj's method name, as the click or key it handles would.</summary>
    Function Fire(ByVal obj As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return CType(Member(obj.GetType, name), MethodInfo).Invoke(obj, args)
    End Function

    Function Field(ByVal obj As Object, ByVal name As String) As Object
        Dim m As MemberInfo = Member(obj.GetType, name)
        Return If(TypeOf m Is PropertyInfo, CType(m, PropertyInfo).GetValue(obj), CType(m, FieldInfo).GetValue(obj))
    End Function

    ''' <summary>002's resource string (My.Resources is Friend).</summary>
    Function Res(ByVal name As String) As String
        Return New Resources.ResourceManager("zalmeno.happy.Resources", GetType(Main).Assembly).GetString(name)
    End Function

    ''' <summary>Runs the message loop (the box's events come through it) until cond, at most 10 s.</summary>
    Function Pump(ByVal cond As Func(Of Boolean)) As Boolean
        Return StandInBox.WaitFor(Function()
                                      Application.DoEvents()
                                      Return cond()
                                  End Function, 10000)
    End Function

    ''' <summary>Runs body on an STA thread (at most 60 s); its dialogs take the next of answers: a message box a DialogResult
    ''' (else OK), a file dialog a path (else Cancel), others Cancel.</summary>
    Sub Drive(ByVal body As Action, ByVal ParamArray answers() As Object)
        Said.Clear()
        replies = New Queue(Of Object)(answers)
        job = body
        failure = Nothing
        Dim t As New Threading.Thread(AddressOf RunJob)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        If Not t.Join(60000) Then
            t.Abort()
            Throw New TimeoutException("UI test body ran over 60 s")
        End If
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private Sub RunJob()
        Using tmr As New Timer With {.Interval = 50, .Enabled = True}
            AddHandler tmr.Tick, AddressOf Answer
            Try
                job()
            Catch ex As Exception
                failure = If(TypeOf ex Is TargetInvocationException, ex.InnerException, ex)
            End Try
        End Using
    End Sub

    ''' <summary>Mono's message box is a MessageBoxForm (OkClick, YesClick ...), a common dialog's form a DialogForm.</summary>
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not answered.Add(f) Then Continue For
            If f.GetType.Name = "MessageBoxForm" Then
                Said.Add(CStr(Field(f, "msgbox_text")))
                Fire(f, If(replies.Count > 0 AndAlso TypeOf replies.Peek Is DialogResult, replies.Dequeue, DialogResult.OK).ToString & "Click", f, e)
            ElseIf f.GetType.Name = "DialogForm" Then
                Dim d As Object = Field(f, "owner")
                If TypeOf d Is FileDialog AndAlso replies.Count > 0 AndAlso TypeOf replies.Peek Is String Then
                    CType(Field(d, "fileNameComboBox"), ComboBox).Text = CStr(replies.Dequeue)
                    Fire(d, "OnClickOpenSaveButton", f, e)
                Else
                    Said.Add(d.GetType.Name)
                    Fire(d, "OnClickCancelButton", f, e)
                End If
            Else
                answered.Remove(f)
            End If
        Next
    End Sub

    ''' <summary>Holds Keys.ShiftKey or Keys.Menu down for Control.ModifierKeys (Mono's X11 key state).</summary>
    Sub Hold(ByVal key As Keys, ByVal down As Boolean)
        Dim kb As Object = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms").GetField("Keyboard", ANY).GetValue(Nothing)
        CType(Field(kb, "key_state_table"), Byte())(key) = If(down, CByte(&H80), CByte(0))
    End Sub

    Function Page(ByVal f As formContent, ByVal name As String) As Object
        Return CType(Field(f, "programControls"), Control.ControlCollection)(name)
    End Function

    ''' <summary>Starts a stand-in box; opens it as Main.qBox as qboxconnector does, until read.</summary>
    Function Connect(ByVal port As String, ByVal args As String) As StandInBox
        Dim box As New StandInBox(port, args)
        Main.qBox = New QBox30
        Main.qBox.open(port)
        StandInBox.WaitFor(Function() Main.qBox.CurrentSyncState = QBox30.syncState.HeaderReady, 10000)
        Return box
    End Function

    Sub Disconnect(ByVal box As StandInBox)
        If Main.qBox IsNot Nothing Then Main.qBox.close()
        Main.qBox = Nothing
        box.Dispose()
    End Sub

    ''' <summary>formContent as its connect leaves it, of type (the dongle check left out).</summary>
    Function Content(ByVal type As Main.ProgramFunctionType) As formContent
        Dim f As New formContent
        Dim made As IntPtr = f.Handle
        Main.EnabledProgramType = type
        Fire(f, "InitHandler", Nothing, EventArgs.Empty)
        For Each pause As Integer In {0, 100} ' commands answered; a test box's status ticker asks after them
            Threading.Thread.Sleep(pause)
            Pump(Function() Main.qBox.UnprocessedIssuedCmds = 0)
        Next
        Return f
    End Function

    Private Function Ascii(ByVal s As String, ByVal ParamArray tail() As Byte) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(s).Concat(tail).ToArray
    End Function

    ''' <summary>A .5ee file: one sample (zeros).</summary>
    Function Write5ee(ByVal path As String, ByVal comment As String, ByVal serial As String) As String
        File.WriteAllBytes(path, Ascii("5ee/1.0.0".PadRight(25) & "20240102T030405Z" & comment.PadRight(100) & serial.PadRight(25) & "FINGERPRINT16chr", New Byte(8819) {}))
        Return path
    End Function

    ''' <summary>A .5ec file: count samples (zeros), commented Sample1 ...</summary>
    Function Write5ec(ByVal path As String, ByVal comment As String, ByVal count As Integer) As String
        Dim b As IEnumerable(Of Byte) = Ascii("01.02.24 10:20/" & comment.PadRight(50) & "/" & Space(50) & "/100024142434445464748", 0, 0, 100, 0)
        For n As Integer = 1 To count
            b = b.Concat(Ascii("03.04.24 11:22/" & ("Sample" & n).PadRight(50) & "/" & Space(50) & "/10002" & If(n = 1, "494A4B4C4D4E4F50", Space(16)), 0, 0, 60, 0))
            b = b.Concat(New Byte(8819) {})
        Next
        File.WriteAllBytes(path, b.ToArray)
        Return path
    End Function
End Module
