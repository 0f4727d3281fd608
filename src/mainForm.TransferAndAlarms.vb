' Moves parameter values between the grid and the selected station over SerialPort1, and keeps the
' related grid rows consistent afterwards. DownLoad_Click commits any open edit, then re-validates
' and recalculates the grid, then connects, checks the version and sends. UpLoad_Click connects,
' checks the version and receives, then rebuilds the PvD choices, alarm ranges, masks and the
' comparison baseline from the received values. Both run the serial work between SetEnable(False)
' and SetEnable(True), and close the port in Finally if it is open. The lookup helpers translate
' between device words and the PCValue column of m_dataTable through m_AdressHashtable and
' m_AbbrNameHashtable, and MessageOutPut routes each message to the log, the status label or a
' message box by level.
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    '前回設定されたＰｖｄの値を保存するためのもの

    '簡単設定 y方向 x方向　■方向


    Private Sub DownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownLoadToolStripMenuItem.Click, DownLoad.Click

        ' Sends the grid's values to the station chosen in Others.SelectStationItem. The grid is
        ' prepared and checked before the port is touched, and each communication step ends the
        ' sequence when it returns False.
        Dim rtnflag As Boolean

        ' Every Exit Sub below still runs the Finally block. So SetEnable(True) and the port close
        ' also happen when the user declines or CheckItem fails, even though SetEnable(False) was
        ' never called.
        Try
            ' Parsed as (Show(...) = Yes) = False, so any answer other than Yes returns.
            If MessageBox.Show(Others.GetXMLMessage("DownLoadConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes = False Then Exit Sub

            ' CurrentCell is Nothing when no cell is selected, and then there is no edit to end.
            If IsNothing(DataGridView1.CurrentCell) = False Then
                ' Sends Enter to the grid to end the current cell edit, the same way a keystroke
                ' would, before the checks below read the values.
                If DataGridView1.CurrentCell.IsInEditMode = True Then
                    '現在編集中のセルを確定する
                    SendKeys.Send("{Enter}")
                End If
            End If


            '一般グリッドで数値が正常範囲なのかグリッドデータ変更時にチェックしていないため念のため正常範囲内かチェックする。
            '正常範囲外であればMin,Maxを元に戻す
            setMinMaxBySvLSvh(True)

            '背景色初期化
            ReBGColor(0)

            '再計算
            Recalculation(CalculationFlag.NotChangeValue)

            'マスク設定
            setMask()

            ' Runs before GridValueCompare so the comparison baseline comes from the values just
            ' recalculated.
            SetGridInitValue()  '2016.07.21 データグリッド色付け対応
            GridValueCompare()

            'チェック処理実施
            If Not CheckItem(1) Then Exit Sub


            ' CInt throws if the selection is not numeric, and that ends in the Catch below as a
            ' fatal message. The one number is passed to both VerSerial and SndData.
            Dim StationNo As Integer = CInt(Others.SelectStationItem)

            ' Disables the controls and starts Timer1 for the length of the serial exchange;
            ' Finally reverses both.
            SetEnable(False)
            ' Called before and after the transfer so the bar starts and ends empty.
            ProgressBarInit()


            '通信接続
            rtnflag = Connect()
            ' A failed step aborts without sending; the port is still closed in Finally.
            If rtnflag = False Then Exit Sub

            'バージョンチェック
            rtnflag = VerSerial(StationNo)
            If rtnflag = False Then Exit Sub

            'Ｑｖで書き込み可能かチェックする
            If CheckDo() = False Then Exit Sub

            'PC->PXF
            rtnflag = SndData(StationNo, True)
            ' ReBGColor(1) runs only after a successful send. On failure the colours stay as
            ' ReBGColor(0) and GridValueCompare left them.
            If rtnflag = True Then
                '背景色再セット
                ReBGColor(1)

                ' Level 10 shows an information box, sets the status label and zeroes the progress
                ' bar.
                MessageOutPut(Others.GetXMLMessage("downloadMessage"), 10)
            End If


        Catch ex As Exception
            ' Any exception from preparation or communication ends the transfer here, and Finally
            ' still restores the form.
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally

            ' Closed only when open, because Connect may have failed or never been reached.
            If SerialPort1.IsOpen = True Then
                SerialPort1.Close()
            End If

            ProgressBarInit()

            ' Runs last: it stops Timer1, resets the send and receive flags and re-enables the
            ' controls.
            SetEnable(True)

        End Try

    End Sub

    '***************************************************************************
    ' 名称    : UpLoad_Click
    ' 機能    : CPUから読込
    '***************************************************************************
    Private Sub UpLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpLoadToolStripMenuItem.Click, UpLoad.Click

        ' Reads the station's values into the grid through RcvData, then rebuilds each value
        ' derived from them. The rebuilding runs only when Connect, VerSerial and RcvData all
        ' return True.
        Dim rtnflag As Boolean

        Try
            ' When m_LoadEventFlag is set, both the confirmation and the completion box are
            ' skipped, so the read runs without any prompt.
            If m_LoadEventFlag = False Then
                If MessageBox.Show(Others.GetXMLMessage("UpLoadConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes = False Then Exit Sub
            End If

            SetEnable(False)
            ProgressBarInit()


            ' Each step runs only if the one before returned True. Unlike DownLoad_Click, CheckDo
            ' is not called before receiving.
            rtnflag = Connect()
            If rtnflag = True Then
                rtnflag = VerSerial(CInt(Others.SelectStationItem))
            End If
            If rtnflag = True Then
                rtnflag = RcvData(CInt(Others.SelectStationItem), 1)
                ' The order matters. The PvD choices and alarm ranges are rebuilt from the
                ' received values first, then the limits and masks. SetGridInitValue runs before
                ' GridValueCompare so the received data becomes the baseline for comparison.
                If rtnflag = True Then
                    'PVTPVU変換（機種変換時の初期化の時PVU PVT両方かわってしまうため)
                    PvTPvUChange(3)

                    SetAlarmATP()

                    '2016.04.04 STのTCマスクに応じてTCとCS値マスクを再設定
                    setTCByTCUS(Others.ROW_TCUS)


                    ' Called with False after a read, while DownLoad_Click passes True before
                    ' sending.
                    setMinMaxBySvLSvh(False)

                    ReBGColor(0)
                    ' NotChangeViewValue here, while a download recalculates with NotChangeValue.
                    Recalculation(CalculationFlag.NotChangeViewValue)

                    'マスクを設定
                    setMask()

                    'CPUデータがカレントデータとして設定されるため初期値をカレントデータで更新
                    SetGridInitValue()

                    '背景色再セット
                    GridValueCompare()


                    If m_LoadEventFlag = False Then
                        MessageOutPut(Others.GetXMLMessage("uploadMessage"), 10)
                    End If
                End If

            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally

            If SerialPort1.IsOpen = True Then
                SerialPort1.Close()
            End If

            ProgressBarInit()

            SetEnable(True)

        End Try

    End Sub

    '***************************************************************************
    ' 名称    : SetEnable
    ' 機能    : IO操作中の他のボタンの使用不可、使用可を設定
    '***************************************************************************
    Private Sub SetEnable(ByVal mbool As Boolean)

        ' Timer1 runs only while the controls are disabled, that is during serial I/O, and it
        ' stops when they are enabled again.
        Try
            Timer1.Enabled = Not mbool
            MenuStrip1.Enabled = mbool
            CSVLoad.Enabled = mbool
            CSVSave.Enabled = mbool
            UpLoad.Enabled = mbool
            DownLoad.Enabled = mbool
            ToolStripButtonStationSingle.Enabled = mbool
            ToolStripButtonStationMulti.Enabled = mbool
            ToolStripButtonUpdateList.Enabled = mbool
            ToolStripButtonCommSet.Enabled = mbool
            Me.Report.Enabled = mbool
            ToolStripButtonMode.Enabled = mbool

            ' On re-enable the send and receive flags go back to False with their strings at "1".
            ' The tick handler is then called once directly, because the timer has just stopped
            ' and will not fire again.
            If mbool = True Then
                SendFlag = False
                SendFlagString = "1"
                RecvFlag = False
                RecvFlagString = "1"
                Timer1_Tick(Nothing, Nothing)
            End If

            ' Pumps pending messages so the new enabled state is painted before the caller's
            ' synchronous serial calls run on the UI thread.
            Application.DoEvents()

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    '***************************************************************************
    ' 名称    : GetGridValueByAdress
    ' 機能    : データグリッドから値を取得する。（リスト指定番地読込時に使用する。）
    '***************************************************************************
    Private Function GetGridValueByAdress(ByVal mAdress As Long, ByRef mValue As Long) As Boolean

        ' Finds the row for a device address in m_AdressHashtable and returns its PCValue in
        ' device form through mValue. An address with no entry is not an error: the result is True
        ' with mValue 0.
        Dim mRow As Integer
        Dim mFlag As Boolean

        Try

            GetGridValueByAdress = True
            mValue = 0

            ' The Hashtable indexer returns Nothing for a missing key instead of throwing, and
            ' this test relies on that.
            If m_AdressHashtable(mAdress) IsNot Nothing Then
                mRow = CInt(m_AdressHashtable(mAdress))

                If mRow > DataGridView1.RowCount Then
                    GetGridValueByAdress = False
                    Exit Function
                End If

                ' PCValue is read from m_dataTable with the row index used for DataGridView1, so
                ' the table rows and grid rows must stay in the same order.
                mValue = m_dataTable.Rows(mRow).Item("PCValue")

                'デシマル表示のデータの場合
                mFlag = CBool(m_dataTable.Rows(mRow).Item("Formula") = 10 _
                               Or m_dataTable.Rows(mRow).Item("Formula") = 11 _
                               Or m_dataTable.Rows(mRow).Item("Formula") = 5)


                ' Rows with Formula 5, 10 or 11 pass through unchanged; every other formula goes
                ' through ChangeValueToMachine.
                If Not mFlag Then
                    mValue = ChangeValueToMachine(mValue)
                End If

            Else
                mValue = 0
            End If


        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            GetGridValueByAdress = False
        End Try

    End Function

    '******************************************************************************************
    ' 機能：データグリッドに値を設定する。（リスト指定番地書込時に使用する。）
    '    入力引数 mAdress As Long ：設定する値の番地
    '    入力引数 mValue  As UShort ：設定する値
    '    戻  値   As Boolean ：設定結果
    '******************************************************************************************
    Private Function SetGridValueByAdress(ByVal mAdress As Long, ByVal mValue As UShort) As Boolean

        ' The inverse of GetGridValueByAdress: writes a device word into PCValue. Unlike the
        ' getter, an unknown address returns False.
        Dim mRow As Integer
        Dim mFlag As Boolean


        Try
            SetGridValueByAdress = True

            If m_AdressHashtable(mAdress) IsNot Nothing Then
                mRow = CInt(m_AdressHashtable.Item(mAdress))

                If mRow > DataGridView1.RowCount Then
                    SetGridValueByAdress = False
                    Exit Function
                End If

                'デシマル表示のデータの場合
                mFlag = CBool(m_dataTable.Rows(mRow).Item("Formula") = 10 _
                               Or m_dataTable.Rows(mRow).Item("Formula") = 11 _
                               Or m_dataTable.Rows(mRow).Item("Formula") = 5)
                ' For Formula 5, 10 or 11 the word is stored as it is and True is returned at
                ' once; other formulas store ChangeValueToPC(mValue).
                If mFlag Then
                    m_dataTable.Rows(mRow).Item("PCValue") = mValue

                    Exit Function
                End If


                m_dataTable.Rows(mRow).Item("PCValue") = ChangeValueToPC(mValue)
            Else
                SetGridValueByAdress = False
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            SetGridValueByAdress = False
        End Try

    End Function

    '******************************************************************************************
    ' 機能：引数のアドレスが格納されている行の背景色をかえる
    '    入力引数 mAdress As Long ：設定する値の番地
    '    入力引数 mValue  As UShort ：アドレスに設定する値
    '    戻  値   As Boolean ：設定結果
    '******************************************************************************************
    Private Function SetCompareColorByAdress(ByVal mAdress As Long, ByVal mValue As UShort) As Boolean

        ' Compares a device word with the grid's current PCValue for that address without changing
        ' any data. Only the Name cell of the row is recoloured.
        Dim mRow As Integer
        Dim mFlag As Boolean
        Dim mPCValue As Long

        Try
            SetCompareColorByAdress = True

            If m_AdressHashtable(mAdress) IsNot Nothing Then
                mRow = CInt(m_AdressHashtable.Item(mAdress))

                If mRow > DataGridView1.RowCount Then
                    SetCompareColorByAdress = False
                    Exit Function
                End If

                'デシマル表示のデータの場合
                mFlag = CBool(m_dataTable.Rows(mRow).Item("Formula") = 10 _
                               Or m_dataTable.Rows(mRow).Item("Formula") = 11 _
                               Or m_dataTable.Rows(mRow).Item("Formula") = 5)
                ' Uses the same Formula 5/10/11 rule as SetGridValueByAdress, so both sides are
                ' compared in PC units.
                If mFlag Then
                    mPCValue = mValue
                Else
                    mPCValue = ChangeValueToPC(mValue)
                End If
                With DataGridView1.Rows(mRow).Cells

                    ' On a mismatch the Name cell gets m_BKColor(1) and its tooltip shows the
                    ' device value in PC units. For example, device word 100 on a Formula 10 row
                    ' against PCValue 120 colours the cell and shows "100". A match restores
                    ' m_BKColor(0) and clears the tooltip.
                    If m_dataTable.Rows(mRow).Item("PCValue") <> mPCValue Then
                        .Item("Name").Style.BackColor = m_BKColor(1)
                        .Item("Name").ToolTipText = mPCValue.ToString
                    Else
                        .Item("Name").Style.BackColor = m_BKColor(0)
                        .Item("Name").ToolTipText = ""
                    End If

                End With


            Else
                SetCompareColorByAdress = False
            End If


        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            SetCompareColorByAdress = False
        End Try

    End Function

    '******************************************************************************************
    ' 機能：データグリッドから値を取得する。（リスト指定名称読込時に使用する。）
    '    入力引数 mAbbr As String ：指定名称
    '    入力引数 mValue  As String ：読込結果文字列
    '    戻  値   As Boolean ：読込結果
    '******************************************************************************************
    Private Function GetGridValueByAbbrName(ByVal mAbbr As String, ByRef mValue As String) As Boolean

        ' Returns the text shown in the row's Value cell, not PCValue, so a combo-box row gives
        ' its displayed item. mValue is cleared before the Try, so an unknown name or a failure
        ' returns "" with False.
        Dim mRow As Integer

        GetGridValueByAbbrName = True
        mValue = ""

        Try

            If Not IsNothing(m_AbbrNameHashtable(mAbbr)) Then
                mRow = CInt(m_AbbrNameHashtable.Item(mAbbr))

                If mRow > DataGridView1.RowCount Then
                    GetGridValueByAbbrName = False
                    Exit Function
                End If

                mValue = DataGridView1.Rows(mRow).Cells.Item("Value").Value

            Else
                GetGridValueByAbbrName = False
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            GetGridValueByAbbrName = False
        End Try

    End Function

    '******************************************************************************************
    ' 機能：データグリッドから値を取得する。（リスト指定名称読込込時に使用する。）
    '    入力引数 mAbbr As String ：指定名称
    '    入力引数 mValue  As Long ：PCXP読込結果文字列
    '    戻  値   As Boolean ：読込結果
    '******************************************************************************************
    Private Function GetGridPCValueByAbbrName(ByVal mAbbr As String, ByRef mValue As Long) As Boolean

        ' Returns the raw PCValue from m_dataTable without ChangeValueToMachine, unlike
        ' GetGridValueByAdress. An unknown name gives False with mValue 0.
        Dim mRow As Integer

        GetGridPCValueByAbbrName = True
        mValue = 0

        Try

            If Not IsNothing(m_AbbrNameHashtable(mAbbr)) Then
                mRow = CInt(m_AbbrNameHashtable.Item(mAbbr))

                If mRow > DataGridView1.RowCount Then
                    GetGridPCValueByAbbrName = False
                    Exit Function
                End If

                mValue = m_dataTable.Rows(mRow).Item("PCValue")

            Else
                GetGridPCValueByAbbrName = False
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            GetGridPCValueByAbbrName = False
        End Try

    End Function

    '******************************************************************************************
    ' 機能：調整値をテキストで出力する。
    '******************************************************************************************
    Private Sub Report_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' After confirmation, writes the report through SaveCSVAndText(0). The completion message
        ' appears only if that call returns True.
        Dim rtnflag As Boolean

        Try
            If MessageBox.Show(Others.GetXMLMessage("ReportConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes = False Then Exit Sub

            rtnflag = SaveCSVAndText(0)
            If rtnflag Then MessageOutPut(Others.GetXMLMessage("reportMessage"), 10)

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try


    End Sub

    '***************************************************************************
    ' 名称    : MessageOutPut
    ' 機能    : pxflogファイル出力
    '         : 入力引数 msg   As String :   出力メッセージ
    '         : 入力引数 mFlag As Integer:   出力先フラグ
    '***************************************************************************
    Private Sub MessageOutPut(ByVal msg As String, ByVal mFlag As Integer)

        ' mFlag picks the outputs. 1 logs only; 2 logs and shows a critical box; 3 and 4 log, set
        ' CommunicationResult and show a critical box; 5 logs and sets the label without a box. 10
        ' shows an information box, sets the label and zeroes ToolStripProgressBar1, and any other
        ' value sets the label and shows an information box without logging.
        Try

            Select Case mFlag
                Case 1
                    Others.LogWrite(msg)

                Case 2
                    Others.LogWrite(msg)
                    MsgBox(msg, MsgBoxStyle.Critical, Me.Text)

                Case 3
                    Others.LogWrite(msg)
                    CommunicationResult.Text = msg
                    MsgBox(msg, MsgBoxStyle.Critical, Me.Text)

                Case 4
                    Others.LogWrite(msg)
                    CommunicationResult.Text = msg
                    MsgBox(msg, MsgBoxStyle.Critical, Me.Text)

                Case 5
                    Others.LogWrite(msg)
                    CommunicationResult.Text = msg

                Case 10
                    MsgBox(msg, MsgBoxStyle.Information, Me.Text)
                    CommunicationResult.Text = msg
                    ToolStripProgressBar1.Value = 0

                Case Else
                    CommunicationResult.Text = msg
                    MsgBox(msg, MsgBoxStyle.Information, Me.Text)

            End Select

        Catch ex As Exception
            ' Only logged: mode 3 would set the label that may have failed, and fail again.
            MessageOutPut(ex.Message, 1)
        End Try

    End Sub
    '***************************************************************************
    ' 名称    : SetAlarm
    ' 機能    : アラームの設定
    '         : 入力引数 mNo As Integer     : 第n警報 
    '         : 入力引数 mAlarm As Integer  : 警報種類 
    '***************************************************************************
    Private Sub SetAlarm(ByVal mNo As Integer, ByVal mAlarm As Integer)

        ' Sets the Min, Max and Formula columns of the low and high rows of the mNo-th alarm for
        ' alarm type mAlarm. Each row picks one of two ranges held in its own MinMax column.
        Dim mMinMaxVL As String   '下限の親指令の１つ上にある親指令のデータ
        Dim mMinMaxVH As String   '上限の親指令の１つ上にある親指令のデータ
        Dim mRowLA As Integer     ' 第ｎ警報の行
        Dim mRowHA As Integer     ' 第ｎ警報上限の行
        Dim mMinMax() As String   '上位の親指令の配列
        Dim mMinSt() As String    '上位の親指令の配列
        Dim mRowCount As Integer  ' 最大行情報
        ' mNo indexes these arrays, so only 0 to 5 are valid. The strings are the keys into
        ' m_AbbrNameHashtable.
        Dim mAlarmAL() As String = {"AL1 A1-L", "AL2 A2-L", "AL3 A3-L", "AL4 A4-L", "AL5 A5-L", "AL6 A6-L"}
        Dim mAlarmAH() As String = {"A1-H", "A2-H", "A3-H", "A4-H", "A5-H", "A6-H"}

        Try
            mRowLA = m_AbbrNameHashtable(mAlarmAL(mNo))
            mRowHA = m_AbbrNameHashtable(mAlarmAH(mNo))

            mRowCount = DataGridView1.Rows.Count

            ' If either row lies beyond the grid, both rows are left unchanged.
            If mRowLA >= mRowCount Or mRowHA >= mRowCount Then
                Exit Sub
            End If

            With m_dataTable

                ' If either row has no MinMax text, both rows are left unchanged.
                If IsDBNull(.Rows(mRowLA).Item("MinMax")) Then Exit Sub
                If IsDBNull(.Rows(mRowHA).Item("MinMax")) Then Exit Sub

                mMinMaxVL = .Rows(mRowLA).Item("MinMax")
                mMinMaxVH = .Rows(mRowHA).Item("MinMax")

            End With

            ' Each MinMax string splits into four entries. Entries 0 and 1 form one range, always
            ' written with Formula 1, and entries 2 and 3 form the other, written with Formula 2.
            mMinMax = mMinMaxVL.Split(","c)
            mMinSt = mMinMaxVH.Split(","c)

            '-------------------------------------------------
            'ミニマックスは４種類しか設定はできない。
            'Min開始,Min終了,Max開始,Max終了
            '-------------------------------------------------
            If mMinMax.Length <> 4 Or mMinSt.Length <> 4 Then Exit Sub

            ' Each case writes both rows; the cases differ only in which range each row takes. For
            ' example, with low-row MinMax "-50,50,0,100", mAlarm 5 gives the low row Min 0, Max
            ' 100, Formula 2, while mAlarm 0 gives Min -50, Max 50, Formula 1.
            Select Case mAlarm

                Case 0, 1, 2, 3, 4, 16, 20, 24, 28

                    ' m_tParameter is reused as scratch for each row, and it keeps the values of
                    ' the last row written when the method returns.
                    With m_tParameter
                        .Formula = 1
                        .Min = mMinMax(0)
                        .Max = mMinMax(1)
                    End With
                    With m_dataTable.Rows(mRowLA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With

                    With m_tParameter
                        .Formula = 1
                        .Min = mMinSt(0)
                        .Max = mMinSt(1)
                    End With
                    With m_dataTable.Rows(mRowHA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With


                Case 5, 6, 7, 8, 9, 10, 11, 17, 21, 25, 29
                    With m_tParameter
                        .Formula = 2
                        .Min = mMinMax(2)
                        .Max = mMinMax(3)
                    End With
                    With m_dataTable.Rows(mRowLA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With

                    With m_tParameter
                        .Formula = 2
                        .Min = mMinSt(2)
                        .Max = mMinSt(3)
                    End With
                    With m_dataTable.Rows(mRowHA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With

                ' Types 18, 22, 26 and 30 split the rows. The high row takes its first range with
                ' Formula 1, and the low row takes its second range with Formula 2.
                Case 18, 22, 26, 30
                    With m_tParameter
                        .Formula = 1
                        .Min = mMinSt(0)
                        .Max = mMinSt(1)
                    End With
                    With m_dataTable.Rows(mRowHA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With

                    With m_tParameter
                        .Formula = 2
                        .Min = mMinMax(2)
                        .Max = mMinMax(3)
                    End With
                    With m_dataTable.Rows(mRowLA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With

                ' Types 19, 23, 27 and 31 are the mirror case: the high row takes its second range
                ' with Formula 2, and the low row its first range with Formula 1.
                Case 19, 23, 27, 31
                    With m_tParameter
                        .Formula = 2
                        .Min = mMinSt(2)
                        .Max = mMinSt(3)
                    End With
                    With m_dataTable.Rows(mRowHA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With
                    With m_tParameter
                        .Formula = 1
                        .Min = mMinMax(0)
                        .Max = mMinMax(1)
                    End With
                    With m_dataTable.Rows(mRowLA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With

                ' Any type not listed above is handled the same way as the first case.
                Case Else

                    With m_tParameter
                        .Formula = 1
                        .Min = mMinMax(0)
                        .Max = mMinMax(1)
                    End With
                    With m_dataTable.Rows(mRowLA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With

                    With m_tParameter
                        .Formula = 1
                        .Min = mMinSt(0)
                        .Max = mMinSt(1)
                    End With
                    With m_dataTable.Rows(mRowHA)
                        .Item("Min") = m_tParameter.Min
                        .Item("Max") = m_tParameter.Max
                        .Item("Formula") = m_tParameter.Formula
                    End With
            End Select

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    ''' <summary>
    ''' 機種の最大と最小を変更する。
    ''' </summary>
    ''' <param name="mFlag">1:機種変時 2:PVD変更時 3:CPU読込時</param>
    ''' <remarks></remarks>
    Private Sub PvTPvUChange(ByVal mFlag As Integer)

        ' Picks the routine by Others.m_PXRMode, the PXF one when it is False and the PXR one
        ' otherwise, and passes mFlag through unchanged.
        If Not Others.m_PXRMode Then

            PvTPvUChange_PXF(mFlag)
        Else

            PvTPvUChange_PXR(mFlag)
        End If


    End Sub

    ''' <summary>
    ''' 機種の最大と最小を変更する。
    ''' </summary>
    ''' <param name="mFlag">1:機種変時 2:PVD変更時 3:CPU読込時</param>
    ''' <remarks></remarks>
    Private Sub PvTPvUChange_PXF(ByVal mFlag As Integer)

        ' Recomputes PvB, PvF and the PvD choice list from the PvT and PvU values. The third
        ' argument of mchgValue_PXF selects the result: 0 for PvB, 1 for PvF, 2 for the highest
        ' PvD list index and 3 for the PvD index, which is also the decimal exponent. mFlag 1
        ' resets everything from these results, 2 rescales and clamps PvB and PvF after a PvD
        ' change, and 3 rebuilds the PvD list while keeping the stored PvD where it fits.
        Dim mComboBoxCell As DataGridViewComboBoxCell
        Dim mBuff() As String
        Dim mMax As Integer
        Dim i As Integer
        Dim mIRegisterValue As Long
        Dim mConvertedTempValue As Long
        Dim mConvertedUltValue As Long
        Dim mRowPvT As Integer
        Dim mRowPvU As Integer
        Dim mRowPvD As Integer
        Dim mRowPvF As Integer
        Dim mRowPvB As Integer
        Dim mRowCount As Integer
        Dim mStrBuff As String

        Try

            mRowPvT = Others.ROW_PVT
            mRowPvU = Others.ROW_PVU

            mRowPvF = Others.ROW_PVF
            mRowPvB = Others.ROW_PVB
            mRowPvD = Others.ROW_PVD

            mRowCount = DataGridView1.Rows.Count

            ' Only the PvT and PvU rows are checked against the grid row count before reading.
            If mRowPvT >= mRowCount Or mRowPvU >= mRowCount Then
                Exit Sub
            End If

            With m_dataTable
                mConvertedTempValue = .Rows(mRowPvT).Item("PCValue")
                mConvertedUltValue = .Rows(mRowPvU).Item("PCValue")

                ' mIRegisterValue starts as the current PvD index. Cases 1 and 3 may replace it,
                ' and its final value becomes mOldPvdValue.
                mIRegisterValue = .Rows(mRowPvD).Item("PCValue")
            End With

            Select Case mFlag

                ' When PvT is outside 37 to 43, the PvB and PvF results are multiplied by 10
                ' raised to result 3; inside that range they are stored unscaled. For example,
                ' result 0 of 50 with result 3 of 1 stores 500 in PvB.
                Case 1
                    'PXRの場合、pid制御、ゾーン制御、プログラム制御、AT/ST/R-on手動の範囲は小数点第1位
                    If mConvertedTempValue < 37 Or mConvertedTempValue > 43 Then
                        With m_dataTable.Rows(mRowPvB)
                            .Item("PCValue") = mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 0) * CInt(System.Math.Pow(10, (mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 3))))
                        End With
                        With m_dataTable.Rows(mRowPvF)
                            .Item("PCValue") = mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 1) * CInt(System.Math.Pow(10, (mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 3))))
                        End With
                    Else
                        With m_dataTable.Rows(mRowPvB)
                            .Item("PCValue") = mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 0)
                        End With
                        With m_dataTable.Rows(mRowPvF)
                            .Item("PCValue") = mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 1)
                        End With
                    End If

                    With m_dataTable.Rows(mRowPvD)


                        ' The Value cell is cleared before its item list is rebuilt, so it never
                        ' holds a value that is missing from the new list. Afterwards it is set to
                        ' the item at the PvD index.
                        mComboBoxCell = DataGridView1.Rows(mRowPvD).Cells("Value")
                        DataGridView1.Rows(mRowPvD).Cells.Item("Value").Value = Nothing

                        mComboBoxCell.Items.Clear()

                        mStrBuff = m_dataTable.Rows(mRowPvD).Item("AttrString").ToString
                        mBuff = mStrBuff.Split(","c)

                        mMax = CInt(mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 2))

                        ' Adds entries 0 through mMax inclusive, that is mMax + 1 items.
                        ' AttrString must hold at least that many comma-separated entries,
                        ' otherwise the index error ends in the Catch.
                        For i = 0 To mMax
                            mComboBoxCell.Items.Add(mBuff(i))
                        Next

                        mIRegisterValue = mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 3)

                        .Item("PCValue") = mIRegisterValue

                        ' mIRegisterValue comes from result 3 and is used directly as the list
                        ' index.
                        DataGridView1.Rows(mRowPvD).Cells.Item("Value").Value = mComboBoxCell.Items(mIRegisterValue)

                    End With

                ' Runs after PvD changes. PvB and PvF are rescaled by the change in decimal places
                ' since the last call, then clamped to their rows' Min and Max.
                Case 2
                    'Pvd変更の場合 PvT Pvu最大値変更によりその機種の範囲外になった場合、そのPvTPvUの最大値に置き換える
                    With m_dataTable
                        Dim mPvB As Long
                        Dim mPvF As Long

                        mPvB = .Rows(mRowPvB).Item("PCValue")
                        mPvF = .Rows(mRowPvF).Item("PCValue")

                        'PXRの場合、pid制御、ゾーン制御、プログラム制御、AT/ST/R-on手動の範囲は小数点第1位
                        If mConvertedTempValue < 37 Or mConvertedTempValue > 43 Then
                            ' The exponent is the new PvD minus mOldPvdValue: going from 1 to 2
                            ' multiplies by 10, and going from 2 to 0 multiplies by 0.01. The
                            ' Double result is rounded back into the Long, so 1234 × 0.01 gives
                            ' 12.
                            mPvB = mPvB * System.Math.Pow(10, (mIRegisterValue - mOldPvdValue))
                            mPvF = mPvF * System.Math.Pow(10, (mIRegisterValue - mOldPvdValue))
                        End If

                        With m_dataTable.Rows(mRowPvB)
                            ' Clamping comes after rescaling, so a value pushed past Max by the
                            ' extra digit is cut back to Max. For example, 9999 × 10 with Max 9999
                            ' ends as 9999.
                            If mPvB < .Item("Min") Then
                                mPvB = .Item("Min")
                            End If

                            If mPvB > .Item("Max") Then
                                mPvB = .Item("Max")
                            End If
                        End With

                        With m_dataTable.Rows(mRowPvF)
                            If mPvF < .Item("Min") Then
                                mPvF = .Item("Min")
                            End If

                            If mPvF > .Item("Max") Then
                                mPvF = .Item("Max")
                            End If
                        End With


                        With m_dataTable
                            .Rows(mRowPvB).Item("PCValue") = mPvB
                            .Rows(mRowPvF).Item("PCValue") = mPvF
                        End With


                    End With

                ' After a read from the station, the PvD list is rebuilt as in case 1. PvB, PvF
                ' and the received PvD index are kept, unless the index exceeds the new highest
                ' index.
                Case 3
                    'PVD変更時　ComboBoxにはAttrで設定されているデータが表示されるため表示値は変わらないかPvTPvU値より大きい場合PvTPvU値にする
                    With m_dataTable.Rows(mRowPvD)

                        mComboBoxCell = DataGridView1.Rows(mRowPvD).Cells("Value")
                        DataGridView1.Rows(mRowPvD).Cells.Item("Value").Value = Nothing

                        mComboBoxCell.Items.Clear()

                        mStrBuff = m_dataTable.Rows(mRowPvD).Item("AttrString").ToString
                        mBuff = mStrBuff.Split(","c)

                        mMax = CInt(mchgValue_PXF(mConvertedUltValue, mConvertedTempValue, 2))

                        For i = 0 To mMax
                            mComboBoxCell.Items.Add(mBuff(i))
                        Next


                        ' For example, a received PvD of 3 with mMax 2 becomes 2. PCValue is
                        ' rewritten only when this cap applies.
                        If mIRegisterValue > CInt(mMax) Then
                            mIRegisterValue = CInt(mMax)

                            .Item("PCValue") = mIRegisterValue
                        End If


                        DataGridView1.Rows(mRowPvD).Cells.Item("Value").Value = mComboBoxCell.Items(mIRegisterValue)


                    End With


            End Select

            ' Stored for the next mFlag 2 call, which scales by the difference from this value. An
            ' exception above skips this update.
            mOldPvdValue = mIRegisterValue

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub


End Class
