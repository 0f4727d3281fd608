Imports PXFLoader

''' <summary>Issue 2: the offline jobs of mainForm, started as ModeSelectForm starts it.</summary>
Public Class OfflineJobTests
    Implements IDisposable
    Private ReadOnly m_form As mainForm

    Public Sub New()
        m_form = OpenMain(1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseMain(m_form)
    End Sub

    Private ReadOnly Property Grid As DataGridView
        Get
            Return m_form.DataGridView1
        End Get
    End Property

    Private ReadOnly Property Tree As TreeView
        Get
            ' The group tree is a private field and is read by name.
            Return CType(Field(m_form, "m_groupTreeView"), TreeView)
        End Get
    End Property

    Private Function Cell(abbr As String, Optional column As String = "Value") As Object
        Return Grid(column, RowOf(abbr)).Value
    End Function

    Private Function VisibleRows() As List(Of String)
        ' Lists the abbreviations of the rows the current filter leaves visible.
        Return Enumerable.Range(0, Grid.RowCount).Where(Function(i) Grid.Rows(i).Visible).Select(Function(i) CStr(Grid("AbbrName", i).Value)).ToList()
    End Function

    Private Sub EditValue(abbr As String, text As String, Optional leaveTo As Control = Nothing)
        GridData.EditValue(Grid, abbr, text, leaveTo)
    End Sub

    Private Sub Save(file As String)
        ' The file is deleted first, so its existence afterwards proves this save wrote it.
        If IO.File.Exists(file) Then IO.File.Delete(file)
        ' Answers the confirmation with Yes, the file chooser with the given path, and any message
        ' box with OK.
        AnswerAll(DialogResult.Yes)
        Answer(Function(f) ChooseFile(f, file))
        AnswerAll(DialogResult.OK)
        m_form.SaveToolStripMenuItem.PerformClick()
    End Sub

    Private Sub Load(file As String, Optional menu As ToolStripMenuItem = Nothing)
        AnswerAll(DialogResult.Yes)
        Answer(Function(f) ChooseFile(f, file))
        AnswerAll(DialogResult.OK)
        ' Without a menu the plain file load is used, and the PXR and PXG imports pass their own
        ' menu items.
        If menu Is Nothing Then menu = m_form.LoadToolStripMenuItem
        menu.PerformClick()
    End Sub

    <Fact>
    Public Sub StartFillsTreeGridAndLanguageTexts()
        Dim tip = ""
        Assert.Equal(Others.m_dataTable.Rows.Count, Grid.RowCount)
        Assert.Equal(GetXMLItem("gridAbbrName", tip), Grid.Columns("AbbrName").HeaderText)
        Assert.Equal(GetXMLItem("FileToolStripMenuItem", tip), m_form.FileToolStripMenuItem.Text)
        ' Checks that the tree root and the grid values are filled in once the window is open.
        Assert.Equal("All parameters", Tree.Nodes(0).Text)
        Assert.Equal("100.0", Cell("SV"))
        Assert.Equal("PXF*", m_form.PILCToolStripStatusLabel.Text.Trim())
    End Sub

    <Fact>
    Public Sub TreeAndViewMenusFilterTheRows()
        ' The second child of the root carries the tag "002" and leaves only the rows of that
        ' group visible.
        Tree.SelectedNode = Tree.Nodes(0).Nodes(1)
        Assert.Equal("002", Tree.SelectedNode.Tag)
        Dim rows = VisibleRows()
        Assert.Contains("PVt", rows)
        Assert.DoesNotContain("SV", rows)
        m_form.ToolStripMenuItemAllList.PerformClick()
        Assert.Contains("SV", VisibleRows())
        EditValue("SV", "200")
        ' After SV is changed it is the only updated row. No row is in error, so the error list is
        ' empty and the combined list again holds only SV.
        m_form.ToolStripMenuItemUpdateList.PerformClick()
        Assert.Equal({"SV"}, VisibleRows())
        m_form.ToolStripMenuItemErrorList.PerformClick()
        Assert.Empty(VisibleRows())
        m_form.ToolStripMenuItemUAndEList.PerformClick()
        Assert.Equal({"SV"}, VisibleRows())
        m_form.ToolStripButtonUpdateList.PerformClick()
        Assert.Equal({"SV"}, VisibleRows())
        Assert.Equal("1", m_form.StatusStripUpdate.Text.Trim())
    End Sub

    <Fact>
    Public Sub NumericValueIsConvertedAndRangeChecked()
        EditValue("SV", "123.44")
        ' The value is kept with one decimal, and PC stores it scaled by ten. For example, 123.44
        ' is shown as "123.4" and stored as 1234.
        Assert.Equal("123.4", Cell("SV"))
        Assert.Equal(1234L, PC("SV"))
        ' Two message boxes follow: one for the out-of-range 500 and one for the empty entry.
        ' Neither changes the stored value.
        AnswerAll(DialogResult.OK, 2)
        EditValue("SV", "500")
        Assert.Contains(Msg("errorInput3"), Seen.Last())
        EditValue("SV", "")
        Assert.Contains(Msg("errorInput1"), Seen.Last())
        Assert.Equal(1234L, PC("SV"))
        Assert.Equal("123.4", Cell("SV"))
    End Sub

    <Fact>
    Public Sub ComboChoicesChangeTheDependentRanges()
        Dim types = CType(Grid("Value", RowOf("PVt")), DataGridViewComboBoxCell).Items
        ' Choosing input type 2 changes the PVF value to 500.0 and, with the alarm type choice
        ' below, changes the AL1 A1-L range.
        EditValue("PVt", CStr(types(2)))
        Assert.Equal(2L, PC("PVt"))
        Assert.Equal("500.0", Cell("PVF"))
        Dim limits = Cell("AL1 A1-L", "Range")
        Dim alarms = CType(Grid("Value", RowOf("A1tP")), DataGridViewComboBoxCell).Items
        ' This choice is left by a click on the group tree.
        EditValue("A1tP", CStr(alarms(5)), Tree)
        Assert.Equal(5L, PC("A1tP"))
        Assert.NotEqual(limits, Cell("AL1 A1-L", "Range"))
        ' The high limit 300.0 now lies outside the deviation range: the error count follows.
        Assert.Equal("1", m_form.StatusStripError.Text.Trim())
    End Sub

    <Fact>
    Public Sub MaskCheckBoxFlipsItsBitInTheDpRow()
        Dim before = PC("dSP1")
        ' Clicking the Mask cell flips the bit of value 2 in dSP1 and clears the check box, so it
        ' must have been checked before.
        ClickCell(Grid, "Mask", RowOf("MAN"))
        Assert.Equal(before Xor 2L, PC("dSP1"))
        Assert.False(CBool(Cell("MAN", "Mask")))
    End Sub

    <Fact>
    Public Sub SaveWritesAFileThatLoadsBack()
        Dim file = Path.Combine(Path.GetTempPath(), "pxfloader-test.pxf")
        EditValue("SV", "222.2")
        EditValue("MAN", CStr(CType(Grid("Value", RowOf("MAN")), DataGridViewComboBoxCell).Items(1)))
        Save(file)
        Dim lines = IO.File.ReadAllLines(file)
        Assert.Contains(Others.CONSTVER1, lines(0))
        ' The saved value is stored scaled by ten: 222.2 is written as "SV,2222".
        Assert.Contains("SV,2222", lines)
        ' The values are changed before loading, so the asserts after the load show that the file
        ' restored them.
        EditValue("SV", "100")
        EditValue("MAN", CStr(CType(Grid("Value", RowOf("MAN")), DataGridViewComboBoxCell).Items(0)))
        Load(file)
        Assert.Equal(2222L, PC("SV"))
        Assert.Equal("222.2", Cell("SV"))
        Assert.Equal(CType(Grid("Value", RowOf("MAN")), DataGridViewComboBoxCell).Items(1), Cell("MAN"))
        ' A value that is no number ends the load, and the file is closed: it can be written again.
        IO.File.WriteAllLines(file, lines.Take(4).Concat({"SV,x"}))
        Load(file)
        Assert.Equal(2222L, PC("SV"))
        ' A file without the header is refused.
        IO.File.WriteAllLines(file, {"SV,1"})
        Load(file)
        Assert.Contains(Msg("loadErrorMessage1"), Seen.Last())
        Assert.Equal(2222L, PC("SV"))
    End Sub

    <Fact>
    Public Sub SaveIsRefusedForErrorRowsAndOutputsOldFirmwareLacks()
        Dim file = Path.Combine(Path.GetTempPath(), "pxfloader-refused.pxf")
        ' Alarm type 5 puts the A1-H row in error, so saving stops with a message naming that row,
        ' before any file is chosen.
        EditValue("A1tP", CStr(CType(Grid("Value", RowOf("A1tP")), DataGridViewComboBoxCell).Items(5)))
        AnswerAll(DialogResult.Yes)
        AnswerAll(DialogResult.OK)
        m_form.SaveToolStripMenuItem.PerformClick()
        Assert.False(IO.File.Exists(file))
        Assert.Contains(Msg("errorInput4"), Seen.Last())
        Assert.Contains("A1-H", Seen.Last())
        EditValue("A1tP", CStr(CType(Grid("Value", RowOf("A1tP")), DataGridViewComboBoxCell).Items(1)))
        ' The error is cleared and do1t is given a raw value of 110. With firmware "F09 " the save
        ' is refused with a message naming do1t.
        Others.m_dataTable.Rows(RowOf("do1t"))("PCValue") = 110
        Others.FirmwareVersion = "F09 "
        Try
            AnswerAll(DialogResult.Yes)
            AnswerAll(DialogResult.OK)
            m_form.SaveToolStripMenuItem.PerformClick()
        Finally
            ' The firmware version is shared state and is reset even when the save throws.
            Others.FirmwareVersion = ""
        End Try
        Assert.False(IO.File.Exists(file))
        Assert.Contains(Msg("f9Message1"), Seen.Last())
        Assert.Contains("do1t", Seen.Last())
    End Sub

    <Fact>
    Public Sub PxrAndPxgImportsConvertThroughTheirTables()
        Dim file = Path.Combine(Path.GetTempPath(), "pxfloader-test.pxr")
        ' The PXR lines are converted into grid values: SV shows "150.5", and the "I" line sets
        ' the row abbreviated "i" to 300.
        IO.File.WriteAllLines(file, {"INPT,2", "UNIT,0", "DP,1", "PVLO,0", "PVHI,400", "SV,150.5", "I,300"}, Text.Encoding.ASCII)
        Load(file, m_form.PXRToolStripMenuItem)
        Assert.Equal("150.5", Cell("SV"))
        Assert.Equal(300L, PC("i"))
        file = Path.ChangeExtension(file, ".pxg")
        IO.File.WriteAllLines(file, {"INPT,2", "UNIT,0", "DP,1", "PVLO,0", "PVHI,400", "SV,250.5"}, Text.Encoding.ASCII)
        Load(file, m_form.PXGToolStripMenuItem)
        Assert.Equal("250.5", Cell("SV"))
    End Sub

    <Fact>
    Public Sub CommunicationMenusKeepOneRateAndParity()
        m_form.ToolStripMenuItemBR9600.PerformClick()
        m_form.ToolStripMenuItemPTEven.PerformClick()
        ' Each rate and each parity item is checked alone; picking one unchecks the others.
        Assert.True(m_form.ToolStripMenuItemBR9600.Checked And Not m_form.ToolStripMenuItemBR38400.Checked)
        Assert.True(m_form.ToolStripMenuItemPTEven.Checked And Not m_form.ToolStripMenuItemPTNone.Checked)
        Others.SelectStationItem = "5"
        AnswerAll(DialogResult.OK)
        ' Communication setup resets the rate to 38400, the parity to none and the station to "1",
        ' even though "5" was set before it.
        m_form.ToolStripMenuItemCommSet.PerformClick()
        Assert.True(m_form.ToolStripMenuItemBR38400.Checked And Not m_form.ToolStripMenuItemBR9600.Checked)
        Assert.True(m_form.ToolStripMenuItemPTNone.Checked And Not m_form.ToolStripMenuItemPTEven.Checked)
        Assert.Equal("1", Others.SelectStationItem)
        ' The port list holds one entry for each serial port name the system reports.
        Assert.Equal(IO.Ports.SerialPort.GetPortNames().Length, m_form.cmbPortName.Items.Count)
    End Sub
End Class

''' <summary>Issue 2: File > Exit, and what the next start restores.</summary>
Public Class ExitTests
    <Fact>
    Public Sub ExitAsksAndSavesTheSettingsTheNextStartRestores()
        Dim frm = OpenMain(1)
        frm.ToolStripMenuItemBR19200.PerformClick()
        frm.ToolStripMenuItemPTOdd.PerformClick()
        frm.cmbPortName.Text = "/dev/ttyTEST"
        ' Answering No keeps the window open, while Yes closes it and saves the settings.
        AnswerAll(DialogResult.No)
        frm.ExitToolStripMenuItem.PerformClick()
        Assert.False(frm.IsDisposed)
        Assert.Contains(Msg("CloseConfirmMessage"), Seen.Last())
        AnswerAll(DialogResult.Yes)
        frm.ExitToolStripMenuItem.PerformClick()
        Assert.True(frm.IsDisposed)
        ' The next start reads the saved file.
        PXFLoader.My.MySettings.Default.Reload()
        Assert.Equal(19200, PXFLoader.My.MySettings.Default.Baudrate)
        Assert.NotNull(PXFLoader.My.MySettings.Default.Font)
        frm = OpenMain(1)
        Try
            Assert.True(frm.ToolStripMenuItemBR19200.Checked)
            Assert.True(frm.ToolStripMenuItemPTOdd.Checked)
            Assert.Equal("/dev/ttyTEST", frm.cmbPortName.Text)
        Finally
            ' Resets the communication settings before closing, so later tests start from the
            ' default rate and parity.
            frm.ToolStripMenuItemCommSet.PerformClick()
            CloseMain(frm)
        End Try
    End Sub
End Class

''' <summary>Issue 2: PXR offline, and the refused second copy.</summary>
Public Class PxrStartTests
    <Fact>
    Public Sub PxrOfflineOpensWithPxrDataAndItsTree()
        ' The argument 0 opens the PXR offline mode instead of the mode 1 used by the other tests.
        Dim frm = OpenMain(0)
        Try
            Assert.True(Others.m_PXRMode)
            Assert.Equal(Others.m_dataTable.Rows.Count, frm.DataGridView1.RowCount)
            Assert.False(frm.PXGToolStripMenuItem.Enabled)
            Assert.True(CType(Field(frm, "m_groupTreeView"), TreeView).Nodes.Count > 0)
            Assert.Contains("DispName", Others.m_dataTable.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ASecondCopyIsRefusedWithItsMessage()
        Start()
        Dim log = Path.Combine(Dir, "PXFLoader.log")
        ' The first copy is given 3 s to start before the second copy is launched.
        Dim first = Process.Start(New ProcessStartInfo(Path.Combine(Dir, "PXFLoader"), "PXFLoader.exe") With {.WorkingDirectory = Dir, .UseShellExecute = False})
        Dim second As Process = Nothing
        Try
            Threading.Thread.Sleep(3000)
            ' Started from another folder, it still finds its language files beside it.
            second = Process.Start(New ProcessStartInfo(Path.Combine(Dir, "PXFLoader"), Path.Combine(Dir, "PXFLoader.exe")) With {.WorkingDirectory = Path.GetTempPath(), .UseShellExecute = False})
            Dim refused = False
            ' The test polls the log for up to 100 × 100 ms = 10 s for the refusal message, and
            ' the first copy must still be running afterwards.
            For i = 1 To 100
                refused = IO.File.Exists(log) AndAlso IO.File.ReadAllText(log).Contains(Msg("DiagnosticsProcess"))
                If refused Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.True(refused)
            Assert.False(first.HasExited)
        Finally
            ' Both processes are ended even when an assertion fails, so no copy is left running
            ' for later tests.
            first.Kill()
            If second IsNot Nothing AndAlso Not second.HasExited Then second.Kill()
        End Try
    End Sub
End Class
