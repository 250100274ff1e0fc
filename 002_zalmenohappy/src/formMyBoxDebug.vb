' A debug form that inspects the box held in qBox, checks its program sample data against a
' reference file, and probes the web service. On load it shows the box status and fills a program
' picker, and picking a program that has samples enables validation. Validation dumps the box's
' sample data into a temp folder, loads a chosen .5ec or .5ee file, joins that file's sample bytes
' and compares them byte by byte with the dump for the chosen program. A second button walks the
' service's categories and therapies and writes a text log of what each request returned. The
' service client is created and connected in Load, so the request handler depends on Load having
' run first.
Imports System.IO
Imports zalmeno.file5ec
Imports zalmeno.file5ee
Imports System.Web.Services.Protocols

Public Class formMyBoxDebug
    ''' <summary>
    ''' Folder of the last file picked in the reference dialog; while empty, the dialog starts from
    ''' GetEBPATH or a fixed fallback instead.
    ''' </summary>
    Private FileDir As String = ""
    ' The debug files' folder: a fixed C:\Temp path has no drive to go to under Mono.
    Private debugDir As String = IO.Path.Combine(IO.Path.GetTempPath, "DebugMyBox")
    ''' <summary>
    ''' Created in Load and used by the request handler for therapy lists and therapy data.
    ''' </summary>
    Dim serviceclient As zalmeno.happy.ServiceClient

    Private Sub MyBoxDebug_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If qBox IsNot Nothing Then
            Call ShowBoxInfo()
            For n As Integer = 1 To qBox.ProgramCount
                cmbPrograms.Items.Add("#" + n.ToString())
            Next
            ' Setting the index raises SelectedIndexChanged, which fills the program label and
            ' sets the validate button; with a ProgramCount of zero this index would be out of
            ' range.
            cmbPrograms.SelectedIndex = 0
        End If
        ' The client is created even when qBox is Nothing, but the request handler still reads
        ' qBox.serialNumber.
        serviceclient = New zalmeno.happy.ServiceClient
        Call InitHappyService()
    End Sub

    ''' <summary>
    ''' Returns True only when a reference file was loaded and its joined sample bytes equal the
    ''' dumped file for programID, which is 1-based (the first combo entry gives 1). Cancelling, an
    ''' unknown extension, a load failure or a write failure all give False.
    ''' </summary>
    Private Function VerifyExistingBoxData(ByVal programID As Integer) As Boolean
        Dim faktory As zalmeno.file5ec = Nothing
        Dim faktoree As zalmeno.file5ee = Nothing
        Dim sampleData() As Byte
        Dim faktoryData() As Byte = Nothing
        Dim dataByte() As Byte = Nothing


        If Not Directory.Exists(IO.Path.Combine(debugDir, "programdata")) Then
            Directory.CreateDirectory(IO.Path.Combine(debugDir, "programdata"))
        End If
        ' The box's current sample data is dumped again on every validation, so the comparison
        ' never uses a dump from an earlier run.
        qBox.serializeQboxProgramSampledata(IO.Path.Combine(debugDir, "programdata"))

        Dim fileDialog As New OpenFileDialog
        fileDialog.DereferenceLinks = True
        fileDialog.Filter = My.Resources.OpenQBoxFileFilter
        If FileDir.Length = 0 Then
            Try
                Dim path As String
                ' GetEBPATH catches its own exceptions and returns an empty string on failure, and
                ' Directory.Exists then leaves InitialDirectory unset.
                path = GetEBPATH()
                If Directory.Exists(path) Then fileDialog.InitialDirectory = path
            Catch ex As Exception
                If Directory.Exists("C:\5e\5eb") Then
                    fileDialog.InitialDirectory = "C:\5e\5eb"
                ElseIf Directory.Exists("C:\5E_9.2\5eb") Then
                    fileDialog.InitialDirectory = "C:\5E_9.2\5eb"
                End If
            End Try
        Else
            fileDialog.InitialDirectory = FileDir
        End If

        fileDialog.Title = "Select program reference file"
        fileDialog.CheckFileExists = True

        If fileDialog.ShowDialog() = DialogResult.OK Then
            FileDir = Path.GetDirectoryName(fileDialog.FileName)
            ' The extension check ignores case, so ".5EC" and ".5EE" load too.
            If Path.GetExtension(fileDialog.FileName).ToLower = ".5ec" Then
                Try
                    ' The samples of a .5ec file are appended in collection order. For samples of
                    ' 100 and 50 bytes, dataByte grows to 150 bytes, with bytes 0–99 from the
                    ' first sample and 100–149 from the second.
                    faktory = zalmeno.file5ec.loadFromFile(New FileInfo(fileDialog.FileName), False)
                    If faktory IsNot Nothing Then
                        For Each sample As zalmeno.sample In faktory.samples
                            If Not dataByte Is Nothing Then
                                faktoryData = dataByte
                                ' ReDim without Preserve makes a fresh array, so the old contents
                                ' survive only through faktoryData and the first Array.Copy.
                                ReDim dataByte(faktoryData.Length + sample.sampleData.toByteArray().Length - 1)
                                System.Array.Copy(faktoryData, dataByte, faktoryData.Length)
                                System.Array.Copy(sample.sampleData.toByteArray(), 0, dataByte, faktoryData.Length, sample.sampleData.toByteArray().Length)
                            Else
                                dataByte = sample.sampleData.toByteArray()
                            End If
                        Next sample
                    Else
                        MsgBox("Der Inhalt der gewählten Datei ist möglicherweise ungültig.")
                        Return False
                    End If
                Catch ex As Exception
                    'leserfehler, empty samples!
                    MsgBox(My.Resources.OpenQBoxFileError)
                    Return False
                Finally
                    faktory = Nothing
                End Try

            ElseIf Path.GetExtension(fileDialog.FileName).ToLower = ".5ee" Then
                Try
                    faktoree = zalmeno.file5ee.loadFromFile(New FileInfo(fileDialog.FileName), False)
                    If faktoree IsNot Nothing Then
                        ' A .5ee file carries a single sample, so its bytes are used directly with
                        ' no joining.
                        dataByte = faktoree.sample.sampleData.toByteArray()
                    Else
                        MsgBox("Der Inhalt der gewählten Datei ist möglicherweise ungültig.")
                        Return False
                    End If
                Catch ex As Exception
                    'leserfehler, empty samples!
                    MsgBox(My.Resources.OpenQBoxFileError)
                    Return False
                Finally
                    faktoree = Nothing
                End Try
            Else
                'weder faktory noch faktoree file
                ' Here dataByte stays Nothing, and so does a cancelled dialog. Both end in False,
                ' and the caller then reports "not identical".
                MsgBox(My.Resources.OpenQBoxFileInvalid, MsgBoxStyle.Exclamation)
            End If
        End If

        'hiflsdatei für Bytestreamvergleich
        If Not dataByte Is Nothing Then
            Dim path As String = ""
            Try
                ' The joined reference bytes are also written to "datareffile" in the debug
                ' folder, overwriting any earlier copy, so they can be compared by hand. A write
                ' error aborts the check with False.
                path = IO.Path.Combine(debugDir, "datareffile")
                Dim fs As System.IO.FileStream
                fs = File.Open(path, FileMode.Create, FileAccess.Write)
                fs.Write(dataByte, 0, dataByte.Length)
                fs.Close()
                fs = Nothing
            Catch ex As Exception
                MsgBox("Fehler beim Schreiben von Sampledaten in Datei """ + path + """." + vbCrLf + ex.ToString)
                Return False
            End Try
        End If
        ' The file read here is the directory path with the program number appended, e.g.
        ' "DebugMyBox\programdata3" in the temp folder for program 3, not a file inside that directory.
        If File.Exists(IO.Path.Combine(debugDir, "programdata") + programID.ToString) And dataByte IsNot Nothing Then
            sampleData = My.Computer.FileSystem.ReadAllBytes(IO.Path.Combine(debugDir, "programdata") + programID.ToString)
            ' The file is read back from disk rather than taken from memory, so the comparison
            ' uses exactly what serializeQboxProgramSampledata wrote.
            If ByteArrayEqual(sampleData, dataByte) Then
                Return True
            End If
        End If

        Return False

    End Function

    Private Sub cmdValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdValidate.Click

        ' SelectedIndex is 0-based while the dumped program files are numbered from 1, hence the
        ' +1.
        If VerifyExistingBoxData(cmbPrograms.SelectedIndex + 1) Then
            MsgBox("Sample data verify OK - data identical")
        Else
            MsgBox("Sample data verify FAULT - data not identical")
        End If

    End Sub


    ''' <summary>
    ''' Lengths are compared first, so arrays of different sizes fail without a loop; otherwise the
    ''' first differing byte returns False. Both arguments must be non-null, which the only caller
    ''' in this file ensures.
    ''' </summary>
    Public Function ByteArrayEqual(ByVal array1() As Byte,
  ByVal array2() As Byte) As Boolean
        'Return True if the arrays are the same.

        If array1.Length <> array2.Length Then Return False
        For i As Integer = 0 To array1.Length - 1
            If array1(i) <> array2(i) Then Return False
        Next i
        Return True

    End Function
    ''' <summary>
    ''' Looks up EBPATH in HKEY_CURRENT_USER first and in HKEY_LOCAL_MACHINE only when the user
    ''' value is absent. A value naming a missing folder is dropped.
    ''' </summary>
    Private Function GetEBPATH() As String
        Dim ret As String = ""

        Try
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\ZalmenoSysteme\General", "EBPATH", Nothing) Is Nothing Then
                If Not My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ZalmenoSysteme\General", "EBPATH", Nothing) Is Nothing Then
                    ret = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalmenoSysteme\General").GetValue("EBPATH").ToString()
                End If
            Else
                ret = My.Computer.Registry.CurrentUser.OpenSubKey("SOFTWARE\ZalmenoSysteme\General").GetValue("EBPATH").ToString()
            End If
            If ret.Length > 0 Then
                If Not IO.Directory.Exists(ret) Then
                    ret = ""
                End If
            End If

            If ret.Length <= 0 Then
                ' Fallback: the first three characters of the startup path give the drive root, so
                ' "D:\Apps\Tool" gives "D:\5e\5eb". If that folder is missing too, the result is
                ' empty.
                ret = Windows.Forms.Application.StartupPath.Substring(0, 3)
                ret = System.IO.Path.Combine(ret, "5e\5eb")
            End If
            If Not IO.Directory.Exists(ret) Then ret = ""
        Catch ex As Exception
            ' Any registry or path error also ends in an empty string, so callers only need to
            ' test for emptiness.
            ret = ""
        End Try

        Return ret
    End Function

    Private Sub writeSampleToFile(ByVal program As Integer, ByVal index As Integer, ByVal data As Byte(), ByVal filepath As String)
        Dim path As String = ""
        Try
            ' Chr(49 + program) appends one character starting at "1", so program 0 writes to
            ' filepath + "1" and program 2 to filepath + "3".
            path = filepath + Chr(49 + program)
            Dim fs As FileStream
            ' Index 0 creates or truncates the file and every other index appends, so the samples
            ' of one program must be written starting with index 0 and in order.
            If index = 0 Then
                fs = File.Open(path, FileMode.Create, FileAccess.Write)
            Else
                fs = File.Open(path, FileMode.Append, FileAccess.Write)
            End If
            fs.Write(data, 0, data.Length)
            fs.Close()
        Catch ex As Exception
            MsgBox("Fehler beim Schreiben von Sampledaten in Datei """ + path + """." + vbCrLf + ex.ToString)
        End Try
    End Sub

    Private Sub cmbPrograms_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPrograms.SelectedIndexChanged
        ' The button is disabled first and re-enabled only for a program with at least one sample,
        ' so empty slots can't be validated.
        cmdValidate.Enabled = False
        Dim selection As Integer = cmbPrograms.SelectedIndex
        Dim program As zalmeno.QBox.QBox30.qbox3program = qBox.data.program(selection)
        If program.sampleCount > 0 Then
            ' TrimEnd without arguments removes trailing white space only, while ShowBoxInfo trims
            ' trailing Chr(0) padding from the same field.
            lblProgram.Text = program.comment1.TrimEnd()
            cmdValidate.Enabled = True
        Else
            lblProgram.Text = "<empty>"
        End If
    End Sub

    Private Sub ShowBoxInfo()
        Dim slot As Integer
        Dim info As String = "Box Status:" & vbCrLf

        ' Box text fields are trimmed of trailing Chr(0) characters before display.
        info = info & "Name: " & qBox.Name.TrimEnd(Chr(0)) & vbCrLf
        info = info & "Seriennummer: " & qBox.serialNumber & vbCrLf
        Dim program As zalmeno.QBox.QBox30.qbox3program

        'Firmware version string
        Dim line As String = qBox.fwversion
        ' The firmware line is left out entirely when the version string is empty.
        If line.Length > 0 Then
            info = info & "Firmware Version: " + line & vbCrLf
        End If

        line = "Type: "
        Select Case qBox.functionType
            Case zalmeno.QBox.QBox30.QBoxFunctionType.enduser
                line += "Enduser Box (Happy Box)"
            Case zalmeno.QBox.QBox30.QBoxFunctionType.medical
                line += "Medical Box (ZalmenoBox 3)"
            Case zalmeno.QBox.QBox30.QBoxFunctionType.pollen
                line += "Pollenbox)"
            Case zalmeno.QBox.QBox30.QBoxFunctionType.testbox
                line += "ZalmenoBox T"
            Case Else
                line += "<unbekannt> (" + qBox.functionType.ToString() + ")"
        End Select
        info = info & line & vbCrLf

        'programmplätze
        line = ""
        info = info & "Programme:" & vbCrLf
        ' Slots are shown 1-based, while qBox.data.program is indexed from 0.
        For slot = 1 To qBox.ProgramCount
            program = qBox.data.program(slot - 1)
            info = info + "Programmplatz " + slot.ToString() + ": "
            If program.sampleCount > 0 Then
                ' Substring(0, 30) throws unless comment2 has at least 30 characters, and any
                ' exception here ends Load with an error.
                info = info + program.comment1.TrimEnd(Chr(0)) + " [" + program.comment2.Substring(0, 30).TrimEnd(Chr(0)) + "]" + vbCrLf
            Else
                info = info + "<leer>" + vbCrLf
            End If
        Next
        lblBoxInfo.Text = info

    End Sub

    Private Sub btnRequestProgramData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestProgramData.Click
        Dim cat As zalmeno.happy.CategoryItem
        Dim catList As zalmeno.happy.CategoryList
        Dim data() As Byte
        Dim debugText As String = ""
        Dim debugTextFileName As String
        Dim auth As New zalmeno.happy.ServiceClient.UserLogin
        Dim countCat, countTherapy As Integer
        Dim therapyData As zalmeno.happy.TherapyData
        Dim therapyList As zalmeno.happy.TherapyList

        debugTextFileName = ""
        Me.Cursor = Cursors.WaitCursor

        ' The log goes into the ServiceTest subfolder of the debug folder, which is created when
        ' missing.
        debugTextFileName = IO.Path.Combine(debugDir, "ServiceTest")

        If Not Directory.Exists(debugTextFileName) Then
            Directory.CreateDirectory(debugTextFileName)
        End If

        Try

            debugText = DateTime.Now.ToString & "  - DEBUG Infos Happy Webservice Request Download Programme!" & vbCrLf & vbCrLf

            ' Categories come through qhappyClient, while therapy lists and therapy data below go
            ' through this form's serviceclient.
            catList = New zalmeno.happy.CategoryList(qhappyClient.RequestCategories(auth.UserName, zalmeno.happy.CategoryList.SortByOrder.defined), zalmeno.happy.CategoryList.SortByOrder.defined)

            If catList.Count > 0 Then

                debugText = debugText & "Kategorieliste Zalmeno Happy:" & vbCrLf
                ' The lists are indexed from 1 to Count, so their indexers are 1-based.
                For countCat = 1 To catList.Count
                    debugText = debugText & catList(countCat).Name & " [ID=" & catList(countCat).Number.ToString & " /Type=" & catList(countCat).Type.ToString & "]" & vbCrLf
                Next

                debugText = debugText & vbCrLf & "Liste verfügbarer ZalmenoHappy Programme " & vbCrLf

                For countCat = 1 To catList.Count
                    cat = catList(countCat)
                    ' Only categories of type complete or recovery are asked for therapies; every
                    ' other category appears in the first listing only.
                    If cat.Type = zalmeno.happy.CategoryItem.CategoryTypes.complete Or cat.Type = zalmeno.happy.CategoryItem.CategoryTypes.recovery Then
                        therapyList = New zalmeno.happy.TherapyList(serviceclient.RequestTherapies("", cat.Number, cat.SortBy))

                        If Not therapyList Is Nothing Then
                            For countTherapy = 1 To therapyList.Count

                                debugText = debugText & therapyList(countTherapy).Name & " [ID=" & therapyList(countTherapy).Number.ToString & " /Version=" & therapyList(countTherapy).Version.ToString & " /License=" & therapyList(countTherapy).License.ToString & " /FileType=" & therapyList(countTherapy).ContentType.ToString & " /FileLen=" & therapyList(countTherapy).ExpectedContentLength.ToString & " /CreateDate=" & therapyList(countTherapy).LaunchDate.ToString & " /RevisonDate=" & therapyList(countTherapy).RevisionDate.ToString & " /HitCount=" & therapyList(countTherapy).HitCounter.ToString & " /InfoLink=" & therapyList(countTherapy).InfoLink & "]" & vbCrLf

                                ' Each therapy's data is requested with the login and the box
                                ' serial number, so logging a full catalogue makes one service
                                ' call per therapy.
                                therapyData = serviceclient.RequestTherapyData(auth.UserName, auth.UserAuthentication, therapyList(countTherapy).Number, qBox.serialNumber)
                                If Not therapyData Is Nothing Then

                                    ' Content counts as OK only when it is non-empty and flagged
                                    ' valid; every other returned object is logged as FAULT with
                                    ' the same details.
                                    If therapyData.ContentLength > 0 And therapyData.ContentValid Then
                                        'therapy data successfully requested (not checked)
                                        debugText = debugText & "Program Data Content OK -> Data info: " & therapyData.Name & " [ID=" & therapyData.Number.ToString & " /FileType=" & therapyData.ContentType.ToString & " /FileLen=" & therapyData.ContentLength.ToString & " /ContentSampleCount=" & therapyData.SampleCount.ToString & "]" & vbCrLf & vbCrLf

                                    Else
                                        'therapy data request erroneous
                                        debugText = debugText & "Program Data Conten FAULT -> Data info: " & therapyData.Name & " [ID=" & therapyData.Number.ToString & " /FileType=" & therapyData.ContentType.ToString & " /FileLen=" & therapyData.ContentLength.ToString & " /ContentSampleCount=" & therapyData.SampleCount.ToString & "]" & vbCrLf & vbCrLf
                                    End If
                                Else
                                    debugText = debugText & "GetTherapyRequest FAILED" & vbCrLf & vbCrLf
                                End If

                            Next countTherapy
                        Else
                            debugText = debugText & "GetTherapiesRequest FAILED" & vbCrLf & vbCrLf
                        End If
                    End If
                Next countCat

            Else

                debugText = debugText & "GetCategoriesRequest FAILED" & vbCrLf & vbCrLf

            End If

            ' This inner Try reports write errors on its own, so they never reach the SOAP or
            ' general handlers below.
            Try
                ' Encoding.Default is the system's ANSI code page, so the log's umlauts are stored
                ' in that encoding.
                data = System.Text.Encoding.Default.GetBytes(debugText)

                debugTextFileName = debugTextFileName & "\debuginfo.log"
                Dim fs As FileStream
                ' FileMode.Create overwrites debuginfo.log, so it holds only the latest run.
                fs = File.Open(debugTextFileName, FileMode.Create, FileAccess.Write)
                fs.Write(data, 0, data.Length)
                fs.Close()
                fs = Nothing

                MsgBox("Debug Infos zu den vom Webservice angeforderten Daten wurden in die Datei """ & debugTextFileName & """ geschrieben!")
            Catch ex As Exception
                MsgBox("Fehler beim Schreiben der Debug Infos in Datei """ + debugTextFileName + """." + vbCrLf + ex.ToString)
            End Try

        Catch exSoap As SoapException
            ' Display the exception message.
            MsgBox(exSoap.Code.Name & "," & exSoap.Message.ToString, , "An exception has occurred")

        Catch ex As Exception
            ' Any failure during the requests ends the whole run, and no log file is written for
            ' it.
            MsgBox(ex.ToString, , "An exception has occurred")
        Finally
            ' The cursor is restored on every path, whether the run succeeds or fails.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub InitHappyService()
        'erstes Request an den Webservice: initialisiern der Connection und Alias
        Dim retval As zalmeno.happy.ServiceClient.ClientConnectionState
        ' DoEvents handles queued window messages, such as painting the newly shown form, before
        ' the connection call runs.
        Application.DoEvents()
        retval = serviceclient.InitServiceConnection(True)
        ' The service culture is set only when the connection state is ServiceConnected; otherwise
        ' the client stays uninitialized and no error is shown.
        If retval = zalmeno.happy.ServiceClient.ClientConnectionState.ServiceConnected Then
            serviceclient.InitServiceCulture()
        End If
    End Sub


End Class
