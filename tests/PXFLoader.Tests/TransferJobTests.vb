Imports PXFLoader

''' <summary>
''' Issue 4: the transfer jobs of mainForm, run through the controller stand-in (stubs/bin/ControllerStub.exe),
''' which each test starts on a link in /tmp and stops after.
''' </summary>
Public Class TransferJobTests
    Implements IDisposable
    ''' <summary>
    ''' The opened form, the controller stub process, the link path it serves and its collected
    ''' stderr; s_count is shared, so every Open in this process picks a fresh link name.
    ''' </summary>
    Private m_form As mainForm
    Private m_stub As Process
    Private m_link As String
    Private ReadOnly m_log As New Text.StringBuilder
    Private Shared s_count As Integer

    ''' <summary>Starts the stand-in with the given options, and opens mainForm on it.</summary>
    Private Sub Open(modeSelect As Integer, Optional stubArgs As String = "")
        s_count += 1
        ' Process id plus counter keeps link and dump paths apart between tests and between test
        ' processes.
        m_link = "/tmp/pxf-tty-" & Process.GetCurrentProcess().Id & "-" & s_count
        Dim d = New DirectoryInfo(TestApp.Dir)
        ' Walks up from the test output directory to the first one holding
        ' stubs/bin/ControllerStub.exe.
        While Not File.Exists(Path.Combine(d.FullName, "stubs", "bin", "ControllerStub.exe"))
            d = d.Parent
        End While
        ' The stub runs under mono, serving the link and writing its registers to the .dump file;
        ' stubArgs adds options such as --mode, --missing, --version or --stations.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(d.FullName, "stubs", "bin", "ControllerStub.exe") & """ --link " & m_link &
                                        " --dump " & m_link & ".dump " & stubArgs) With {.UseShellExecute = False, .RedirectStandardError = True}
        m_stub = Process.Start(psi)
        ' Stderr lines arrive on another thread, so the appends and Log's read share one lock; the
        ' write lines the tests look for are read back from this log.
        AddHandler m_stub.ErrorDataReceived, Sub(s, e)
                                                 SyncLock m_log
                                                     m_log.AppendLine(e.Data)
                                                 End SyncLock
                                             End Sub
        m_stub.BeginErrorReadLine()
        ' Waits up to 100 × 100 ms, 10 seconds, for the dump file; the assert then requires the
        ' link itself.
        For i = 1 To 100
            If File.Exists(m_link & ".dump") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(File.Exists(m_link), "stand-in did not start: " & Log())
        ' Mode 2 connects while the form loads, to the saved port.
        PXFLoader.My.MySettings.Default.SerialPort = m_link
        Seen.Clear()
        m_form = OpenMain(modeSelect)
        ' The form's jobs open the port named here.
        m_form.cmbPortName.Text = m_link
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the form first, answering its Exit question, then resets the shared Others fields
        ' these tests change, so the next test starts with NotModeSwitching and station 1.
        If m_form IsNot Nothing Then CloseMain(m_form)
        Others.m_AccessMode = ModeOptionForm.AccessType.NotModeSwitching
        Others.SelectStationItem = "1"
        If m_stub IsNot Nothing Then
            ' SIGTERM through kill, then up to 5 seconds for the stub to end before its dump file
            ' is removed.
            Process.Start("kill", "-TERM " & m_stub.Id).WaitForExit()
            m_stub.WaitForExit(5000)
            File.Delete(m_link & ".dump")
        End If
    End Sub

    Private Function Log() As String
        SyncLock m_log
            Return m_log.ToString
        End SyncLock
    End Function

    ''' <summary>The stand-in's registers of a station, from its --dump file: its mode's set and the common ones.</summary>
    Private Function Registers(Optional station As Integer = 1) As Dictionary(Of Integer, Integer)
        ' Each dump line splits into station, set, register and value; only lines of the given
        ' station stay.
        Dim lines = File.ReadAllLines(m_link & ".dump").Select(Function(l) l.Split(","c)).Where(Function(p) CInt(p(0)) = station).ToList
        ' The station counts as in PXR mode when the COM set holds 1 at register 49251.
        Dim pxr = lines.Any(Function(p) p(1) = "COM" AndAlso p(2) = "49251" AndAlso p(3) = "1")
        ' The stand-in serves a register from the common set before the mode's set.
        Return lines.Where(Function(p) p(1) = "COM" OrElse p(1) = If(pxr, "PXR", "PXF")).GroupBy(Function(p) CInt(p(2))).ToDictionary(Function(g) g.Key, Function(g) CInt(g.First()(3)))
    End Function

    ''' <summary>Rows whose register value (as the program's GetGridValueByAdress gives it) differs from the station's.</summary>
    Private Function Differences(Optional station As Integer = 1) As List(Of String)
        Dim regs = Registers(station)
        Dim diff As New List(Of String)
        For Each r As DataRow In Others.m_dataTable.Rows
            ' Address 99999 marks a row with no register, so it is skipped.
            Dim addr = CLng(r("Adress"))
            If addr = 99999 Then Continue For
            ' Reflection copies by-reference parameters back into the argument array, so the value
            ' read comes back in args(1).
            Dim args As Object() = {addr, 0L}
            CallPrivate(m_form, "GetGridValueByAdress", args)
            ' Only the low 16 bits are compared, as a register holds one word; a register absent
            ' from the dump also counts, listed as e.g. "SV@40001".
            If Not regs.ContainsKey(addr) OrElse (CLng(args(1)) And &HFFFF) <> regs(addr) Then diff.Add(r("AbbrName") & "@" & addr)
        Next
        Return diff
    End Function

    Private Sub EditValue(abbr As String, text As String)
        GridData.EditValue(m_form.DataGridView1, abbr, text)
    End Sub

    ''' <summary>Clicks an item and asserts that the boxes it showed were exactly the given messages (by name) and the port is closed.</summary>
    Private Sub Run(item As ToolStripItem, ParamArray messages() As String)
        ' Only the boxes this click shows are counted; an empty name accepts any text, but the
        ' number of boxes must match exactly.
        Seen.Clear()
        item.PerformClick()
        Application.DoEvents()
        ' Every job, successful or failed, must leave the port closed.
        Assert.False(m_form.SerialPort1.IsOpen, "port left open")
        Assert.True(Seen.Count = messages.Length, "boxes: " & String.Join(" | ", Seen))
        For i = 0 To messages.Length - 1
            If messages(i) <> "" Then Assert.Contains(Msg(messages(i)), Seen(i))
        Next
    End Sub

    <Fact>
    Public Sub UpLoadReadsEveryParameterAndLotAndSerial()
        Open(1)
        EditValue("SV", "123.4")
        ' One Yes for the confirm question and one OK for the result box; any box left unanswered
        ' would be cancelled by the timer.
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "uploadMessage")
        ' The upload replaced the edited 123.4: SV holds 1000 from the station, and no row differs
        ' from it.
        Assert.Equal(1000L, Others.m_dataTable.Rows(RowOf("SV"))("PCValue"))
        Assert.Empty(Differences())
        Assert.Equal("LOT-STUB-0001".PadRight(20), m_form.PILCToolStripStatusLabel.Text)
        Assert.Equal("STUB000001", m_form.SerNoToolStripStatusLabel.Text)
        ' With 9600 and Even parity two uploads in a row read too; then the defaults are put back.
        m_form.ToolStripMenuItemBR9600.PerformClick()
        m_form.ToolStripMenuItemPTEven.PerformClick()
        ' Each pass needs its own Yes and OK, as every queued answer is used once.
        For i = 1 To 2
            AnswerAll(DialogResult.Yes)
            AnswerAll(DialogResult.OK)
            Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "uploadMessage")
        Next
        m_form.ToolStripMenuItemBR38400.PerformClick()
        m_form.ToolStripMenuItemPTNone.PerformClick()
    End Sub

    <Fact>
    Public Sub DownLoadWritesCheckBlockFirstThenTheGrid()
        Open(1)
        EditValue("SV", "123.4")
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.DownLoadToolStripMenuItem, "DownLoadConfirmMessage", "downloadMessage")
        ' 123.4 with one decimal is written as 1234 to register 40001.
        Assert.Equal(1234, Registers()(40001))
        Assert.Empty(Differences())
        ' The first data write (not the busy, LED, maintenance or flag register) is the check block.
        Dim writes = Log().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.Contains(" write ") AndAlso
            Not {"40908", "40900", "40525", "49251"}.Any(Function(r) l.Contains(" write " & r & " ")))
        Assert.Contains("write 40341 x11", writes.First)
    End Sub

    <Fact>
    Public Sub CompareMarksRowsThatDiffer()
        Open(1)
        EditValue("SV", "123.4")
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.ToolStripMenuItemComparePXF, "CompareConfirmMessage", "compareMessage")
        Dim grid = m_form.DataGridView1
        ' A row counts as marked when its Name cell has a tooltip; SV's tooltip holds the
        ' station's 1000 against the grid's 1234, and its colour is the second m_BKColor entry.
        Dim marked = Enumerable.Range(0, grid.RowCount).Where(Function(i) grid("Name", i).ToolTipText <> "").ToList
        Assert.Equal({RowOf("SV")}, marked)
        Assert.Equal("1000", grid("Name", RowOf("SV")).ToolTipText)
        Assert.Equal(CType(Field(m_form, "m_BKColor"), Drawing.Color())(1), grid("Name", RowOf("SV")).Style.BackColor)
        ' Compare > Compare List shows the marked rows alone.
        m_form.ToolStripMenuItemCList.PerformClick()
        Assert.Equal({RowOf("SV")}, Enumerable.Range(0, grid.RowCount).Where(Function(i) grid.Rows(i).Visible).ToList)
    End Sub

    <Fact>
    Public Sub ReadModeOpensInTheStationsModeAndUploads()
        ' Mode 2 connects while loading, here to a stub started in PXR mode.
        Open(2, "--mode pxr")
        ' Twenty rounds of message processing let the load-time connection and upload finish
        ' before the checks.
        For i = 1 To 20
            Application.DoEvents()
        Next
        Assert.True(Others.m_PXRMode)
        Assert.True(RowOf("CtRL") >= 0)
        Assert.Empty(Differences())
        Assert.Equal("STUB000001", m_form.SerNoToolStripStatusLabel.Text)
        Assert.True(Seen.Count = 0, "boxes: " & String.Join(" | ", Seen))
    End Sub

    <Fact>
    Public Sub SwitchModeSwitchesTheStationAndTheNextUploadSeesIt()
        Open(1)
        ' The first box is the InputBox, so its name in Run is empty and its text unchecked; the
        ' Yes and OK answer the mismatch question and the switch result.
        AnswerInput("PASSWORD_PLACEHOLDER")
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.ToolStripMenuItemMode, "", "PXFModeMismatch2", "PXModeSwitchOK")
        Assert.Equal(1, Registers()(49251))
        Assert.Equal(0, Registers()(40530))
        ' The next upload, refusing another mode, now finds the station in PXR mode.
        Others.m_AccessMode = ModeOptionForm.AccessType.DoError
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "PXFModeMismatch1")
    End Sub

    <Fact>
    Public Sub AccessTypesOnAStationInTheOtherMode()
        ' The program runs in PXF mode against a stub started in PXR mode.
        Open(1, "--mode pxr")
        ' Refused with its message.
        Others.m_AccessMode = ModeOptionForm.AccessType.DoError
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "PXFModeMismatch1")
        Assert.Equal(1, Registers()(49251))
        ' The flag switched for the transfer and put back.
        Others.m_AccessMode = ModeOptionForm.AccessType.NotModeSwitching
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "uploadMessage")
        ' The log shows 0 written to 49251 for the transfer, while the dump still holds 1
        ' afterward.
        Assert.Contains("write 49251 x1 =00 00", Log())
        Assert.Equal(1, Registers()(49251))
        ' DownLoad, too, puts the station's own flag back.
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.DownLoadToolStripMenuItem, "DownLoadConfirmMessage", "downloadMessage")
        Assert.Equal(1, Registers()(49251))
        ' Asked, and switched.
        Others.m_AccessMode = ModeOptionForm.AccessType.DoAsk
        ' DoAsk adds a switch question and a switch result, hence two of each answer.
        AnswerAll(DialogResult.Yes, 2)
        AnswerAll(DialogResult.OK, 2)
        Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "PXFModeMismatch2", "PXModeSwitchOK", "uploadMessage")
        ' After this switch the flag is 0 and 40530 is 1, the reverse of the switch into PXR mode
        ' in the test above.
        Assert.Equal(0, Registers()(49251))
        Assert.Equal(1, Registers()(40530))
    End Sub

    <Fact>
    Public Sub AFailedTransferOnAStationInTheOtherModeIsNoSuccess()
        ' --missing 40005 makes the stub refuse that register with exception code 2, so both jobs
        ' fail partway.
        Open(1, "--mode pxr --missing 40005")
        ' Each job, though it fails, must leave the flag at 1.
        For Each item In {m_form.UpLoadToolStripMenuItem, m_form.DownLoadToolStripMenuItem}
            AnswerAll(DialogResult.Yes)
            AnswerAll(DialogResult.OK)
            Run(item, If(item Is m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "DownLoadConfirmMessage"), "errorCODE2")
            Assert.Equal(1, Registers()(49251))
        Next
    End Sub

    <Fact>
    Public Sub OldFirmwareSkipsItsMissingRegisterAndKeepsTheOthersInPlace()
        ' SLPU (40006) came with F13: an F12 station's tiM1 (40007) is read and written at its own register.
        Open(1, "--version F12")
        ' The grid's 2.00 is replaced by the uploaded 90; the second edit is downloaded as 120, 2
        ' × 60, to 40007, while 40006 keeps 100.
        EditValue("tiM1", "2.00")
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", "uploadMessage")
        Assert.Equal(90L, PC("tiM1"))
        EditValue("tiM1", "2.00")
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.DownLoadToolStripMenuItem, "DownLoadConfirmMessage", "downloadMessage")
        Assert.Equal(120, Registers()(40007))
        Assert.Equal(100, Registers()(40006))
    End Sub

    <Fact>
    Public Sub MultiStationDownLoadGivesOneResultEach()
        Open(1, "--stations 1,2")
        EditValue("SV", "123.4")
        Dim results As String() = Nothing
        ' Finds the MultiStation form, checks the first two stations and clicks DownLoad through
        ' BeginInvoke, so the click runs after this handler has returned and been dequeued.
        Answer(Function(f)
                   Dim multi = TryCast(f, MultiStation)
                   If multi Is Nothing Then Return False
                   multi.ListViewStation.Items(0).Checked = True
                   multi.ListViewStation.Items(1).Checked = True
                   multi.BeginInvoke(New Action(AddressOf multi.ButtonDownLoad.PerformClick))
                   Return True
               End Function)
        AnswerAll(DialogResult.Yes)
        ' Returns False, so the timer tries again, until ButtonClose is enabled when the run ends;
        ' then it reads each station's result column and closes the form.
        Answer(Function(f)
                   Dim multi = TryCast(f, MultiStation)
                   If multi Is Nothing OrElse Not multi.ButtonClose.Enabled Then Return False
                   results = multi.ListViewStation.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray
                   Return Press(f, DialogResult.Cancel)
               End Function)
        ' The empty name matches the MultiStation form itself, the second box counted.
        Run(m_form.ToolStripMenuItemStationMulti, "DownLoadConfirmMessage", "")
        ' Both checked stations report MultiStationOK, and the third, unchecked row has no result.
        Assert.Equal({Msg("MultiStationOK"), Msg("MultiStationOK"), ""}, results.Take(3))
        Assert.Equal(1234, Registers(1)(40001))
        Assert.Equal(1234, Registers(2)(40001))
    End Sub

    <Theory>
    <InlineData(1, "", "no port", "SerialPortMessage")>
    <InlineData(1, "", "2", "errorDataAnswer")>
    <InlineData(1, "--missing 40005", "1", "errorCODE2")>
    <InlineData(0, "--version F12", "1", "PXRMoedIsNotSupported")>
    Public Sub ErrorPathShowsItsMessageAndClosesThePort(modeSelect As Integer, stubArgs As String, station As String, message As String)
        Open(modeSelect, stubArgs)
        ' "no port" empties the port name; otherwise the given station is selected, and Dispose
        ' sets it back to 1.
        If station = "no port" Then m_form.cmbPortName.Text = "" Else Others.SelectStationItem = station
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        Run(m_form.UpLoadToolStripMenuItem, "UpLoadConfirmMessage", message)
    End Sub
End Class
