' Moves parameter values between the form's data table, files on disk and a device on SerialPort1.
' Loading reads a four-line header and then abbreviation,value lines into m_dataTable through
' m_AbbrNameHashtable, after which the load handler reruns the form's recalculation and
' grid-marking steps; saving writes the same layout back, or writes a tab-aligned text report of
' DataGridView1. Receiving groups consecutive known addresses between m_minAdress and m_maxAdress
' into blocks, sends one read request per block through m_sendMBC and RcvSendRetry, and hands each
' returned word to the grid. Files are read and written in the encoding named by EncodingCode, and
' the event handlers show errors through MessageOutPut instead of letting them escape.
' SetEnvironment fills menu, button and label texts from GetXMLItem.
Imports System.IO
Imports System.Text

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when the header checks pass and the data lines are read to the end of the
    ''' file; each failure is shown through MessageOutPut and gives False. Values go into
    ''' m_dataTable as each line is read.
    ''' </summary>
    Private Function CSVToDataGrid(ByVal fName As String, ByVal dGrid As DataGridView) As Boolean

        Dim ret As Boolean

        Dim strBuff As String = ""
        Dim strCSV As String = ""
        Dim strVersion As String = ""
        Dim RowNum As Integer

        Dim sr As StreamReader

        Dim splitChr() As String
        Dim splitW() As String


        Try
            ret = False
            sr = New StreamReader(fName, System.Text.Encoding.GetEncoding(EncodingCode))

            '確認(1行目)
            strBuff = sr.ReadLine
            ' The four header lines must come in this order: a line containing CONSTVER1, then
            ' "PILC:", "SerNo:" and "Ver:". If the file has fewer than four lines, ReadLine
            ' returns Nothing and Contains throws; the Catch closes the file, reports it and the
            ' function returns False.
            If strBuff.Contains(CONSTVER1) = False Then
                sr.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage1"), MsgLvl.err_fatal)
                Return False
            End If


            '確認(2行目)
            strCSV = sr.ReadLine
            If strCSV.Contains("PILC:") = False Then
                sr.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage2"), MsgLvl.err_fatal)
                Return False
            End If

            '確認(3行目)
            strVersion = sr.ReadLine
            If strVersion.Contains("SerNo:") = False Then
                sr.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage3"), MsgLvl.err_fatal)
                Return False
            End If

            '確認(4行目)
            strBuff = sr.ReadLine
            If strBuff.Contains("Ver:") = False Then
                sr.Close()
                MessageOutPut(GetXMLMessage("loadErrorMessage4"), MsgLvl.err_fatal)
                Return False
            End If

            ' The text after the first colon of the PILC line is shown in a fixed 20-character
            ' label: "PILC: AB" gives "AB" followed by 18 spaces, a longer value is cut to 20
            ' characters, and "PILC:X:Y" keeps only "X".
            splitW = strCSV.Split(":")
            If splitW.Length >= 2 Then
                Me.PILCToolStripStatusLabel.Text = (splitW(1).Trim + Space(20)).Substring(0, 20)
            Else
                Me.PILCToolStripStatusLabel.Text = Space(20)
            End If

            ' The SerNo line is handled the same way with a width of 10; the Ver line is only
            ' checked and its content is not used.
            splitW = strVersion.Split(":")
            If splitW.Length >= 2 Then

                Me.SerNoToolStripStatusLabel.Text = (splitW(1).Trim + Space(10)).Substring(0, 10)
            Else
                Me.SerNoToolStripStatusLabel.Text = Space(10)
            End If

            ' The loop condition is never true, so the loop ends only when ReadLine returns
            ' Nothing at the end of the file, or when an exception is thrown.
            Do
                strBuff = sr.ReadLine
                If strBuff Is Nothing Then
                    Exit Do
                End If
                splitChr = strBuff.Split(",")
                ' Only lines with exactly two comma-separated fields are used; blank lines, lines
                ' with extra commas and abbreviations missing from m_AbbrNameHashtable are skipped
                ' without a message. The hashtable gives the row index in m_dataTable for an
                ' abbreviation.
                If splitChr.Length = 2 Then
                    If Not m_AbbrNameHashtable(splitChr(0)) Is Nothing Then
                        RowNum = CType(m_AbbrNameHashtable(splitChr(0)), Integer)
                        ' CLng throws on a value that is not a number, which ends the load through
                        ' the Catch and returns False with the rows read before it already
                        ' changed.
                        m_dataTable.Rows(RowNum).Item("PCValue") = CLng(splitChr(1))

                    End If
                End If


            Loop Until 1 = 2
            sr.Close()
            ret = True
        Catch ex As Exception
            ' sr is still Nothing when opening the file itself failed, for example for a missing
            ' file or an encoding name that GetEncoding does not know.
            If Not sr Is Nothing Then sr.Close()
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Writes the parameter file that CSVToDataGrid reads. Errors are passed to the caller, which
    ''' shows them and reports no success.
    ''' </summary>
    Private Sub SaveCsv(ByVal fName As String)
        Dim strBuff As String = ""

        Dim sw As StreamWriter
        Dim i As Integer
        Dim ver As String = ""

        ' The file is created or overwritten before the Try, so a failure to open it goes to the
        ' caller without passing through the Catch below.
        sw = New StreamWriter(fName, False, System.Text.Encoding.GetEncoding(EncodingCode))
        Try

            strBuff = CONSTVER & vbCrLf
            sw.Write(strBuff)

            ' Trim removes the padding that CSVToDataGrid added to fit the status labels.
            strBuff = "PILC:" & Me.PILCToolStripStatusLabel.Text.Trim & vbCrLf
            sw.Write(strBuff)

            strBuff = "SerNo:" & Me.SerNoToolStripStatusLabel.Text.Trim & vbCrLf
            sw.Write(strBuff)

            ' The Ver line joins the values fetched for VER1 to VER4 with no separator between
            ' them.
            GetGridValueByAbbrName("VER1", ver)
            strBuff = "Ver:" & ver
            GetGridValueByAbbrName("VER2", ver)
            strBuff = strBuff & ver
            GetGridValueByAbbrName("VER3", ver)
            strBuff = strBuff & ver
            GetGridValueByAbbrName("VER4", ver)
            strBuff = strBuff & ver
            strBuff = strBuff & vbCrLf

            sw.Write(strBuff)

            ' One line per row of m_dataTable in table order, as AbbrName,PCValue, which is the
            ' two-field form CSVToDataGrid accepts.
            For i = 0 To m_dataTable.Rows.Count - 1

                strBuff = m_dataTable.Rows(i).Item("AbbrName").ToString
                strBuff = strBuff & ","

                strBuff = strBuff & m_dataTable.Rows(i).Item("PCValue").ToString

                strBuff = strBuff & vbCrLf
                sw.Write(strBuff)
            Next i

            sw.Close()

        Catch ex As Exception
            sw.Close()
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Writes a report: a timestamp, the PILC and SerNo label texts as shown with their padding, a
    ''' row of column titles and one row per grid row. The first four columns are each followed by a
    ''' comma and by tabs from AddVbTab so that columns line up at the widths in txtColumnWidth;
    ''' Range comes last with no comma. Errors close the file and go to the caller.
    ''' </summary>
    Private Sub SaveReport(ByVal fName As String, ByVal dGrid As DataGridView)
        Dim strBuff As String = ""
        Dim strVal As String = ""

        Dim sw As StreamWriter
        Dim i As Integer
        Dim ver As String = ""

        Dim cb As DataGridViewComboBoxCell
        Dim bc As DataGridViewButtonCell

        sw = New StreamWriter(fName, False, System.Text.Encoding.GetEncoding(EncodingCode))
        Try
            ' The day has no leading zero, so the 5th of a month is written as "5", and Format
            ' writes the current culture's date separator in place of "/".
            strBuff = Format(Now, "yyyy/MM/d HH:mm:ss") & vbCrLf
            sw.Write(strBuff)

            strBuff = Me.PILCToolStripStatusLabel.Text & vbCrLf
            sw.Write(strBuff)

            strBuff = Me.SerNoToolStripStatusLabel.Text & vbCrLf
            sw.Write(strBuff)

            strBuff = ""
            With dGrid
                strVal = .Columns("AbbrName").HeaderText & ","
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(0), strVal)

                strVal = .Columns("Name").HeaderText & ","
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(1), strVal)

                strVal = .Columns("Value").HeaderText & ","
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(2), strVal)

                strVal = .Columns("Unit").HeaderText & ","
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(3), strVal)

                strBuff = strBuff & .Columns("Range").HeaderText
            End With

            sw.Write(strBuff)
            sw.Write(vbCrLf)
            For i = 0 To dGrid.Rows.Count - 1
                strBuff = ""

                ' AbbrName, Name and Value are turned into text without a Nothing check, so an
                ' empty cell there raises an exception that ends the report; Unit and Range are
                ' checked below.
                strVal = dGrid.Rows(i).Cells("AbbrName").Value.ToString & ","
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(0), strVal)

                strVal = dGrid.Rows(i).Cells("Name").Value.ToString & ","
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(1), strVal)

                If TypeOf dGrid.Rows(i).Cells("Value") Is DataGridViewComboBoxCell Then
                    cb = CType(dGrid.Rows(i).Cells("Value"), DataGridViewComboBoxCell)
                    strVal = cb.Value.ToString & ","
                ElseIf TypeOf dGrid.Rows(i).Cells("Value") Is DataGridViewButtonCell Then
                    bc = CType(dGrid.Rows(i).Cells("Value"), DataGridViewButtonCell)
                    strVal = bc.Value.ToString & ","
                Else
                    strVal = dGrid.Rows(i).Cells("Value").Value.ToString & ","
                End If
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(2), strVal)

                If dGrid.Rows(i).Cells("Unit").Value Is Nothing Then
                    strVal = ","
                Else
                    strVal = dGrid.Rows(i).Cells("Unit").Value.ToString & ","
                End If
                strBuff = strBuff & strVal & AddVbTab(txtColumnWidth(3), strVal)

                ' An empty Range cell adds nothing, so that line ends with the tabs after the Unit
                ' column.
                If dGrid.Rows(i).Cells("Range").Value Is Nothing Then
                    strVal = ""
                Else
                    strBuff = strBuff & dGrid.Rows(i).Cells("Range").Value.ToString
                End If

                sw.Write(strBuff)
                sw.Write(vbCrLf)
            Next i

            sw.Close()

        Catch ex As Exception
            sw.Close()

            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Returns the tabs needed to pad mstr out to column width m by dividing the remaining width by
    ''' 8 and rounding up. The text's width is estimated as the average of its character count and
    ''' its byte count in EncodingCode, so a single-byte character counts 1 and a character taking
    ''' two bytes counts 1.5.
    ''' </summary>
    Private Function AddVbTab(ByVal m As Integer, ByVal mstr As String) As String
        Dim mbyte As Integer
        Dim mlen As Integer
        Dim i As Integer


        Dim buftab As String
        Dim retbyte As Integer

        Dim myEncording As Encoding
        myEncording = System.Text.Encoding.GetEncoding(EncodingCode)

        mbyte = myEncording.GetByteCount(mstr)

        mlen = mstr.Length

        ' Example with m = 24: "ABC," has 4 characters and 4 bytes, so (24 - 4 - 0) / 8 = 2.5,
        ' rounded up to 3 tabs. A text as wide as m or wider gives 0 or less, and the loop below
        ' adds no tab.
        retbyte = CInt(Math.Ceiling((m - mlen - ((mbyte - mlen) / 2)) / 8))

        buftab = ""
        For i = 1 To retbyte
            buftab = buftab & vbTab
        Next

        Return buftab

    End Function

    ''' <summary>
    ''' Handles both the menu item and the toolbar button. The chosen file is loaded only after the
    ''' user confirms, and the follow-up steps run only when CSVToDataGrid succeeds.
    ''' </summary>
    Private Sub CSVLoad_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles LoadToolStripMenuItem.Click, CSVLoad.Click

        Try
            If MessageBox.Show(GetXMLMessage("LoadConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub


            With Me.openCSVFiledlg
                'Set Property
                .CheckFileExists = True
                .CheckPathExists = True
                .DereferenceLinks = True

                ' m_PXRMode picks the extension offered, pxf when False and pxfr when True;
                ' SaveCSVAndText chooses the same way, so files saved in one mode are listed by
                ' default when loading in that mode.
                If Not m_PXRMode Then
                    .DefaultExt = "pxf"
                    .Filter = "PXF files (*.pxf)|*.pxf|All files|*.*"

                Else
                    .DefaultExt = "pxfr"
                    .Filter = "PXR files (*.pxfr)|*.pxfr|All files|*.*"
                End If

                .Multiselect = False
                .RestoreDirectory = True
                .ShowHelp = True
                .ShowReadOnly = False
                .ReadOnlyChecked = False
                .Title = "Select a file to open"
                .ValidateNames = True

                'Show Dialog
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Try
                        If CSVToDataGrid(.FileName, Me.DataGridView1) = False Then Exit Sub

                        ' These steps run in this order on the freshly loaded values; the load
                        ' itself only set PCValue in m_dataTable.
                        Me.PvTPvUChange(3)
                        Me.SetAlarmATP()
                        Me.setTCByTCUS(ROW_TCUS)

                        setMinMaxBySvLSvh(False)
                        Me.ReBGColor(0)

                        Me.Recalculation(CalculationFlag.NotChangeViewValue)
                        Me.setMask()
                        Me.SetGridInitValue()
                        Me.GridValueCompare()
                        ' The name is stored only after every step above succeeded; SaveCSVAndText
                        ' offers it as the default save name.
                        Me.m_CSVFileName = .FileName

                        MessageOutPut(GetXMLMessage("loadMessage"), 10)
                    Catch ex As Exception
                        MessageOutPut(ex.Message, MsgLvl.err_fatal)
                    End Try
                End If

            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    Private Sub CSVSave_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles SaveToolStripMenuItem.Click, CSVSave.Click
        Try
            If MessageBox.Show(GetXMLMessage("SaveConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub

            ' A cell still in edit mode is sent an Enter keystroke before the values are
            ' recalculated and checked.
            If Not IsNothing(Me.DataGridView1.CurrentCell()) Then
                If Me.DataGridView1.CurrentCell().IsInEditMode() Then
                    SendKeys.Send("{Enter}")
                End If
            End If

            ' Saving runs the same refresh sequence as loading but with True and
            ' CalculationFlag.NotChangeValue, then stops without writing when CheckItem(1) or
            ' CheckDo reports a problem.
            setMinMaxBySvLSvh(True)
            Me.ReBGColor(0)

            Me.Recalculation(CalculationFlag.NotChangeValue)
            Me.setMask()
            Me.SetGridInitValue()
            Me.GridValueCompare()
            If Not Me.CheckItem(1) Then Exit Sub 'When any error of the check item is existed
            If Not Me.CheckDo() Then Exit Sub
            ' The success message appears only when a file was written; a cancelled dialog or a
            ' failed write returns False.
            If Me.SaveCSVAndText(1) Then
                MessageOutPut(GetXMLMessage("saveMessage"), 10)
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub
    ''' <summary>
    ''' Shows the save dialog and writes the file: mFlag 1 saves the parameter file with SaveCsv and
    ''' starts from the last loaded file name, and any other value saves the text report with
    ''' SaveReport and starts from m_ReportFileName. Returns False when the user cancels or the
    ''' write throws, after the error has been shown.
    ''' </summary>
    Private Function SaveCSVAndText(ByVal mFlag As Integer) As Boolean

        SaveCSVAndText = True

        Try
            With Me.saveCSVFiledlg
                .AddExtension = True
                .CheckPathExists = True
                .CreatePrompt = False
                .OverwritePrompt = True
                .ValidateNames = True
                .ShowHelp = True
                If mFlag = 1 Then
                    If Not m_PXRMode Then
                        .DefaultExt = "pxf"
                        .Filter = "PXF files (*.pxf)|*.pxf|All files|*.*"
                    Else
                        .DefaultExt = "pxfr"
                        .Filter = "PXR files (*.pxfr)|*.pxfr|All files|*.*"
                    End If

                    .FileName = Me.m_CSVFileName
                Else
                    .DefaultExt = "txt"
                    .Filter = "TXT files (*.txt)|*.txt|All files|*.*"

                    .FileName = m_ReportFileName

                End If

                ' FilterIndex 1 selects the first filter entry, the file type chosen above.
                .FilterIndex = 1


                ' OverwritePrompt makes the dialog ask before an existing file is replaced, so
                ' SaveCsv and SaveReport overwrite without asking again.
                If .ShowDialog() = DialogResult.OK Then
                    If mFlag = 1 Then
                        SaveCsv(.FileName)
                    Else
                        SaveReport(.FileName, Me.DataGridView1)
                    End If
                Else
                    SaveCSVAndText = False
                End If

            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            SaveCSVAndText = False
        End Try

    End Function
    ''' <summary>
    ''' Reads every known address from m_minAdress to m_maxAdress of station stNo and passes each
    ''' word on: mFlag 1 stores it in the grid through SetGridValueByAdress, and any other value
    ''' marks it through SetCompareColorByAdress. Returns False when the port is closed, the grid is
    ''' empty, a mode switch or a block read fails, or an exception occurs; blocks read before a
    ''' failure have already been applied.
    ''' </summary>
    Private Function RcvData(ByVal stNo As Integer, _
                                Optional ByVal mFlag As Integer = 1) As Boolean

        Dim i As Long
        Dim j As Long
        Dim retOK As Boolean

        Dim cntSendWord As Long
        Dim flgStartSendWord As Boolean
        Dim flgReMode As Nullable(Of Boolean)
        Dim flgPXRMode As Boolean
        Dim si As Long
        Dim ModeOK As Boolean


        Try
            RcvData = False


            ' A closed port is reported, while an empty grid returns False with no message.
            If Not SerialPort1.IsOpen Then
                MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), MsgLvl.err_fatal)
                Return False
            End If
            If DataGridView1.RowCount <= 0 Then
                Return False
            End If

            ' In this access mode the device's PXR flag must match m_PXRMode for the read. When it
            ' differs, the flag is set for this call and the old value is kept in flgReMode for
            ' the Finally block; if setting fails, flgReMode stays Nothing and nothing is
            ' restored.
            If m_AccessMode = ModeOptionForm.AccessType.NotModeSwitching Then
                flgPXRMode = GetPXRFlag(stNo)
                If flgPXRMode <> m_PXRMode Then
                    ModeOK = SetPXRFlag(stNo, m_PXRMode)
                    If ModeOK = False Then Return False
                    flgReMode = flgPXRMode
                End If
            End If

            cntSendWord = 0
            i = m_minAdress

            flgStartSendWord = False

            ProgressBarInit()

            ' Blocks are built from consecutive addresses found in m_AdressHashtable. A block is
            ' sent when the next address is missing, is an F13 address, would exceed
            ' RECVSENDWORD_MAX words, or lies past m_maxAdress. Example with m_maxAdress = 14 and
            ' known addresses 10, 11, 12 and 14: addresses 10 to 12 go out as one block (si = 10,
            ' three words) when 13 is reached, 13 is then stepped over, and 14 forms a one-word
            ' block sent once i becomes 15.
            Do While i <= m_maxAdress

                ' An F13 address is skipped once the block before it is read, so that the
                ' addresses after it start a block of their own.
                If IsF13Address(i) = True And cntSendWord = 0 Then
                    i = i + 1
                Else
                    ' VB's And evaluates every operand. The condition fails for a missing address,
                    ' a full block or an F13 address, and in each case i is not advanced, so the
                    ' same address is looked at again once the block is sent and cntSendWord is
                    ' back to 0.
                    If Not m_AdressHashtable(i) Is Nothing And cntSendWord < RECVSENDWORD_MAX And Not IsF13Address(i) Then
                        If flgStartSendWord = False Then
                            flgStartSendWord = True
                            si = i
                            cntSendWord = 1
                        Else
                            cntSendWord = cntSendWord + 1
                        End If
                        i = i + 1
                        ' Jumping to nx1 goes straight to the next loop pass; when the last
                        ' address has just been added, execution falls through so that the open
                        ' block is sent before the loop ends.
                        If i <= m_maxAdress Then GoTo nx1
                    End If
                    If cntSendWord <= 0 Then
                        i = i + 1
                    Else 'cntSendWord > 0 
                        ' The progress bar is set to the first address after the block.
                        SetProgressBar(i, 0)

                        m_sendMBC.Init()
                        ' The request reads cntSendWord words starting at address si from station
                        ' stNo; CUShort throws for values outside 0 to 65535, which ends the read
                        ' in the Catch.
                        m_sendMBC.createFunctionCode03_04(3, _
                                                            CUShort(stNo), _
                                                            CUShort(si), _
                                                            CUShort(cntSendWord))
                        ' Any request buffer length other than 8 bytes ends the read with False
                        ' before anything is sent.
                        If m_sendMBC.sendBufferByte.Length <> 8 Then
                            Return False
                        End If

                        ' RcvSendRetry(1) sends the request, waits for the reply and checks it
                        ' with recvFunctionCode03_04.
                        retOK = RcvSendRetry(1)
                        If retOK = True Then
                            ' Word j of the reply belongs to address si + j.
                            For j = 0 To cntSendWord - 1
                                If mFlag = 1 Then

                                    SetGridValueByAdress(j + si, m_sendMBC.ReadWordData(j))

                                Else
                                    SetCompareColorByAdress(j + si, m_sendMBC.ReadWordData(j))

                                End If
                            Next
                        Else
                            Return False
                        End If
                        flgStartSendWord = False
                        cntSendWord = 0
                    End If
                End If
nx1:
            Loop

            RcvData = True

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally
            If m_AccessMode = ModeOptionForm.AccessType.NotModeSwitching Then
                ' When this call switched the device mode, it is switched back. A good read
                ' followed by a failed restore returns False, and a failed read stays False. This
                ' block also runs after every early Return False inside the Try.
                If Not flgReMode Is Nothing Then RcvData = SetPXRFlag(stNo, flgReMode) AndAlso RcvData
            End If

        End Try

    End Function

    ''' <summary>
    ''' Sends the request already built in m_sendMBC and waits for a valid reply, trying up to three
    ''' times; mFlag 1 checks the reply with recvFunctionCode03_04 and any other value with
    ''' recvFunctionCode10. Returns True on the first valid reply. Each failed attempt stores its
    ''' description in m_sendMBC.InfoText, which is the text reported when the attempts run out.
    ''' </summary>
    Private Function RcvSendRetry(ByVal mFlag As Integer) As Boolean
        Dim ret As Boolean
        Dim i As Integer


        Try
            ret = False
            For i = 0 To 2

                ' Each attempt, the first one included, waits FIFTY_MILISEC before the request is
                ' written.
                Sleep(FIFTY_MILISEC)

                SerialPort1.Write(m_sendMBC.sendBufferByte, 0, m_sendMBC.sendBufferByte.Length)
                SndWait()

                ' When no reply arrives, the receive buffer becomes a single zero byte and the
                ' errorDataAnswer text is kept for reporting; GoTo nx1 moves on to the next
                ' attempt.
                If Not RcvWait() Then
                    m_sendMBC.recvBufferByte = New Byte(0) {}
                    m_sendMBC.recvBufferString = ""
                    m_sendMBC.InfoText = GetXMLMessage("errorDataAnswer")
                    GoTo nx1
                End If
                ' A reply that ReadSerialPortData rejects is kept as dash-separated hex text, as
                ' BitConverter.ToString writes it, together with the errorDataLength text.
                If Not ReadSerialPortData() Then
                    m_sendMBC.recvBufferString = BitConverter.ToString(m_sendMBC.recvBufferByte)
                    m_sendMBC.InfoText = GetXMLMessage("errorDataLength")
                    GoTo nx1
                End If
                Dim ok As Boolean

                ok = True
                If mFlag = 1 Then
                    ok = m_sendMBC.recvFunctionCode03_04()
                Else
                    ok = m_sendMBC.recvFunctionCode10()
                End If
                If Not ok Then
                    ' Check failures with ErrorNo below 10 fall through to the next attempt
                    ' without a message. From 10 upward, ModbusErrNo 6 waits two seconds and
                    ' retries, while any other code is reported at once and ends all attempts with
                    ' False.
                    If m_sendMBC.ErrorNo >= 10 Then
                        If m_sendMBC.ModbusErrNo = 6 Then
                            Sleep(ONE_SECOND * 2)
                            GoTo nx1
                        Else
                            ' ERROR_ADRESS = 1 adds m_sendMBC.fullAddress to the reported text.
                            If ERROR_ADRESS = 1 Then
                                MessageOutPut(m_sendMBC.InfoText & "(Adress:" & m_sendMBC.fullAddress.ToString & ")", MessageOutNum)
                            Else
                                MessageOutPut(m_sendMBC.InfoText, MessageOutNum)
                            End If
                            Return False
                        End If
                    End If
                Else
                    ret = True
                    GoTo Exit1
                End If
nx1:

            Next i

            ' This point is reached only when all three attempts failed, so i is 3 here and the
            ' last attempt's InfoText is reported.
            If i = 3 Then
                If ERROR_ADRESS = 1 Then
                    MessageOutPut(m_sendMBC.InfoText & "(Adress:" & m_sendMBC.fullAddress.ToString & ")", MessageOutNum)
                Else
                    MessageOutPut(m_sendMBC.InfoText, MessageOutNum)
                End If
            End If
' A valid reply jumps here, past the report for exhausted attempts.
Exit1:
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Me.Close starts the form's closing sequence; an error raised during it is shown instead of
    ''' escaping the handler.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the window title and the text and tooltip of the menu items, toolbar buttons and status
    ''' labels from GetXMLItem, with the tooltip taken from StrToolTip, passed as the second
    ''' argument of each call. An exception at any step is shown and leaves every later control with
    ''' its previous text.
    ''' </summary>
    Private Sub SetEnvironment()
        Dim StrWrk As String = ""
        Dim StrToolTip As String = ""


        Try
            Dim FVI As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Dim Ver As String = FVI.FileVersion
            Me.Text = GetXMLMessage("FormTitle") & "  Ver:" & Ver.Substring(0, Ver.Length - 2)
            CommunicationResult.Text = ""

            'ToolTip
            StrWrk = GetXMLItem("FileToolStripMenuItem", StrToolTip)
            FileToolStripMenuItem.Text = StrWrk
            FileToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("LoadToolStripMenuItem", StrToolTip)
            LoadToolStripMenuItem.Text = StrWrk
            LoadToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("SaveToolStripMenuItem", StrToolTip)
            SaveToolStripMenuItem.Text = StrWrk
            SaveToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("PXRToolStripMenuItem", StrToolTip)
            PXRToolStripMenuItem.Text = StrWrk
            PXRToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("PXGToolStripMenuItem", StrToolTip)
            PXGToolStripMenuItem.Text = StrWrk
            PXGToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ExitToolStripMenuItem", StrToolTip)
            ExitToolStripMenuItem.Text = StrWrk
            ExitToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("CSVLoad", StrToolTip)
            CSVLoad.Text = StrWrk
            CSVLoad.ToolTipText = StrToolTip


            StrWrk = GetXMLItem("CSVSave", StrToolTip)
            CSVSave.Text = StrWrk
            CSVSave.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("CommunicationToolStripMenuItem", StrToolTip)
            CommunicationToolStripMenuItem.Text = StrWrk
            CommunicationToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemBaudRate", StrToolTip)
            ToolStripMenuItemBaudRate.Text = StrWrk
            ToolStripMenuItemBaudRate.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemParity", StrToolTip)
            ToolStripMenuItemParity.Text = StrWrk
            ToolStripMenuItemParity.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemBR38400", StrToolTip)
            ToolStripMenuItemBR38400.Text = StrWrk
            ToolStripMenuItemBR38400.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemPTNone", StrToolTip)
            ToolStripMenuItemPTNone.Text = StrWrk
            ToolStripMenuItemPTNone.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("StationToolStripMenuItem", StrToolTip)
            StationToolStripMenuItem.Text = StrWrk
            StationToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemStationSingle", StrToolTip)
            ToolStripMenuItemStationSingle.Text = StrWrk
            ToolStripMenuItemStationSingle.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemStationMulti", StrToolTip)
            ToolStripMenuItemStationMulti.Text = StrWrk
            ToolStripMenuItemStationMulti.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripButtonStationSingle", StrToolTip)
            ToolStripButtonStationSingle.Text = StrWrk
            ToolStripButtonStationSingle.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripButtonStationMulti", StrToolTip)
            ToolStripButtonStationMulti.Text = StrWrk
            ToolStripButtonStationMulti.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("OperationToolStripMenuItem", StrToolTip)
            OperationToolStripMenuItem.Text = StrWrk
            OperationToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("UpLoadToolStripMenuItem", StrToolTip)
            UpLoadToolStripMenuItem.Text = StrWrk
            UpLoadToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("DownLoadToolStripMenuItem", StrToolTip)
            DownLoadToolStripMenuItem.Text = StrWrk
            DownLoadToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("UpLoad", StrToolTip)
            UpLoad.Text = StrWrk
            UpLoad.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("DownLoad", StrToolTip)
            DownLoad.Text = StrWrk
            DownLoad.ToolTipText = StrToolTip


            StrWrk = GetXMLItem("ToolStripMenuItemView", StrToolTip)
            ToolStripMenuItemView.Text = StrWrk
            ToolStripMenuItemView.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemAllList", StrToolTip)
            ToolStripMenuItemAllList.Text = StrWrk
            ToolStripMenuItemAllList.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemUAndEList", StrToolTip)
            ToolStripMenuItemUAndEList.Text = StrWrk
            ToolStripMenuItemUAndEList.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemUpdateList", StrToolTip)
            ToolStripMenuItemUpdateList.Text = StrWrk
            ToolStripMenuItemUpdateList.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemErrorList", StrToolTip)
            ToolStripMenuItemErrorList.Text = StrWrk
            ToolStripMenuItemErrorList.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripButtonUpdateList", StrToolTip)
            ToolStripButtonUpdateList.ToolTipText = StrToolTip
            ToolStripButtonUpdateList.Text = StrWrk

            StrWrk = GetXMLItem("ToolStripButtonErrorList", StrToolTip)
            ToolStripButtonCommSet.ToolTipText = StrToolTip
            ToolStripButtonCommSet.Text = StrWrk


            StrWrk = GetXMLItem("ToolStripButtonMode", StrToolTip)
            ToolStripButtonMode.ToolTipText = StrToolTip
            ToolStripButtonMode.Text = StrWrk

            StrWrk = GetXMLItem("ToolStripMenuItemCompare", StrToolTip)
            ToolStripMenuItemCompare.Text = StrWrk
            ToolStripMenuItemCompare.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemComparePXF", StrToolTip)
            ToolStripMenuItemComparePXF.Text = StrWrk
            ToolStripMenuItemComparePXF.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemCList", StrToolTip)
            ToolStripMenuItemCList.Text = StrWrk
            ToolStripMenuItemCList.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ReportToolStripMenuItem", StrToolTip)
            ReportToolStripMenuItem.Text = StrWrk
            ReportToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemReportOut", StrToolTip)
            ToolStripMenuItemReportOut.Text = StrWrk
            ToolStripMenuItemReportOut.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("Report", StrToolTip)
            Me.Report.ToolTipText = StrToolTip
            Me.Report.Text = StrWrk

            StrWrk = GetXMLItem("OptionsToolStripMenuItem", StrToolTip)
            OptionsToolStripMenuItem.Text = StrWrk
            OptionsToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripMenuItemLanguage", StrToolTip)
            ToolStripMenuItemLanguage.Text = StrWrk
            ToolStripMenuItemLanguage.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("HelpToolStripMenuItem", StrToolTip)
            HelpToolStripMenuItem.Text = StrWrk
            HelpToolStripMenuItem.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("HelpToolStripMenuItem1", StrToolTip)
            HelpToolStripMenuItem1.Text = StrWrk
            HelpToolStripMenuItem1.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("HelpToolStripMenuItem2", StrToolTip)
            HelpToolStripMenuItem2.Text = StrWrk
            HelpToolStripMenuItem2.ToolTipText = StrToolTip

            ' Status-bar labels take only the text; the tooltip value is not used for them.
            StrWrk = GetXMLItem("ReciveToolStripStatusLabel", StrToolTip)
            ReciveToolStripStatusLabel.Text = StrWrk
            StrWrk = GetXMLItem("SendToolStripStatusLabel", StrToolTip)
            SendToolStripStatusLabel.Text = StrWrk
            StrWrk = GetXMLItem("CommuatioPortToolStripLabel", StrToolTip)
            CommuatioPortToolStripLabel.Text = StrWrk

            StrWrk = GetXMLItem("StatusStripErrorLabel", StrToolTip)
            StatusStripErrorLabel.Text = StrWrk
            StrWrk = GetXMLItem("StatusStripUpdateLabel", StrToolTip)
            StatusStripUpdateLabel.Text = StrWrk


            ' ToolStripButtonCommSet and ToolStripButtonMode are assigned again here, after their
            ' earlier assignments, so these are the texts they end up with.
            StrWrk = GetXMLItem("ToolStripButtonCommSet", StrToolTip)
            ToolStripButtonCommSet.Text = StrWrk
            ToolStripButtonCommSet.ToolTipText = StrToolTip
            StrWrk = GetXMLItem("ToolStripMenuItemCommSet", StrToolTip)
            ToolStripMenuItemCommSet.Text = StrWrk
            ToolStripMenuItemCommSet.ToolTipText = StrToolTip

            StrWrk = GetXMLItem("ToolStripButtonMode", StrToolTip)
            ToolStripButtonMode.Text = StrWrk
            ToolStripButtonMode.ToolTipText = StrToolTip
            StrWrk = GetXMLItem("ToolStripMenuItemMode", StrToolTip)
            ToolStripMenuItemMode.Text = StrWrk
            ToolStripMenuItemMode.ToolTipText = StrToolTip
            StrWrk = GetXMLItem("ToolStripMenuItemModeOption", StrToolTip)
            ToolStripMenuItemModeOption.Text = StrWrk
            ToolStripMenuItemModeOption.ToolTipText = StrToolTip

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

End Class
