Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports zalmeno.happy

''' <summary>Box info, help links and formMyBoxDebug, with a medical stand-in box (slot A: a .5ec file's samples) and the portal stand-in.</summary>
Public Class DebugFormTests
    Implements IClassFixture(Of PortalFixture), IDisposable
    ''' <summary>
    ''' Folder the debug form writes its service log into; made records whether it was absent before
    ''' this instance, so Dispose deletes it only when a test created it.
    ''' </summary>
    Private ReadOnly debugDir As String = Path.Combine(Path.GetTempPath, "DebugMyBox"), made As Boolean = Not Directory.Exists(debugDir)
    ''' <summary>
    ''' A two-sample file for slot A, written before the constructor body runs and deleted again in
    ''' Dispose.
    ''' </summary>
    Private ReadOnly ec As String = Write5ec(Path.Combine(Path.GetTempPath, "happy-birke.5ec"), "Birke", 2)
    Private ReadOnly box As StandInBox = Connect("/dev/ttyUSB24", "--type medical --name Praxis")

    Sub New()
        ' Every sample of the file goes into program 0, which the box info lists as Programmplatz
        ' 1 together with both comments.
        For Each s As zalmeno.sample In zalmeno.file5ec.loadFromFile(New FileInfo(ec)).samples
            Main.qBox.data.add(0, s)
        Next
        Main.qBox.data.program(0).comment1 = "Birke"
        Main.qBox.data.program(0).comment2 = "Frühjahr"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect(box)
        ' Cleared because one test sets a service client, and that shared Main state outlives this
        ' instance.
        Main.qhappyClient = Nothing
        File.Delete(ec)
        If made AndAlso Directory.Exists(debugDir) Then Directory.Delete(debugDir, True)
    End Sub

    <Fact>
    Sub Box_info_on_its_link_and_on_Alt_double_click_on_the_help_picture_and_help_links_without_their_documents()
        Drive(Sub()
            Dim f As formContent = Content(Main.ProgramFunctionType.medical)
            Fire(Field(f, "linkBoxInfo"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
            ' Keys.Menu is Alt; it is held only around the double-click, so Control.ModifierKeys
            ' reports it there and not in the help link handlers.
            Hold(Keys.Menu, True)
            Fire(f, "picHelp_DoubleClick", f, EventArgs.Empty)
            Hold(Keys.Menu, False)
            ' Neither help document exists, so each link gives the same error message, and these
            ' become the third and fourth texts in Said.
            Fire(f, "linkHelp1_LinkClicked", Nothing, Nothing)
            Fire(f, "linkHelp2_LinkClicked", Nothing, Nothing)
        End Sub)
        Assert.Contains("Box Seriennummer: 10000001", Said(0))
        Assert.Contains("Box Type: Medical Box (ZalmenoBox 3)", Said(0))
        Assert.Contains("Programmplatz 1: Birke [Frühjahr", Said(0))
        Assert.Equal(Said(0), Said(1))
        Assert.Equal({Res("OpenDocFileError1"), Res("OpenDocFileError1")}, Said.Skip(2).ToArray)
    End Sub

    <Fact>
    Sub Debug_form_shows_the_box_and_verifies_a_program_against_a_file()
        Dim other As String = Write5ec(Path.Combine(Path.GetTempPath, "happy-other.5ec"), "Anders", 3), info As String = Nothing, programs As Integer
        Drive(Sub()
            Dim f As New formMyBoxDebug
            f.Show()
            info = Field(f, "lblBoxInfo").Text
            programs = Field(f, "cmbPrograms").Items.Count
            ' The answers are used in order: the first click's file dialog opens ec and its
            ' message box gets OK; the second opens other, whose three samples differ from the
            ' slot's two.
            Fire(f, "cmdValidate_Click", Nothing, EventArgs.Empty)
            Fire(f, "cmdValidate_Click", Nothing, EventArgs.Empty)
            f.Close()
        End Sub, ec, DialogResult.OK, other, DialogResult.OK)
        File.Delete(other)
        Assert.Contains("Name: Praxis" & vbCrLf, info)
        Assert.Equal(-1, info.IndexOf(ChrW(0)))
        Assert.Contains("Programmplatz 1: Birke", info)
        Assert.Equal(5, programs)
        Assert.Equal({"Sample data verify OK - data identical", "Sample data verify FAULT - data not identical"}, Said.ToArray)
    End Sub

    <Fact>
    Sub Debug_form_logs_the_download_of_every_program()
        Main.qhappyClient = New ServiceClient
        Drive(Sub()
            Dim f As New formMyBoxDebug
            f.Show()
            Fire(f, "btnRequestProgramData_Click", Nothing, EventArgs.Empty)
            f.Close()
        End Sub)
        Dim log As String = File.ReadAllText(Path.Combine(debugDir, "ServiceTest", "debuginfo.log"), Text.Encoding.Default)
        Assert.StartsWith("Debug Infos", Said.Single)
        Assert.Contains("Program Data Content OK -> Data info: Tiefe Entspannung [ID=102 /FileType=content5ec /FileLen=27028 /ContentSampleCount=3]", log)
        Assert.Contains("Program Data Conten FAULT -> Data info: Abendklang", log)
    End Sub
End Class
