' Handles the parameter grid's editing events, serial reception and reply polling, the send and
' receive lamps, the progress bar and column layout, input range checks, menu commands, device
' comparison, head and front mode switching, and PXR/PXG file import. Serial data flows one way:
' SerialPort_DataReceived appends bytes to m_sendMBC.recvBufferByte and sets mReadportEvent, and
' DoWaitReadPortEvent polls that flag on the UI thread. Every bulk change to m_dataTable (both
' limit buttons and both imports) is followed by the same chain of recalculation calls, ending in
' SetGridInitValue and GridValueCompare. Most handlers catch exceptions and report them through
' MessageOutPut at MsgLvl.err_fatal.
Option Strict Off
Option Explicit On

Imports System.IO.Ports

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only combo box editors in the column named "ComboBox" are changed. They get DropDown style,
    ''' so the user can type text as well as pick from the list. Every other editor is left as the
    ''' grid created it.
    ''' </summary>
    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        Try

            If (TypeOf e.Control Is DataGridViewComboBoxEditingControl) Then
                Dim dgv As DataGridView = DirectCast(sender, DataGridView)
                If (dgv.CurrentCell.OwningColumn.Name = "ComboBox") Then
                    'コンボボックスであれば、DropDownスタイルにする
                    Dim comboBox As DataGridViewComboBoxEditingControl = DirectCast(e.Control, DataGridViewComboBoxEditingControl)
                    comboBox.DropDownStyle = ComboBoxStyle.DropDown

                End If
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Pushes a first-column change into the cell at once instead of waiting for the user to leave
    ''' the cell. It then calls MaskCellDoubleClick for the edited row with this grid.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try


            ' IsCurrentCellDirty turns False after CommitEdit, so the commit and the mask call run
            ' once per change even if the event fires again.
            If Me.DataGridView1.CurrentCellAddress.X = 0 AndAlso Me.DataGridView1.IsCurrentCellDirty Then '1列目でコンボボックス変更なら

                ' The row index is taken before CommitEdit and handed to MaskCellDoubleClick.
                Dim nRow As Integer = Me.DataGridView1.CurrentCellAddress.Y
                Me.DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)
                Me.MaskCellDoubleClick(nRow, Me.DataGridView1)
                'ビット系のコンボボックスは、変更したらフラグをすぐにたてる


            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a serial port thread, not the UI thread. A reply may come in several events: each
    ''' adds its bytes to the received buffer, which m_sendMBC.Init empties before each request,
    ''' and mReadportEvent signals DoWaitReadPortEvent once the reply is complete.
    ''' </summary>
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)

        Dim sp As SerialPort = DirectCast(sender, SerialPort)

        ' In VB this declares indexes 0 to 1024 (1025 bytes), and Read below fills at most the
        ' first 1024 of them.
        Dim recvBuffer(1024) As Byte
        Dim i, iSize, n As Integer
        'データを一度に受信する
        'データの受信


        Try
            ' Takes at most 1024 bytes per event. Bytes beyond that stay in the port and arrive
            ' with a later DataReceived event.
            iSize = sp.Read(recvBuffer, 0, 1024)

            If iSize <= 0 Then
                Exit Sub
            Else
                ' Sized to the bytes received so far, so callers can use the array length as the
                ' frame length. A read of 0 bytes leaves the buffer and the flag untouched.
                n = m_sendMBC.recvBufferByte.Length
                ' For example, with 5 bytes already held and 3 just read, the array is grown to
                ' index 7 (length 8) and the new bytes go to indexes 5 to 7. An empty array gives
                ' n = 0, so the first chunk starts at index 0.
                ReDim Preserve m_sendMBC.recvBufferByte(n + iSize - 1)
                For i = 0 To iSize - 1
                    m_sendMBC.recvBufferByte(n + i) = recvBuffer(i)
                Next
                ' The flag is overwritten with recvFunctionEnd after every chunk, not combined
                ' with its earlier value.
                mReadportEvent = m_sendMBC.recvFunctionEnd
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try

    End Sub


    ''' <summary>
    ''' Polls mReadportEvent for up to 200 rounds of Sleep(2) followed by DoEvents, so the UI keeps
    ''' repainting and the lamp timer keeps ticking while a reply arrives. Returns True only if the
    ''' flag is set by the last check, and False on timeout or exception. It never clears the flag,
    ''' so a flag left True from an earlier reply makes it return at once.
    ''' </summary>
    Private Function DoWaitReadPortEvent() As Boolean
        Try

            DoWaitReadPortEvent = False
            Dim i As Integer = 0

            While Not (mReadportEvent) And i < 200
                i = i + 1
                Sleep(2)
                Application.DoEvents()
            End While

            If (mReadportEvent) Then
                DoWaitReadPortEvent = True
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try

    End Function
    ''' <summary>
    ''' Mirrors SendFlag and RecvFlag onto the status bar lamps. SendFlagString and RecvFlagString
    ''' record which image is shown ("1" on, "0" off), so an image is only swapped when the state
    ''' changes. Any other string value stops that lamp from updating.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Try

            '送信と受信のランプ点灯
            If (SendFlag = True) Then
                If (SendFlagString.Equals("0")) Then
                    SendToolStripStatusLabel.Image = My.Resources.StateOn
                    SendFlagString = "1"
                End If
            Else
                If (SendFlagString.Equals("1")) Then
                    SendToolStripStatusLabel.Image = My.Resources.StateOff
                    SendFlagString = "0"
                End If

            End If
            If (RecvFlag = True) Then
                If (RecvFlagString.Equals("0")) Then
                    ReciveToolStripStatusLabel.Image = My.Resources.StateOn
                    RecvFlagString = "1"
                End If

            Else
                If (RecvFlagString.Equals("1")) Then
                    ReciveToolStripStatusLabel.Image = My.Resources.StateOff
                    RecvFlagString = "0"
                End If
            End If
            ' Forces the lamp images to repaint while a blocking transfer holds the UI thread.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try


    End Sub
    ''' <summary>
    ''' Clears the bar and the result text. The comparison command calls this both before it starts
    ''' and in its Finally block.
    ''' </summary>
    Private Sub ProgressBarInit()
        Try

            ToolStripProgressBar1.Value = 0
            CommunicationResult.Text = ""
            My.Application.DoEvents()


        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try


    End Sub
    'Function  Name:SetProgressBar
    'Function:経過を表示
    'Argument1:IN iCount 現在のステップ
    'Return:なし
    Private Sub SetProgressBar(ByVal iCount As Long, ByVal rvFlag As Integer)
        Try


            ' Below the start address the bar is left as it is. Needs m_maxAdress above
            ' m_sendminAdress. For example, with min 100 and max 300, step 200 gives 50. The last
            ' block passes m_maxAdress + 1, which counts as m_maxAdress (100).
            If iCount >= m_sendminAdress Then
                ' The quotient is a Double, and Option Strict Off rounds it to the bar's Integer
                ' value. For example, with min 0 and max 3, step 2 gives 66.67, which is shown as
                ' 67.
                ToolStripProgressBar1.Value = ((Math.Min(iCount, m_maxAdress) - m_sendminAdress) / (m_maxAdress - m_sendminAdress)) * 100
            End If
            ' Lets the bar repaint during the transfer loop that calls this.
            My.Application.DoEvents()

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub
    ''' <summary>
    ''' Fits the grid height to the split container minus the rich text box. It then rescales
    ''' columns 1 to 5 so they share the width left after the row headers, dataSplitterDistance2 and
    ''' column 0.
    ''' </summary>
    Private Sub DataGridView1_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            DataGridView1.Height = SplitContainer1.Height - RichTextBox1.Height
            'if grid column AbbrName is not generated ,then return

            If IsNothing(DataGridView1.Columns("AbbrName")) = True Then Exit Sub

            '値を除いた幅
            Dim dWidth As Double = DataGridView1.Width - DataGridView1.RowHeadersWidth - dataSplitterDistance2 - gridColumnWidth(0)


            Dim dSum As Double = 0.0
            Dim i As Integer
            Dim dRate As Double
            For i = 1 To gridColumnWidth.Length - 1
                dSum = dSum + gridColumnWidth(i)
            Next
            ' For example, with 900 pixels free and stored widths 100, 200, 100, 50 and 150 (sum
            ' 600), the rate is 1.5 and the new widths are 150, 300, 150, 75 and 225.
            dRate = dWidth / dSum
            With DataGridView1.Columns("AbbrName")
                ' The rounded width is written back into gridColumnWidth, so the next resize
                ' scales from these values rather than from the first layout.
                gridColumnWidth(1) = Math.Round(gridColumnWidth(1) * dRate)
                .Width = gridColumnWidth(1)
            End With
            With DataGridView1.Columns("Name")
                gridColumnWidth(2) = Math.Round(gridColumnWidth(2) * dRate)
                .Width = gridColumnWidth(2)
            End With

            With DataGridView1.Columns("Value")
                gridColumnWidth(3) = Math.Round(gridColumnWidth(3) * dRate)
                .Width = gridColumnWidth(3)
            End With
            With DataGridView1.Columns("Unit")
                gridColumnWidth(4) = Math.Round(gridColumnWidth(4) * dRate)
                .Width = gridColumnWidth(4)
            End With

            With DataGridView1.Columns("Range")
                gridColumnWidth(5) = Math.Round(gridColumnWidth(5) * dRate)
                .Width = gridColumnWidth(5)
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub
    ''' <summary>
    ''' Returns 0 when the value passes, -1 when it is outside the input or PC limits, -2 when the
    ''' PVF/PVB pair rule fails and -3 when SVH is not above SVL. The limits are read from
    ''' m_tParameter, not from the row, so the caller must load m_tParameter for irow first. After
    ''' an exception the result stays at whatever was set before it, which is 0 unless a pair check
    ''' ran.
    ''' </summary>
    Private Function InputCheck(ByVal irow As Integer, ByVal mValue As Double, ByVal mPCValue As Long) As Integer
        Try

            InputCheck = 0
            ' A row whose Formula is 5 with a value of 0 passes without any limit or pair check.
            If m_dataTable.Rows(irow).Item("Formula") = 5 And mValue = 0 Then
                InputCheck = 0
                Exit Function
            End If
            If (mValue > m_tParameter.InpMax) Or (mValue < m_tParameter.InpMin) Or (mPCValue > m_tParameter.Max) Or _
                (mPCValue < m_tParameter.Min) Then
                InputCheck = -1
                Exit Function
            End If
            Dim mPairPCValue As Long

            ' PVF must be strictly above the stored PVB and no more than 10000 away from it. For
            ' example, with PVB 0, PVF 10000 passes, while 10001 and 0 both give -2. The PVB
            ' branch below applies the mirrored rule.
            If irow = ROW_PVF Then
                mPairPCValue = m_dataTable.Rows(ROW_PVB).Item("PCValue")
                If (mPCValue <= mPairPCValue) Then
                    InputCheck = -2
                End If
                If Math.Abs(mPCValue - mPairPCValue) > 10000 Then
                    InputCheck = -2
                End If
            End If
            If irow = ROW_PVB Then
                mPairPCValue = m_dataTable.Rows(ROW_PVF).Item("PCValue")
                If (mPCValue >= mPairPCValue) Then
                    InputCheck = -2
                End If
                If Math.Abs(mPCValue - mPairPCValue) > 10000 Then
                    InputCheck = -2
                End If
            End If
            ' SVH must stay strictly above the stored SVL, and SVL strictly below SVH. There is no
            ' distance limit for this pair.
            If irow = ROW_SVH Then
                mPairPCValue = m_dataTable.Rows(ROW_SVL).Item("PCValue")
                If (mPCValue <= mPairPCValue) Then
                    InputCheck = -3
                End If

            End If
            If irow = ROW_SVL Then
                mPairPCValue = m_dataTable.Rows(ROW_SVH).Item("PCValue")
                If (mPCValue >= mPairPCValue) Then
                    InputCheck = -3
                End If

            End If


        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)

        End Try

    End Function
    ''' <summary>
    ''' When m_ModeSelect is 2, runs the upload once after the form first appears, then sets
    ''' m_ModeSelect to 0 so the upload does not run a second time. m_LoadEventFlag is True only
    ''' while this block runs.
    ''' </summary>
    Private Sub mainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try


            m_LoadEventFlag = True
            If m_ModeSelect = 2 Then
                UpLoad_Click(sender, e)
                m_ModeSelect = 0
            End If
            m_LoadEventFlag = False
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)

        End Try
    End Sub
    Private Sub ToolStripMenuItemAllList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAllList.Click

        Try
            ' The filter code goes to SelectGridData as it is. Clearing SelectedNode afterwards
            ' drops any group chosen in the tree, so the list shows the menu's selection alone.
            ' The handlers below follow the same pattern with other codes.
            SelectGridData("0")
            With m_groupTreeView
                .SelectedNode = Nothing
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub

    Private Sub ToolStripMenuItemUAndEList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUAndEList.Click
        Try

            SelectGridData("U")
            With m_groupTreeView
                .SelectedNode = Nothing
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub

    Private Sub ToolStripMenuItemUpdateList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUpdateList.Click

        Try

            SelectGridData("U0")
            With m_groupTreeView
                .SelectedNode = Nothing
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub

    Private Sub ToolStripMenuItemErrorList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemErrorList.Click
        Try


            SelectGridData("U1")
            With m_groupTreeView
                .SelectedNode = Nothing
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub

    Private Sub ToolStripButtonUpdateList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonUpdateList.Click
        Try


            ' Same code as the update-list menu item, so the toolbar button and the menu give the
            ' same list.
            SelectGridData("U0")
            With m_groupTreeView
                .SelectedNode = Nothing
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)

        End Try
    End Sub

    ''' <summary>
    ''' Resets the menu check marks to 38400 baud and no parity, and sets the station to "1". The
    ''' serial port object itself is not changed here.
    ''' </summary>
    Private Sub ToolStripButtonCommSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonCommSet.Click, ToolStripMenuItemCommSet.Click
        Try


            ToolStripMenuItemBR9600.Checked = False
            ToolStripMenuItemBR19200.Checked = False
            ToolStripMenuItemBR38400.Checked = True
            ToolStripMenuItemBR115k.Checked = False


            ToolStripMenuItemPTNone.Checked = True
            ToolStripMenuItemPTOdd.Checked = False
            ToolStripMenuItemPTEven.Checked = False

            SelectStationItem = "1"

            MessageOutPut(GetXMLMessage("commMessage"), 10)
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)

        End Try
    End Sub

    ''' <summary>
    ''' ShowDialog does not dispose a form, so Dispose is called once the dialog closes. An empty
    ''' selection falls back to station "1".
    ''' </summary>
    Private Sub ToolStripMenuItemStationSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemStationSingle.Click, ToolStripButtonStationSingle.Click
        Try


            Dim fStationSelect As System.Windows.Forms.Form
            fStationSelect = New StationSelect()

            fStationSelect.ShowDialog()
            fStationSelect.Dispose()

            If (SelectStationItem.Equals("")) Then
                SelectStationItem = "1"
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub

    Private Sub ToolStripButtonStationMulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemStationMulti.Click, ToolStripButtonStationMulti.Click
        Try

            ' The command is refused while a cell is still being edited. MultiStation gets this
            ' form as its argument.
            If (IsNothing(DataGridView1.CurrentCell) = False AndAlso DataGridView1.CurrentCell.IsInEditMode) Then
                MessageOutPut(GetXMLMessage("CompareConfirmMessage"), 10)
                Exit Sub
            End If

            Dim fStationMulti As System.Windows.Forms.Form
            fStationMulti = New MultiStation(Me)

            fStationMulti.ShowDialog()
            fStationMulti.Dispose()

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub

    ''' <summary>
    ''' Each step runs only if the previous one returned True: Connect, then VerSerial for the
    ''' station, then RcvData with mode 2. The Finally block always closes the port, resets the bar
    ''' and re-enables the controls, whether a step fails or an exception is thrown.
    ''' </summary>
    Private Sub ToolStripMenuItemCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemComparePXF.Click

        Try
            If (MessageBox.Show(GetXMLMessage("CompareConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes) Then
                Exit Sub
            End If


            SetEnable(False)

            ProgressBarInit()

            Dim rvalue As Boolean = Connect()
            If rvalue = True Then

                Dim i As Integer
                ' Under Option Strict Off the station string is converted to Integer here. A
                ' non-numeric value throws, which the Catch reports.
                i = SelectStationItem
                rvalue = VerSerial(i)
                If rvalue = True Then

                    rvalue = RcvData(SelectStationItem, 2)
                    If rvalue = True Then
                        MessageOutPut(GetXMLMessage("compareMessage"), 10)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)

        Finally
            If (SerialPort1.IsOpen = True) Then
                SerialPort1.Close()
            End If
            ProgressBarInit()
            SetEnable(True)


        End Try

    End Sub
    Private Sub ToolStripMenuItemCList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCList.Click
        Try


            SelectGridData("U3")
            With m_groupTreeView
                .SelectedNode = Nothing
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try
    End Sub

    Private Sub ToolStripButtonLimt_L_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLimt_L.Click
        ' Each editable row (ReadOnly not 1) takes its Min value when AttrString is empty. Rows
        ' with an attribute string take 0.
        For i As Integer = 0 To m_dataTable.Rows.Count - 1
            If (m_dataTable.Rows(i).Item("ReadOnly") <> 1) Then
                If (m_dataTable.Rows(i).Item("AttrString").ToString.Equals("")) Then

                    m_dataTable.Rows(i).Item("PCValue") = m_dataTable.Rows(i).Item("Min")

                Else

                    m_dataTable.Rows(i).Item("PCValue") = 0
                End If
            End If
        Next
        ' This order matches the import path, except that the import passes True to
        ' setMinMaxBySvLSvh and calls ReBGColor before Recalculation. There is no Try in this
        ' handler, so an exception leaves the event.
        PvTPvUChange(1)
        PvTPvUChange(2)
        SetAlarmATP()
        setTCByTCUS(ROW_TCUS)
        setMinMaxBySvLSvh(False)

        Recalculation(CalculationFlag.NotChangeViewValue)
        '２つ先跳びチェック
        setMask()
        '内部マスクセットを行う

        ReBGColor(0)

        SetGridInitValue()
        GridValueCompare()
    End Sub

    ''' <summary>
    ''' Grid row i is used as the partner of table row i, so the grid rows must be in table order.
    ''' </summary>
    Private Sub ToolStripButtonLimit_H_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonLimit_H.Click
        For i As Integer = 0 To m_dataTable.Rows.Count - 1
            If (m_dataTable.Rows(i).Item("ReadOnly") <> 1) Then
                If (m_dataTable.Rows(i).Item("AttrString").ToString.Equals("")) Then

                    m_dataTable.Rows(i).Item("PCValue") = m_dataTable.Rows(i).Item("Max")

                Else
                    If TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewComboBoxCell Then

                        Dim cBox As DataGridViewComboBoxCell = CType(DataGridView1.Rows(i).Cells("Value"), DataGridViewComboBoxCell)

                        ' An attribute row shown as a combo box takes its last item index. For
                        ' example, with 4 items, PCValue becomes 3 and the cell shows the fourth
                        ' item. Button cells take Max, and any other cell type is left unchanged.
                        m_dataTable.Rows(i).Item("PCValue") = cBox.Items.Count - 1
                        DataGridView1.Rows(i).Cells("Value").Value = cBox.Items(cBox.Items.Count - 1)
                    Else
                        If TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewButtonCell Then
                            m_dataTable.Rows(i).Item("PCValue") = m_dataTable.Rows(i).Item("Max")

                        End If
                    End If
                End If
            End If
        Next
        PvTPvUChange(1)
        PvTPvUChange(2)
        SetAlarmATP()
        setTCByTCUS(ROW_TCUS)
        setMinMaxBySvLSvh(False)
        Recalculation(CalculationFlag.NotChangeViewValue)
        '２つ先跳びチェック
        setMask()
        '内部マスクセットを行う
        ReBGColor(0)
        SetGridInitValue()
        GridValueCompare()
    End Sub

    ''' <summary>
    ''' The entered text must be non-empty and match a fixed string. InputBox returns an empty
    ''' string on Cancel, so Cancel stops here too. The device's current mode is then read, the user
    ''' confirms switching to the other mode, the new mode is written and the device is reset.
    ''' </summary>
    Private Sub ToolStripButtonMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMode.Click, ToolStripMenuItemMode.Click

        Dim tmpStationSelect As Integer = SelectStationItem
        Dim BMode As Boolean = False
        Dim ChangeMode As Boolean = False


        Dim strHead As String
        Dim sFront As String
        Dim strPass As String
        Dim result As Windows.Forms.DialogResult
        Dim msgConfirm As String

        strHead = GetXMLMessage("XModeRadioButton1") '"Head"
        sFront = GetXMLMessage("XModeRadioButton2") '"Front"
        strPass = InputBox(GetXMLMessage("OptionInputPassword"), GetXMLMessage("OptionPasswordTitle"))
        If (strPass.Equals("")) Then
            MessageOutPut(GetXMLMessage("PasswordIsEmptyOrCanceled"), MsgLvl.err_fatal)
            Exit Sub
        End If
        If (strPass.Equals("PASSWORD_PLACEHOLDER") = False) Then
            MessageOutPut(GetXMLMessage("PasswordIsMismatch"), MsgLvl.err_fatal)
            Exit Sub
        End If
        Try


            Dim rvalue As Boolean = Connect()
            If rvalue = False Then
                Exit Sub
            End If
            ' GetPXRMode is only asked after this read succeeds.
            rvalue = RcvCommand(4, tmpStationSelect, 30017, 4)

            If rvalue Then
                BMode = GetPXRMode(tmpStationSelect)

                ' ChangeMode ends up as the opposite of BMode: If gives 0 or 1, which Option
                ' Strict Off turns into False or True.
                ChangeMode = If(BMode, 0, 1)
                ' Jumping out of the Try runs the Finally first. The port is therefore closed and
                ' the controls enabled before the confirmation dialog appears.
                GoTo stepOn1

            Else
                Exit Sub
            End If
        Finally
            If (SerialPort1.IsOpen = True) Then SerialPort1.Close()
            SetEnable(True)
        End Try
        Exit Sub

stepOn1:
        ' The first name is the current mode and the second is the target. For example, BMode True
        ' gives "Front" then "Head".
        msgConfirm = String.Format( _
                                    GetXMLMessage("SwitchDirection"), _
                                    If(BMode, sFront, strHead), _
                                    If(ChangeMode, sFront, strHead) _
                                    )

        result = MessageBox.Show(GetXMLMessage("PXFModeMismatch2") + vbCrLf + vbCrLf + msgConfirm + vbCrLf, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2)

        If result = Windows.Forms.DialogResult.Yes Then
            Try
                ' A fresh connection is opened, because the earlier one was closed before the
                ' dialog.
                Dim rvalue As Boolean = Connect()
                If rvalue = False Then
                    Exit Sub
                End If
                rvalue = SetPXRMode(tmpStationSelect, ChangeMode)
                If rvalue Then
                    ' The controls are enabled before the modal message, and the reset only
                    ' follows once that message is closed.
                    SetEnable(True)
                    MsgBox(GetXMLMessage("PXModeSwitchOK") + vbCrLf + GetXMLMessage("PXFModeSwitchReset"), vbOKOnly + vbInformation, Me.Text)
                    rvalue = ResetPXF(tmpStationSelect)
                    If rvalue = False Then
                        MessageOutPut(GetXMLMessage("PXFResetFailed"), MsgLvl.err_fatal)
                        Exit Sub
                    End If
                Else
                    MessageOutPut(GetXMLMessage("PXModeSwitchFailed"), MsgLvl.err_fatal)
                End If
            Finally
                If (SerialPort1.IsOpen = True) Then SerialPort1.Close()
                SetEnable(True)
            End Try
        Else
            Exit Sub
        End If
        Exit Sub


    End Sub
    ''' <summary>
    ''' An mFlag of 1 selects PXR and any other value selects PXG. The flag chooses the confirmation
    ''' message, the file extension and filter, the target table and hashtables, and the final
    ''' message.
    ''' </summary>
    Private Sub PXRPXGImport(ByVal mFlag As Integer)
        Try
            Dim strMSG As String
            If (mFlag = 1) Then
                strMSG = GetXMLMessage("PXRConfirmMessage")
            Else
                strMSG = GetXMLMessage("PXGConfirmMessage")
            End If

            If (MessageBox.Show(strMSG, Me.Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes) Then
                Exit Sub
            End If

            With openCSVFiledlg
                'ファイルが存在するか
                .CheckFileExists = True
                'パスが存在するか
                .CheckPathExists = True
                'デフォルトの拡張子
                Dim strPXRPXGFileExt As String
                If (mFlag = 1) Then
                    .DefaultExt = "pxr"
                    strPXRPXGFileExt = ".pxr"
                Else
                    .DefaultExt = "pxg"
                    strPXRPXGFileExt = ".pxg"
                End If
                '参照しているショートカットの解決
                .DereferenceLinks = True
                '[ファイルの種類]に表示される選択肢を作る

                If (mFlag = 1) Then
                    .Filter = "PXR files (*.pxr)|*.pxr|All files|*.*"
                Else
                    .Filter = "PXG files (*.pxg)|*.pxg|All files|*.*"
                End If

                '複数ファイルの選択を不可にする
                .Multiselect = False
                'ディレクトリを復元する
                .RestoreDirectory = True

                'ヘルプボタンを表示する
                .ShowHelp = True
                'ReadOnlyチェックボックスを表示しない
                .ShowReadOnly = False
                'ReadOnlyチェックボックスを初期状態でオフにする
                .ReadOnlyChecked = False
                'ダイアログボックスに表示されるタイトルを設定する
                .Title = "Select a file to open"
                'ファイル名を正しい形式かどうかチェックする
                .ValidateNames = True
                If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    Try


                        ' The extension is looked for anywhere in the lowercased path. For
                        ' example, "data.pxr.txt" also passes the PXR check.
                        If (.FileName.ToLower.Contains(strPXRPXGFileExt) = False) Then
                            MessageOutPut(GetXMLMessage("extMessage"), 10)
                            Exit Sub
                        End If

                        Dim rvalue As Boolean
                        If (mFlag = 1) Then
                            ' The file is parsed into the PXR or PXG table and hashtables. When it
                            ' returns False, the recalculation chain and the success message are
                            ' skipped.
                            rvalue = PXRPXGToDataGrid(.FileName, m_PXRdataTable, m_PXRHashtable, _
                                m_PXRPXFHashtable, mFlag)
                        Else
                            rvalue = PXRPXGToDataGrid(.FileName, m_PXGdataTable, m_PXGHashtable, _
                                                           m_PXGPXFHashtable, mFlag)

                        End If
                        If rvalue = False Then
                            Exit Sub
                        End If
                        ' Derived values are rebuilt in this order after the import.
                        ' setMinMaxBySvLSvh gets True here, where the limit buttons pass False.
                        SetAlarmATP()
                        setTCByTCUS(ROW_TCUS)
                        setMinMaxBySvLSvh(True)
                        ReBGColor(0)
                        Recalculation(CalculationFlag.NotChangeViewValue)
                        setMask()

                        SetGridInitValue()
                        GridValueCompare()
                        If (mFlag = 1) Then
                            strMSG = GetXMLMessage("pxrMessage")

                        Else
                            strMSG = GetXMLMessage("pxgMessage")
                        End If
                        MessageOutPut(strMSG, 10)
                    Catch ex As Exception
                        MessageOutPut(ex.Message, MsgLvl.err_fatal)


                    End Try

                End If
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)


        End Try

    End Sub
   
    Private Sub PXRToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PXRToolStripMenuItem.Click
        PXRPXGImport(1)
    End Sub

    Private Sub PXGToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PXGToolStripMenuItem.Click
        PXRPXGImport(2)
    End Sub

    ''' <summary>
    ''' Writes one imported value into the m_dataTable row found by abbrName. Names missing from
    ''' m_AbbrNameHashtable are ignored. m_DataCheckFlag is cleared on every call, even for unknown
    ''' names.
    ''' </summary>
    Private Sub PXRPXGData_Convert(ByVal abbrName As String, ByVal dValue As Double)

        Dim rvalue As Boolean = True
        Dim irow As Integer
        Dim mPCValue As Long

        m_DataCheckFlag = False
        Try


            irow = -1
            If IsNothing(m_AbbrNameHashtable(abbrName)) = False Then
                irow = m_AbbrNameHashtable(abbrName)
            Else
                Exit Sub
            End If

            'PXF内部変数に代入
            m_dataTable.Rows(irow).Item("PCValue") = CLng(dValue)
            '計算式を解く
            If IsDBNull(m_dataTable.Rows(irow).Item("AttrString")) Or m_dataTable.Rows(irow).Item("AttrString").Equals("") Then


                m_tParameter.Value = dValue



                ' The PV rows are read from the table as it is now. A row converted before the PV
                ' rows are imported therefore uses their previous values.
                m_tParameter.Pvb = m_dataTable.Rows(ROW_PVB).Item("PCValue")
                m_tParameter.Pvd = m_dataTable.Rows(ROW_PVD).Item("PCValue")
                m_tParameter.Pvf = m_dataTable.Rows(ROW_PVF).Item("PCValue")

                With m_dataTable.Rows(irow)
                    m_tParameter.AbbrName = .Item("AbbrName")
                    m_tParameter.Max = .Item("Max")
                    m_tParameter.Min = .Item("Min")
                    m_tParameter.InpMax = .Item("InpMax")
                    m_tParameter.InpMin = .Item("InpMin")
                    m_tParameter.Formula = .Item("Formula")
                    m_tParameter.FloatPoint = .Item("FloatPoint")
                End With

                ' The formula steps run in this order: FormulaRound, then FormulaToPCValue, then
                ' FormulaToValue. Only a successful conversion replaces the PCValue stored above.
                m_tParameter.FormulaRound()
                rvalue = True
                Try
                    ' A conversion failure clears rvalue, and the row keeps the value set above.
                    rvalue = m_tParameter.FormulaToPCValue(mPCValue)


                Catch ex As Exception
                    rvalue = False
                End Try
                m_tParameter.FormulaToValue()

                If rvalue Then m_dataTable.Rows(irow).Item("PCValue") = m_tParameter.PCValue

            Else
                ' Rows with an attribute string skip the formula and store the imported number
                ' unchanged.
                m_dataTable.Rows(irow).Item("PCValue") = dValue

            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)

        End Try
    End Sub

End Class
