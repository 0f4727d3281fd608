Imports PXFLoader

''' <summary>Issue 3: the dialogs mainForm opens, filled and closed through their own controls.</summary>
Public Class DialogJobTests
    Implements IDisposable
    ''' <summary>
    ''' Kept writable because Reopen replaces the form through its ByRef argument, so every test in
    ''' the class keeps working on the current window.
    ''' </summary>
    Private m_form As mainForm

    Public Sub New()
        m_form = OpenMain(1)
        ' Each test counts and indexes the boxes recorded in Seen, so the record starts empty for
        ' every test.
        Seen.Clear()
    End Sub

    ''' <summary>
    ''' The tests change shared values in Others and the saved AccessMode setting, so these are put
    ''' back to station 1 and no mode switching before the window is closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Others.SelectStationItem = "1"
        Others.m_AccessMode = ModeOptionForm.AccessType.NotModeSwitching
        PXFLoader.My.MySettings.Default.AccessMode = 0
        If m_form IsNot Nothing Then CloseMain(m_form)
    End Sub

    ''' <summary>
    ''' Answers the next box of type T: fill sets its controls and returns the button (or tool strip
    ''' button) to press, which is clicked after the answer, so that the boxes it opens are answered too.
    ''' </summary>
    Private Shared Sub AnswerDialog(Of T As Form)(fill As Func(Of T, Object))
        ' The handler reports False when the box is not a T, or when fill gives no button, and
        ' then nothing is recorded or pressed.
        Answer(Function(f)
                   Dim dlg = TryCast(f, T)
                   If dlg Is Nothing Then Return False
                   Dim button = fill(dlg)
                   If button Is Nothing Then Return False
                   Seen.Add(BoxText(f))
                   ' The press is posted to the dialog's message queue instead of run here, so it
                   ' happens only after this handler has returned True.
                   dlg.BeginInvoke(New Action(Sub() button.PerformClick()))
                   Return True
               End Function)
    End Sub

    ''' <summary>
    ''' Reloading between close and open makes the new window read the values that were written to
    ''' the saved settings, not the ones still held in memory.
    ''' </summary>
    Private Shared Sub Reopen(ByRef frm As mainForm)
        CloseMain(frm)
        PXFLoader.My.MySettings.Default.Reload()
        frm = OpenMain(1)
    End Sub

    <Fact>
    Public Sub SingleStationSetsTheStationAndCancelOrEmptyKeepsIt()
        ' The first answer enters an out-of-range station, which produces an error box (Seen(1)),
        ' answered by AnswerAll, and the box opens again for the entry "7". That gives three
        ' recorded boxes before the loop.
        AnswerDialog(Of StationSelect)(Function(d)
                                           d.cmbStation.Text = "300"
                                           Return d.ButtonOK
                                       End Function)
        AnswerAll(DialogResult.OK)
        AnswerDialog(Of StationSelect)(Function(d)
                                           d.cmbStation.Text = "7"
                                           Return d.ButtonOK
                                       End Function)
        m_form.ToolStripMenuItemStationSingle.PerformClick()
        Assert.Contains(Msg("StationSelectError"), Seen(1))
        Assert.Equal("7", Others.SelectStationItem)
        Dim shown As New List(Of String)
        ' The entry "9" is cancelled and the empty entry is confirmed, and neither of them may
        ' change the station. Each pass adds one box, so 3 + 2 = 5. Each time the box opens
        ' showing the kept "7".
        For Each entry In {"9", ""}
            AnswerDialog(Of StationSelect)(Function(d)
                                               shown.Add(d.cmbStation.Text)
                                               d.cmbStation.Text = entry
                                               Return If(entry = "", d.ButtonOK, d.ButtonCancel)
                                           End Function)
            m_form.ToolStripButtonStationSingle.PerformClick()
            Assert.Equal("7", Others.SelectStationItem)
        Next
        Assert.Equal(5, Seen.Count)
        Assert.Equal({"7", "7"}, shown)
    End Sub

    <Fact>
    Public Sub ModeSwitchingNeedsThePasswordAndKeepsTheAccessType()
        ' Each attempt records two boxes, the password input and its message box. Two attempts
        ' therefore leave four entries, with the messages at 1 and 3.
        For Each password In {"wrong", ""}
            AnswerInput(password)
            AnswerAll(DialogResult.OK)
            m_form.ToolStripMenuItemModeOption.PerformClick()
        Next
        Assert.True(Seen.Count = 4, String.Join(" | ", Seen))
        Assert.Contains(Msg("PasswordIsMismatch"), Seen(1))
        Assert.Contains(Msg("PasswordIsEmptyOrCanceled"), Seen(3))
        AnswerInput("YOUR_OPTION_PASSWORD")
        Dim before = False
        AnswerDialog(Of ModeOptionForm)(Function(d)
                                            ' Records the option that is selected when the box
                                            ' opens, which the Dispose reset leaves at no mode
                                            ' switching.
                                            before = d.RadioNotModeSwitching.Checked
                                            d.RadioDoAsk.Checked = True
                                            Return d.ButtonOK
                                        End Function)
        m_form.ToolStripMenuItemModeOption.PerformClick()
        Assert.True(before)
        Assert.Equal(CInt(ModeOptionForm.AccessType.DoAsk), Others.m_AccessMode)
        ' The next start reads it back from the saved settings.
        Others.m_AccessMode = 0
        Reopen(m_form)
        Assert.Equal(CInt(ModeOptionForm.AccessType.DoAsk), Others.m_AccessMode)
    End Sub

    <Fact>
    Public Sub ButtonCellChoosesFromItsComboboxGroupAndSaves()
        Dim grid = m_form.DataGridView1
        Dim r = RowOf("do2t")
        ' Shows every row and scrolls the do2t row into view so the click lands on its cell.
        m_form.ToolStripMenuItemAllList.PerformClick()
        grid.FirstDisplayedScrollingRowIndex = r
        Dim items = Others.xmlComboboxDoc.SelectNodes("//group[@no='1']/item").Cast(Of Xml.XmlElement).ToList
        Dim chosen = items.Last
        ' Makes sure the last choice differs from the current value, so the later equality proves
        ' a change.
        Assert.NotEqual(CLng(chosen.GetAttribute("value")), PC("do2t"))
        Dim listed As String() = Nothing
        AnswerDialog(Of ComboboxSelectForm)(Function(d)
                                                listed = d.ListBoxItem.Items.Cast(Of String).ToArray
                                                ' The list is expected to hold the group's items in
                                                ' document order, so the last index matches chosen.
                                                d.ListBoxItem.SelectedIndex = items.Count - 1
                                                Return d.ButtonOK
                                            End Function)
        ClickCell(grid, "Value", r)
        Application.DoEvents()
        ' Only the choice box appears, and it does not lead to a message box.
        Assert.Equal(1, Seen.Count)
        Assert.Equal(items.Select(Function(i) i.GetAttribute("text")), listed)
        Assert.Equal(CLng(chosen.GetAttribute("value")), PC("do2t"))
        Assert.Equal(chosen.GetAttribute("text"), grid("Value", r).Value)
        Dim file = Path.Combine(Path.GetTempPath(), "pxfloader-dialog.pxf")
        ' Deleting the file first means the lines read at the end can only come from this save.
        If IO.File.Exists(file) Then IO.File.Delete(file)
        AnswerAll(DialogResult.Yes)
        Answer(Function(f) ChooseFile(f, file))
        AnswerAll(DialogResult.OK)
        m_form.SaveToolStripMenuItem.PerformClick()
        Assert.Contains("do2t," & chosen.GetAttribute("value"), IO.File.ReadAllLines(file))
    End Sub

    ''' <summary>Answers a font dialog: picks the family and the size in its lists and presses OK.</summary>
    Private Shared Function ChooseFont(f As Form, family As String, size As String) As Boolean
        For Each choice In {family, size}
            ' Finds a list by the item it should contain, not by its name: the first ListBox
            ' holding the family for the first pass and the size for the second. If none holds it,
            ' First throws.
            Dim list = AllControls(f).OfType(Of ListBox).First(Function(l) l.Items.Cast(Of Object).Any(Function(i) l.GetItemText(i) = choice))
            list.SelectedIndex = Enumerable.Range(0, list.Items.Count).First(Function(i) list.GetItemText(list.Items(i)) = choice)
        Next
        ' The OK button is found by its text, and returning True tells Answer the box was handled.
        AllControls(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub LanguageAndFontsAreKeptForTheNextStart()
        Dim settings = PXFLoader.My.MySettings.Default
        Dim font = settings.Font, prtFont = settings.prtFont
        Dim languages As String() = Nothing
        Try
            ' The answers are given in the order the boxes appear: the options box presses Font,
            ' the font box answers, the options box presses the printer font, the second font box
            ' answers, and then the options box closes with OK.
            AnswerDialog(Of UserOptionsForm)(Function(d)
                                                 languages = d.cmbLanguage.Items.Cast(Of String).ToArray
                                                 d.cmbLanguage.SelectedItem = "Chinese"
                                                 Return d.ButtonFont
                                             End Function)
            Answer(Function(f) ChooseFont(f, "DejaVu Sans Mono", "12"))
            AnswerDialog(Of UserOptionsForm)(Function(d) d.ButtonPrtFont)
            Answer(Function(f) ChooseFont(f, "DejaVu Serif", "10"))
            AnswerDialog(Of UserOptionsForm)(Function(d) d.ButtonOK)
            AnswerAll(DialogResult.OK)
            m_form.ToolStripMenuItemLanguage.PerformClick()
            Assert.Contains(Msg("UserOptionsNextStart"), Seen.Last())
            ' Sorted so the check does not depend on the order the combo lists the languages.
            Assert.Equal({"Chinese", "English"}, languages.OrderBy(Function(l) l))
            ' The values are only asserted after the reload, so they prove the choices were saved
            ' and not just held in memory.
            Reopen(m_form)
            Assert.Equal("Chinese", settings.Language)
            Assert.Equal("DejaVu Sans Mono", settings.Font.Name)
            Assert.Equal(12.0F, settings.Font.SizeInPoints)
            Assert.Equal("DejaVu Serif", settings.prtFont.Name)
        Finally
            ' The saved settings outlive the test, so the language and fonts read before it are
            ' written back even when an assertion fails.
            settings.Language = "English"
            settings.Font = font
            settings.prtFont = prtFont
            settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub VersionShowsNameAndVersion()
        Dim ver = FileVersionInfo.GetVersionInfo(GetType(mainForm).Assembly.Location).FileVersion
        Dim texts As String() = Nothing
        AnswerDialog(Of HelpForm)(Function(d)
                                      texts = {d.LabelName.Text, d.LabelVersion.Text}
                                      Return d.ButtonOK
                                  End Function)
        m_form.HelpToolStripMenuItem2.PerformClick()
        Assert.Equal({Msg("FormTitle"), "Ver:" & ver.Substring(0, ver.Length - 2)}, texts)
        ' Help > help opens this file of the language folder.
        Assert.True(IO.File.Exists(Path.Combine(Others.m_Language, "Help.mht")))
    End Sub

    ''' <summary>The texts drawn in a PDF: the strings of its deflated streams.</summary>
    Private Shared Function PdfText(file As String) As String
        ' The match positions in the decoded text are used as byte offsets into data, so the
        ' decoding must keep one character per byte.
        Dim data = IO.File.ReadAllBytes(file)
        Dim latin = Text.Encoding.GetEncoding(28591)
        ' Starts from the raw file text, so markers such as %%EOF and font names outside
        ' compressed streams can also be found.
        Dim result As New Text.StringBuilder(latin.GetString(data))
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(latin.GetString(data), "stream\r?\n")
            Try
                ' Skips the two header bytes of the zlib-wrapped stream data, because
                ' DeflateStream reads only the raw deflate data that follows them.
                Using z As New IO.Compression.DeflateStream(New MemoryStream(data, m.Index + m.Length + 2, data.Length - m.Index - m.Length - 2), IO.Compression.CompressionMode.Decompress),
                      reader As New StreamReader(z, latin)
                    ' Collects the parenthesized string literals, which is where PDF content
                    ' streams hold the drawn text.
                    For Each s As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(reader.ReadToEnd(), "\(([^)]*)\)")
                        result.Append(s.Groups(1).Value)
                    Next
                End Using
            Catch ex As Exception
            End Try
        Next
        Return result.ToString
    End Function

    <Fact>
    Public Sub ReportPreviewsTheListAndPrintsAPdf()
        ' cups-pdf writes to the job owner's home.
        Dim home = IO.File.ReadLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(p) p(0) = Environment.UserName)(5)
        Dim pdfDir = Path.Combine(home, "PDF")
        ' Lists the PDFs already present so that only a file created by this print is picked up.
        Dim before = If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir, "*.pdf"), {})
        Dim prtFont = Others.m_prtNewFont
        ' A known print font lets the check at the end find its embedded name, which carries a
        ' subset prefix ending in "+".
        Others.m_prtNewFont = New Drawing.Font("DejaVu Serif", 10)
        Dim pages As New List(Of String)
        Try
            For Each item As ToolStripItem In {m_form.ToolStripMenuItemReportOut, m_form.Report}
                AnswerDialog(Of Report)(Function(d)
                                            ' Until the preview shows its page label no button is
                                            ' returned, so the handler reports False.
                                            If d.ToolStripLabelPage.Text = "" Then Return Nothing
                                            pages.Add(d.ToolStripLabelPage.Text)
                                            ' The first pass only previews and closes. The second
                                            ' prints, answers the print dialog with OK, and then
                                            ' closes the preview.
                                            Return If(item Is m_form.Report, d.ToolStripButtonPrint, d.ToolStripButtonClose)
                                        End Function)
                If item Is m_form.Report Then
                    Answer(Function(f) TypeOf f IsNot Report AndAlso Press(f, DialogResult.OK))
                    AnswerDialog(Of Report)(Function(d) d.ToolStripButtonClose)
                End If
                item.PerformClick()
            Next
        Finally
            ' The print font is shared state and is restored even when a pass fails.
            Others.m_prtNewFont = prtFont
        End Try
        Assert.True(Seen.Count = 4, String.Join(" | ", Seen))
        ' Nothing the preview opened is left to keep the program from ending at File > Exit.
        Assert.Equal({CType(m_form, Form)}, Application.OpenForms.Cast(Of Form))
        Assert.Matches("^1 / [1-9][0-9]*$", pages(0))
        ' Both passes must show the same page count, in the form "1 / N".
        Assert.Equal(pages(0), pages(1))
        Dim pdf As String = Nothing
        ' The file may appear before it is complete, so the test polls for up to 300 × 100 ms = 30
        ' s until it is non-empty and has its end marker.
        For i = 1 To 300
            pdf = If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir, "*.pdf").Except(before).FirstOrDefault, Nothing)
            If pdf IsNot Nothing AndAlso New FileInfo(pdf).Length > 0 AndAlso PdfText(pdf).Contains("%%EOF") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(pdf)
        Dim printed = PdfText(pdf)
        Assert.Contains("+DejaVuSerif", printed)
        Assert.Contains("PILC: " & m_form.PILCToolStripStatusLabel.Text.Trim, printed)
        Assert.Contains("SerNo:", printed)
        Assert.Contains("Set value", printed)
    End Sub
End Class
