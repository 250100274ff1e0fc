' Test helper (no test): joins the stand-in box (QBoxStub.exe) to a pseudo-terminal named port with socat, and stops both.
Imports System.IO

Public Class StandInBox
    Implements IDisposable

    ''' <summary>The port the tests use: ZALMENO_TEST_PORT, else /dev/ttyUSB40 (parallel runs set their own).</summary>
    Public Shared ReadOnly DefaultPort As String = If(Environment.GetEnvironmentVariable("ZALMENO_TEST_PORT"), "/dev/ttyUSB40")

    Public ReadOnly Port As String
    Private socat As Process

    ''' <summary>args: QBoxStub.exe's options, e.g. "--type testbox --capacity 3".</summary>
    Sub New(ByVal port As String, ByVal args As String)
        Me.Port = port
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QBoxStub.exe")
        Dim psi As New ProcessStartInfo("socat", "PTY,link=" & port & ",raw,echo=0 ""EXEC:mono " & exe & " " & args & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        socat = Process.Start(psi)
        If Not WaitFor(Function() File.Exists(port), 5000) Then
            Dispose()
            Throw New IOException("socat made no " & port)
        End If
    End Sub

    ''' <summary>Polls cond every 10 ms; False when ms passed first.</summary>
    Public Shared Function WaitFor(ByVal cond As Func(Of Boolean), ByVal ms As Integer) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do Until cond()
            If sw.ElapsedMilliseconds > ms Then Return False
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>socat ends on SIGTERM and closes the stand-in's stdin, which ends the stand-in.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If socat Is Nothing Then Return
        If Not socat.HasExited Then Process.Start("kill", "-TERM " & socat.Id.ToString).WaitForExit()
        If Not socat.WaitForExit(3000) Then socat.Kill()
        socat.Dispose()
        socat = Nothing
        Try
            File.Delete(Port)
        Catch ex As IOException
        End Try
    End Sub
End Class
