' Partial of the main form that keeps related rows of the parameter grid consistent, converts
' 16-bit register values, validates the grid, and talks to an instrument over the serial port.
' PvTPvUChange_PXR uses the PvT and PvU values in m_dataTable to look up bounds and a
' decimal-place count, writes them to the PVB, PVF and PvD rows, and rebuilds the PvD combo cell
' in DataGridView1. It records the resulting PvD in the shared field mOldPvdValue, and its mode 2
' relies on an earlier call having set that field. The serial methods build each read request
' through m_sendMBC in RcvCommand. VerSerial and VerSerial2 then chain several such reads to check
' the firmware revision and operating mode before the lot and serial numbers are shown.
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region "PxU & Pvt & Pvd Change"

    ''' <summary>
    ''' 當PvT或PvU改變時，依PvT來設定 PvU對應的資料，已及PvB的值
    ''' </summary>
    ''' <param name="mFlag">1=最一開始時的初始設定；2=PvT或PvU的數值改變時；3=表單載入時都必須重新填寫PvT的選項</param>
    ''' <remarks></remarks>
    Private Sub PvTPvUChange_PXR(ByVal mFlag As Integer)
        Dim mCell As DataGridViewComboBoxCell
        Dim mInt As Integer
        Dim mCount As Integer
        ' Lookup table indexed as (PvU value, PvT value, field): PvU selects plane 0 or 1 and PvT
        ' selects one of 23 rows. The fields are 0 = min, 1 = max, 2 = highest option index for
        ' the PvD combo, and 3 = the power of ten applied to min and max, which also becomes the
        ' PvD value. It is rebuilt on every call.
        Dim PvdInfo(1, 22, 3) As Double

        '0:Min 1:Max 2:Count 3:的單位 10^xxx
        PvdInfo(0, 0, 0) = 0 : PvdInfo(0, 0, 1) = 150 : PvdInfo(0, 0, 2) = 1 : PvdInfo(0, 0, 3) = 1
        PvdInfo(0, 1, 0) = 0 : PvdInfo(0, 1, 1) = 150 : PvdInfo(0, 1, 2) = 1 : PvdInfo(0, 1, 3) = 1
        PvdInfo(0, 2, 0) = 0 : PvdInfo(0, 2, 1) = 400 : PvdInfo(0, 2, 2) = 1 : PvdInfo(0, 2, 3) = 1
        PvdInfo(0, 3, 0) = 0 : PvdInfo(0, 3, 1) = 400 : PvdInfo(0, 3, 2) = 1 : PvdInfo(0, 3, 3) = 0
        PvdInfo(0, 4, 0) = 0 : PvdInfo(0, 4, 1) = 1700 : PvdInfo(0, 4, 2) = 1 : PvdInfo(0, 4, 3) = 0
        PvdInfo(0, 5, 0) = 0 : PvdInfo(0, 5, 1) = 1800 : PvdInfo(0, 5, 2) = 1 : PvdInfo(0, 5, 3) = 0
        PvdInfo(0, 6, 0) = 0 : PvdInfo(0, 6, 1) = 1700 : PvdInfo(0, 6, 2) = 1 : PvdInfo(0, 6, 3) = 0
        PvdInfo(0, 7, 0) = -199.9 : PvdInfo(0, 7, 1) = 200 : PvdInfo(0, 7, 2) = 1 : PvdInfo(0, 7, 3) = 1
        PvdInfo(0, 8, 0) = 0 : PvdInfo(0, 8, 1) = 800 : PvdInfo(0, 8, 2) = 1 : PvdInfo(0, 8, 3) = 1
        PvdInfo(0, 9, 0) = -100 : PvdInfo(0, 9, 1) = 850 : PvdInfo(0, 9, 2) = 1 : PvdInfo(0, 9, 3) = 0
        PvdInfo(0, 10, 0) = -50 : PvdInfo(0, 10, 1) = 100 : PvdInfo(0, 10, 2) = 1 : PvdInfo(0, 10, 3) = 0
        PvdInfo(0, 11, 0) = 0 : PvdInfo(0, 11, 1) = 150 : PvdInfo(0, 11, 2) = 1 : PvdInfo(0, 11, 3) = 0
        PvdInfo(0, 12, 0) = -200 : PvdInfo(0, 12, 1) = 1300 : PvdInfo(0, 12, 2) = 1 : PvdInfo(0, 12, 3) = 0
        PvdInfo(0, 13, 0) = 0 : PvdInfo(0, 13, 1) = 1300 : PvdInfo(0, 13, 2) = 1 : PvdInfo(0, 13, 3) = 0
        PvdInfo(0, 14, 0) = 0 : PvdInfo(0, 14, 1) = 2300 : PvdInfo(0, 14, 2) = 1 : PvdInfo(0, 14, 3) = 0
        PvdInfo(0, 15, 0) = 0 : PvdInfo(0, 15, 1) = 5000 : PvdInfo(0, 15, 2) = 3 : PvdInfo(0, 15, 3) = 3
        PvdInfo(0, 16, 0) = 1000 : PvdInfo(0, 16, 1) = 5000 : PvdInfo(0, 16, 2) = 3 : PvdInfo(0, 16, 3) = 3
        PvdInfo(0, 17, 0) = 0 : PvdInfo(0, 17, 1) = 1000 : PvdInfo(0, 17, 2) = 3 : PvdInfo(0, 17, 3) = 2
        PvdInfo(0, 18, 0) = 200 : PvdInfo(0, 18, 1) = 1000 : PvdInfo(0, 18, 2) = 3 : PvdInfo(0, 18, 3) = 2
        PvdInfo(0, 19, 0) = 0 : PvdInfo(0, 19, 1) = 2000 : PvdInfo(0, 19, 2) = 3 : PvdInfo(0, 19, 3) = 2
        PvdInfo(0, 20, 0) = 400 : PvdInfo(0, 20, 1) = 2000 : PvdInfo(0, 20, 2) = 3 : PvdInfo(0, 20, 3) = 2
        PvdInfo(0, 21, 0) = -199.9 : PvdInfo(0, 21, 1) = 400 : PvdInfo(0, 21, 2) = 1 : PvdInfo(0, 21, 3) = 1
        PvdInfo(0, 22, 0) = 0 : PvdInfo(0, 22, 1) = 1000 : PvdInfo(0, 22, 2) = 3 : PvdInfo(0, 22, 3) = 1

        ' Plane used when the PvU row holds 1. Its rows 15 to 20 and 22 match plane 0, so only the
        ' other types change with PvU.
        PvdInfo(1, 0, 0) = 32 : PvdInfo(1, 0, 1) = 302 : PvdInfo(1, 0, 2) = 1 : PvdInfo(1, 0, 3) = 1
        PvdInfo(1, 1, 0) = 32 : PvdInfo(1, 1, 1) = 302 : PvdInfo(1, 1, 2) = 1 : PvdInfo(1, 1, 3) = 1
        PvdInfo(1, 2, 0) = 32 : PvdInfo(1, 2, 1) = 752 : PvdInfo(1, 2, 2) = 1 : PvdInfo(1, 2, 3) = 1
        PvdInfo(1, 3, 0) = 32 : PvdInfo(1, 3, 1) = 752 : PvdInfo(1, 3, 2) = 1 : PvdInfo(1, 3, 3) = 0
        PvdInfo(1, 4, 0) = 32 : PvdInfo(1, 4, 1) = 3092 : PvdInfo(1, 4, 2) = 1 : PvdInfo(1, 4, 3) = 0
        PvdInfo(1, 5, 0) = 32 : PvdInfo(1, 5, 1) = 3272 : PvdInfo(1, 5, 2) = 1 : PvdInfo(1, 5, 3) = 0
        PvdInfo(1, 6, 0) = 32 : PvdInfo(1, 6, 1) = 3092 : PvdInfo(1, 6, 2) = 1 : PvdInfo(1, 6, 3) = 0
        PvdInfo(1, 7, 0) = -199.9 : PvdInfo(1, 7, 1) = 392 : PvdInfo(1, 7, 2) = 1 : PvdInfo(1, 7, 3) = 1
        PvdInfo(1, 8, 0) = 32 : PvdInfo(1, 8, 1) = 1472 : PvdInfo(1, 8, 2) = 1 : PvdInfo(1, 8, 3) = 0
        PvdInfo(1, 9, 0) = -148 : PvdInfo(1, 9, 1) = 1562 : PvdInfo(1, 9, 2) = 1 : PvdInfo(1, 9, 3) = 0
        PvdInfo(1, 10, 0) = -58 : PvdInfo(1, 10, 1) = 212 : PvdInfo(1, 10, 2) = 1 : PvdInfo(1, 10, 3) = 0
        PvdInfo(1, 11, 0) = 32 : PvdInfo(1, 11, 1) = 302 : PvdInfo(1, 11, 2) = 1 : PvdInfo(1, 11, 3) = 0
        PvdInfo(1, 12, 0) = -328 : PvdInfo(1, 12, 1) = 2372 : PvdInfo(1, 12, 2) = 1 : PvdInfo(1, 12, 3) = 0
        PvdInfo(1, 13, 0) = 32 : PvdInfo(1, 13, 1) = 2372 : PvdInfo(1, 13, 2) = 1 : PvdInfo(1, 13, 3) = 0
        PvdInfo(1, 14, 0) = 32 : PvdInfo(1, 14, 1) = 4172 : PvdInfo(1, 14, 2) = 1 : PvdInfo(1, 14, 3) = 0
        PvdInfo(1, 15, 0) = 0 : PvdInfo(1, 15, 1) = 5000 : PvdInfo(1, 15, 2) = 3 : PvdInfo(1, 15, 3) = 3
        PvdInfo(1, 16, 0) = 1000 : PvdInfo(1, 16, 1) = 5000 : PvdInfo(1, 16, 2) = 3 : PvdInfo(1, 16, 3) = 3
        PvdInfo(1, 17, 0) = 0 : PvdInfo(1, 17, 1) = 1000 : PvdInfo(1, 17, 2) = 3 : PvdInfo(1, 17, 3) = 2
        PvdInfo(1, 18, 0) = 200 : PvdInfo(1, 18, 1) = 1000 : PvdInfo(1, 18, 2) = 3 : PvdInfo(1, 18, 3) = 2
        PvdInfo(1, 19, 0) = 0 : PvdInfo(1, 19, 1) = 2000 : PvdInfo(1, 19, 2) = 3 : PvdInfo(1, 19, 3) = 2
        PvdInfo(1, 20, 0) = 400 : PvdInfo(1, 20, 1) = 2000 : PvdInfo(1, 20, 2) = 3 : PvdInfo(1, 20, 3) = 2
        PvdInfo(1, 21, 0) = -199.9 : PvdInfo(1, 21, 1) = 752 : PvdInfo(1, 21, 2) = 1 : PvdInfo(1, 21, 3) = 1
        PvdInfo(1, 22, 0) = 0 : PvdInfo(1, 22, 1) = 1000 : PvdInfo(1, 22, 2) = 3 : PvdInfo(1, 22, 3) = 1

        Try
            Dim mRowPvT As Integer = ROW_PVT
            Dim mRowPvU As Integer = ROW_PVU
            Dim mRowPVF As Integer = ROW_PVF
            Dim mRowPVB As Integer = ROW_PVB
            Dim mRowPvD As Integer = ROW_PVD
            Dim gridRowCount As Integer = DataGridView1.Rows.Count

            ' Leaves every row untouched when the PvT or PvU row index lies beyond the grid's row
            ' count.
            If mRowPvT >= gridRowCount Or mRowPvU >= gridRowCount Then Exit Sub

            ' These values are used directly as PvdInfo indices, so PvU must be 0 or 1 and PvT
            ' must be 0 to 22. Anything else raises an exception, which the Catch below reports,
            ' and the routine ends early.
            Dim mPvTValue As Long = m_dataTable.Rows(mRowPvT).Item("PCValue")
            Dim mPvUValue As Long = m_dataTable.Rows(mRowPvU).Item("PCValue")
            Dim mPvdValue As Long = m_dataTable.Rows(mRowPvD).Item("PCValue")

            Select Case mFlag
                Case 1
                    ' VB's And binds tighter than Or, so this reads as PvT < 15 Or (PvT > 20 And
                    ' PvT <> 22). Types 0 to 14 and 21 take the scaled branch; 15 to 20 and 22
                    ' store the table bounds unscaled.
                    If mPvTValue < 15 Or mPvTValue > 20 And Not (mPvTValue = 22) Then
                        With m_dataTable.Rows(mRowPVB)
                            ' Example with PvU = 0 and PvT = 7: min -199.9 times 10^1 gives -1999
                            ' for PVB, and max 200 times 10 gives 2000 for PVF.
                            .Item("PCValue") = PvdInfo(mPvUValue, mPvTValue, 0) * CInt(10 ^ PvdInfo(mPvUValue, mPvTValue, 3))
                        End With
                        With m_dataTable.Rows(mRowPVF)
                            .Item("PCValue") = PvdInfo(mPvUValue, mPvTValue, 1) * CInt(10 ^ PvdInfo(mPvUValue, mPvTValue, 3))
                        End With
                    Else
                        ' Example with PvT = 16: PVB gets 1000 and PVF gets 5000 exactly as
                        ' listed, because the exponent field only drives the PvD choice for these
                        ' types.
                        With m_dataTable.Rows(mRowPVB)
                            .Item("PCValue") = PvdInfo(mPvUValue, mPvTValue, 0)
                        End With
                        With m_dataTable.Rows(mRowPVF)
                            .Item("PCValue") = PvdInfo(mPvUValue, mPvTValue, 1)
                        End With
                    End If
                    With m_dataTable.Rows(mRowPvD)
                        ' The cell value is cleared before its Items list is emptied, so the combo
                        ' cell never holds a value missing from its list, which the DataGridView
                        ' would reject when drawing.
                        mCell = DataGridView1.Rows(mRowPvD).Cells("Value")
                        DataGridView1.Rows(mRowPvD).Cells("Value").Value = Nothing
                        mCell.Items.Clear()
                        Dim tOption As String = m_dataTable.Rows(mRowPvD).Item("AttrString").ToString
                        Dim tSplit() As String
                        tSplit = tOption.Split(",")
                        ' The loop runs from 0 to mCount inclusive and adds mCount + 1 options.
                        ' AttrString must therefore hold at least that many comma-separated
                        ' entries, or tSplit(mInt) goes out of range. For example, PvT = 7 adds 2
                        ' options and PvT = 16 adds 4.
                        mCount = PvdInfo(mPvUValue, mPvTValue, 2)
                        For mInt = 0 To mCount
                            mCell.Items.Add(tSplit(mInt))
                        Next
                        ' The exponent becomes the new PvD value. Every table row keeps the
                        ' exponent at or below the count field, so Items.Item(mPvdValue) on the
                        ' next line always names an option just added.
                        mPvdValue = PvdInfo(mPvUValue, mPvTValue, 3)
                        .Item("PCValue") = mPvdValue
                        DataGridView1.Rows(mRowPvD).Cells("Value").Value = mCell.Items.Item(mPvdValue)
                    End With

                ' Mode 2 keeps the current PVB and PVF values but rescales them when the PvD
                ' exponent changed since the last call, then clamps them to each row's Min and
                ' Max.
                Case 2
                    Dim mOldPvBValue As Long
                    Dim mOldPVFValue As Long

                    With m_dataTable
                        mOldPvBValue = .Rows(mRowPVB).Item("PCValue")
                        mOldPVFValue = .Rows(mRowPVF).Item("PCValue")
                    End With
                    If mPvTValue < 15 Or mPvTValue > 20 And Not (mPvTValue = 22) Then
                        ' The factor is 10^(new PvD - mOldPvdValue). For example, PvD going from 0
                        ' to 1 turns 400 into 4000, and going from 1 to 0 turns 2000 into 200. The
                        ' Double result is converted back to Long on assignment, so fractions are
                        ' rounded.
                        mOldPvBValue = mOldPvBValue * (10 ^ (mPvdValue - mOldPvdValue))
                        mOldPVFValue = mOldPVFValue * (10 ^ (mPvdValue - mOldPvdValue))
                    End If

                    ' Clamping uses the Min and Max columns of the same data row, not PvdInfo, so
                    ' a rescaled value that overflows the row's range is pinned to the nearest
                    ' limit.
                    With m_dataTable.Rows(mRowPVB)                                            'Pv B
                        If mOldPvBValue < .Item("Min") Then
                            mOldPvBValue = .Item("Min")
                        End If
                        If mOldPvBValue > .Item("Max") Then
                            mOldPvBValue = .Item("Max")
                        End If
                    End With
                    With m_dataTable.Rows(mRowPVF)                                            'Pv F
                        If mOldPVFValue < .Item("Min") Then
                            mOldPVFValue = .Item("Min")
                        End If
                        If mOldPVFValue > .Item("Max") Then
                            mOldPVFValue = .Item("Max")
                        End If
                    End With

                    With m_dataTable                                                  '更新回資料數值行
                        .Rows(mRowPVB).Item("PCValue") = mOldPvBValue
                        .Rows(mRowPVF).Item("PCValue") = mOldPVFValue
                    End With
                ' Mode 3 rebuilds only the PvD option list for the current PvT and PvU. It
                ' reselects the stored PvD value and leaves PVB and PVF as they are.
                Case 3
                    With m_dataTable.Rows(mRowPvD)
                        mCell = DataGridView1.Rows(mRowPvD).Cells("Value")
                        DataGridView1.Rows(mRowPvD).Cells("Value").Value = Nothing
                        mCell.Items.Clear()
                        Dim tOption As String = m_dataTable.Rows(mRowPvD).Item("AttrString").ToString
                        Dim tSplit() As String
                        tSplit = tOption.Split(",")
                        mCount = PvdInfo(mPvUValue, mPvTValue, 2)
                        For mInt = 0 To mCount
                            mCell.Items.Add(tSplit(mInt))
                        Next
                        DataGridView1.Rows(mRowPvD).Cells("Value").Value = mCell.Items.Item(mPvdValue)
                    End With
            End Select

            ' Recorded for the next mode 2 call. This line is skipped when the routine exits early
            ' or an exception is caught, so the field then keeps its earlier value.
            mOldPvdValue = mPvdValue
        Catch ex As Exception
            ' Errors are reported, not rethrown, so rows already written before the failure keep
            ' their new values.
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

#End Region

#Region "Set Alarm"

    ''' <summary>
    ''' 設定所有的A1TP~A6TP
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetAlarmATP()
        Dim mInt As Integer
        Dim mPvXValue As Integer
        Dim mPvXRow As Integer
        ' The row constants are held as strings here and turned back into integers with CInt
        ' inside the loop.
        Dim mRowArray() As String = {ROW_A1TP, ROW_A2TP, ROW_A3TP, ROW_A4TP, ROW_A5TP, ROW_A6TP}

        Try
            For mInt = 0 To mRowArray.Length - 1
                mPvXRow = CInt(mRowArray(mInt))

                With m_dataTable
                    mPvXValue = .Rows(mPvXRow).Item("PCValue")
                End With
                ' Passes the alarm's position (0 to 5) and the PCValue of its row, in the order
                ' A1TP to A6TP.
                SetAlarm(mInt, mPvXValue)  '設定警報器
            Next
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

#End Region

#Region "Check Alarm Type"

    ''' <summary>
    ''' 檢查所要檢查的項目，是在第幾個AlarmType上
    ''' </summary>
    ''' <param name="mItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckAlarm(ByVal mItem As Integer) As Integer
        Dim mRowNo As Integer
        ' Same row order as SetAlarmATP, so the index returned here matches the index passed to
        ' SetAlarm there.
        Dim mRowArray() As Integer = {ROW_A1TP, ROW_A2TP, ROW_A3TP, ROW_A4TP, ROW_A5TP, ROW_A6TP}

        For mRowNo = 0 To mRowArray.Length - 1
            ' Returns the position of the first row number equal to mItem, for example 0 when
            ' mItem is ROW_A1TP.
            If mRowArray(mRowNo) = mItem Then Return mRowNo
        Next
        ' -1 signals that mItem is none of the six alarm-type rows; callers must check for it
        ' before using the result as an index.
        Return -1   'Not found

    End Function

#End Region

#Region "Convert to PC value"

    ''' <summary>
    ''' Reinterprets an unsigned 16-bit register as two's-complement signed. For example, 65535
    ''' becomes -1 and 32768 becomes -32768, while 0 to 32767 pass through unchanged.
    ''' </summary>
    Private Function ChangeValueToPC(ByVal mValue As UInt16) As Int16
        If mValue > 32767 Then
            Return -(65536 - mValue)
        End If
        Return mValue
    End Function

#End Region

#Region "Change PC To Machine"

    ''' <summary>
    ''' Inverse of ChangeValueToPC: -1 becomes 65535 and -32768 becomes 32768, while non-negative
    ''' values pass through unchanged.
    ''' </summary>
    Private Function ChangeValueToMachine(ByVal mValue As Int16) As UInt16
        If mValue < 0 Then Return 65536 + mValue
        Return mValue
    End Function

#End Region

#Region "Check Value"

    ''' <summary>
    ''' 當按下儲存時，先檢查所有的數值
    ''' </summary>
    ''' <param name="mFlag">要顯示訊息=1;不顯示=0</param>
    Public Function CheckItem(ByVal mFlag As Integer)
        Dim i As Integer
        Dim tErrorAbbrNames As String = ""
        Dim tAbbrName As String = ""
        ' Starts as True. It becomes False only when at least one grid row is flagged or an
        ' exception occurs. The function has no declared type, so the result comes back as a boxed
        ' Boolean.
        CheckItem = True

        Try
            For i = 0 To DataGridView1.RowCount - 1
                ' A cell drawn in m_CharColor(CharColor.CharColorError) marks an invalid value; the check relies on that
                ' colour alone.
                If DataGridView1.Rows(i).Cells("Value").Style.ForeColor = m_CharColor(CharColor.CharColorError) Then
                    tAbbrName = CStr(DataGridView1.Rows(i).Cells("AbbrName").Value)
                    If tErrorAbbrNames.Equals("") Then
                        tErrorAbbrNames = tAbbrName + ", "
                    Else
                        tErrorAbbrNames = tErrorAbbrNames + tAbbrName + ", "
                    End If
                End If
            Next
            tErrorAbbrNames = tErrorAbbrNames.TrimEnd(New Char() {" ", ","})
            If Not tErrorAbbrNames.Equals("") Then
                CheckItem = False
                ' The return value is False whenever errors exist; mFlag only decides whether the
                ' message box is shown.
                If mFlag = 1 Then
                    tErrorAbbrNames = GetXMLMessage("errorInput4") + vbCrLf + vbCrLf + tErrorAbbrNames
                    tErrorAbbrNames = tErrorAbbrNames + vbCrLf + vbCrLf + GetXMLMessage("errorMessage1") + vbCrLf + vbCrLf
                    MsgBox(tErrorAbbrNames, vbCritical + vbOKOnly, Me.Text)
                End If
            End If
            Exit Function

        Catch ex As Exception
            ' An exception counts as a failed check, so the caller treats the grid as not ready to
            ' save.
            CheckItem = False
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function

#End Region

#Region "Check Row Visible"

    ''' <summary>
    ''' 檢查所在位置列數之後的，全部都是不可顯示(TRUE)
    ''' </summary>
    ''' <param name="mRowIndex"></param>
    ''' <returns>是(TRUE)，或是(FALSE)。</returns>
    ''' <remarks></remarks>
    Private Function CheckRowVisible(ByVal mRowIndex As Integer) As Boolean
        Dim mInt As Integer
        Dim mResult As Boolean = True

        ' Scans only the rows after mRowIndex. When mRowIndex is the last row or beyond, the loop
        ' does not run and the result stays True.
        For mInt = mRowIndex + 1 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(mInt).Visible Then
                mResult = False
                Exit For
            End If
        Next
        Return mResult
    End Function

#End Region

    ''' <summary>
    ''' Select Serial port No
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbPortName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPortName.Click
        Try
            ' Runs on every click of the port combo box, calling SetSerialPortName with argument 0
            ' before the list drops down.
            SetSerialPortName(0)
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    Private Sub SplitContainer1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitContainer1.Resize
        ' Gives the grid all of the split container's height except what the RichTextBox below it
        ' takes.
        DataGridView1.Height = SplitContainer1.Height - RichTextBox1.Height
    End Sub

    Private Sub DataGridView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
        Try
            ' While the form is loading, widths applied from saved settings raise this event too;
            ' skipping them keeps those values from being written back.
            If m_LoadEventFlag = True Then Exit Sub     'The loading does not save the Form Width
            With DataGridView1.Columns("Mask")
                ' gridColumnWidth stores the widths by fixed index: 0 Mask, 1 AbbrName, 2 Name, 3
                ' Value, 4 Unit, 5 Range.
                gridColumnWidth(0) = .Width
            End With
            With DataGridView1.Columns("AbbrName")
                gridColumnWidth(1) = .Width
            End With
            With DataGridView1.Columns("Name")
                gridColumnWidth(2) = .Width
            End With
            With DataGridView1.Columns("Value")
                gridColumnWidth(3) = .Width
            End With
            With DataGridView1.Columns("Unit")
                gridColumnWidth(4) = .Width
            End With
            With DataGridView1.Columns("Range")
                gridColumnWidth(5) = .Width
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    Private Sub mainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HelpToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem2.Click
        Dim HlpFrm As New HelpForm
        Try
            ' ShowDialog blocks until the help form closes, after which the form is disposed.
            HlpFrm.ShowDialog()
            HlpFrm.Dispose()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    Private Sub HelpToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem1.Click
        Try
            ' Process.Start hands the path to the shell, so Help.mht is opened by whatever program
            ' is associated with that file type. The file is looked up inside the folder named by
            ' m_Language.
            System.Diagnostics.Process.Start(System.IO.Path.Combine(m_Language, "Help.mht"))
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    Private Function RcvCommand(ByVal funCode As Byte, ByVal sendStationNo As UInt16, ByVal sendAddress As UInt16, ByVal sendWordDatalen As UInt16) As Boolean
        Try
            ' Set first so that any early Return or caught exception yields False.
            RcvCommand = False

            If SerialPort1.IsOpen = False Then
                MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), MsgLvl.err_fatal)
                Return False
            End If

            ' Init clears the previous request state in m_sendMBC before the new request is built
            ' into its send buffer.
            m_sendMBC.Init()
            m_sendMBC.createFunctionCode03_04(funCode, sendStationNo, sendAddress, sendWordDatalen)
            ' A Modbus RTU read request for function 03 or 04 is 8 bytes: station, function, 2
            ' address bytes, 2 count bytes and 2 CRC bytes. Any other length means the request was
            ' not built, so nothing is sent.
            If m_sendMBC.sendBufferByte.Length <> 8 Then
                Return False
            End If
            ' The send, receive and retry handling is delegated to RcvSendRetry with argument 1.
            ' On success the reply stays in m_sendMBC, where callers read it with
            ' GetrecvStringByWord.
            RcvCommand = RcvSendRetry(1)
            Exit Function
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function

    Private Function ReadSerialPortData() As Boolean
        Dim loopCnt As Integer
        Dim n, recvLoad As Integer
        Dim tmpbuff(0) As Byte

        Try
            ReadSerialPortData = False
            n = 0
            ' Polls up to 200 times with a 2 ms sleep between checks, so it waits at least about
            ' 400 ms before giving up and returning False.
            For loopCnt = 0 To 199
                If SerialPort1.BytesToRead > 0 Then
                    recvLoad = SerialPort1.BytesToRead
                    ' Grows the receive buffer to exactly n + recvLoad bytes. Because n starts at
                    ' 0, bytes from this call overwrite the buffer from the start, and each later
                    ' chunk is appended after them.
                    ReDim Preserve m_sendMBC.recvBufferByte(n + recvLoad - 1) 'make recvbuffer bigger
                    ReDim tmpbuff(recvLoad - 1)
                    SerialPort1.Read(tmpbuff, 0, recvLoad)
                    tmpbuff.CopyTo(m_sendMBC.recvBufferByte, n)
                    n = n + recvLoad
                End If
                ' Success depends only on m_sendMBC.recvFunctionEnd turning True as bytes
                ' accumulate; this loop itself does no frame checking.
                If m_sendMBC.recvFunctionEnd = True Then
                    ReadSerialPortData = True
                    Exit Function
                End If
                Sleep(2)
            Next
            Exit Function

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function

    Private Function VerSerial(ByVal stNo As Integer) As Boolean
        Dim msg As String = ""
        Dim pass As Boolean

        Try
            VerSerial = False
            ' Reads 4 input-register words starting at &H7541 and keeps their text as the firmware
            ' revision in FirmwareVersion for the rest of the form.
            pass = RcvCommand(4, stNo, &H7541, 4) '// Rev = Reg04(30018)
            If pass Then
                FirmwareVersion = m_sendMBC.GetrecvStringByWord(4)
            Else
                Return False
            End If

            '//Check Version
            If m_PXRMode AndAlso (String.Compare(FirmwareVersion, "F13 ", StringComparison.InvariantCultureIgnoreCase) < 0) Then
                ' Reached in PXR mode when the revision sorts before "F13 " under a
                ' case-insensitive invariant-culture string comparison. For example, "F12 " is
                ' rejected while "F13 " and "F14 " pass.
                MessageOutPut(GetXMLMessage("PXRMoedIsNotSupported"), MsgLvl.err_fatal)
                Return False
            End If

            '// Check operating mode change option
            If m_AccessMode <> ModeOptionForm.AccessType.NotModeSwitching Then                'select <service or configuration>
                ' The device must match m_PXRMode on both its flag and its mode reading; a
                ' mismatch on either counts as a different mode.
                If GetPXRFlag(stNo) <> m_PXRMode OrElse GetPXRMode(stNo) <> m_PXRMode Then    'Not the same mode
                    If m_AccessMode = ModeOptionForm.AccessType.DoError Then                  'select No operating mode switching
                        MessageOutPut(GetXMLMessage("PXFModeMismatch1"), MsgLvl.err_fatal)
                        Return False
                    Else                                                                      'Ask before switching
                        ' The default button is No, so pressing Enter declines the switch and the
                        ' function falls through to Return False.
                        Dim msgRET As DialogResult = MessageBox.Show(GetXMLMessage("PXFModeMismatch1") + vbCrLf + GetXMLMessage("PXFModeMismatch2"), _
                               Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2)
                        If msgRET = Windows.Forms.DialogResult.Yes Then
                            ' On Yes, the mode is written first and the device is reset only if
                            ' that succeeds. Both steps must succeed before the lot and serial
                            ' numbers are read.
                            pass = SetPXRMode(stNo, m_PXRMode)
                            If pass Then
                                MsgBox(GetXMLMessage("PXModeSwitchOK") + vbCrLf + GetXMLMessage("PXFModeSwitchReset"), MsgBoxStyle.Information, Me.Text)
                                pass = ResetPXF(stNo)
                                If pass Then
                                    ' Skips the Return False below and continues straight to
                                    ' reading the lot and serial numbers after a successful switch
                                    ' and reset.
                                    GoTo do_logic
                                Else
                                    MessageOutPut(GetXMLMessage("PXFResetFailed"), MsgLvl.err_fatal)
                                    Return False
                                End If
                            Else
                                MessageOutPut(GetXMLMessage("PXModeSwitchFailed"), MsgLvl.err_fatal)
                                Return False
                            End If
                        End If
                    End If
                    ' Reached when the user answered No; VerSerial reports failure without
                    ' changing the device.
                    Return False    ' Ignored operating mode switching
                End If
            End If

            'dsp lot number
do_logic:
            ' Reads 20 words starting at &H7577 as the lot number text.
            pass = RcvCommand(4, stNo, &H7577, 20) '// lot number = Reg04(30072)~Reg04(30091)
            If pass Then
                ' Appending 20 spaces before taking 20 characters gives a fixed-width label: short
                ' text is padded and longer text is cut, and Substring cannot fail.
                PILCToolStripStatusLabel.Text = (m_sendMBC.GetrecvStringByWord(20) + Space(20)).Substring(0, 20)
            Else
                Return False
            End If
            'dsp Serial number
            pass = RcvCommand(4, stNo, &H758B, 10) '// serial number = Reg04(30092)~Reg04(30101)
            If pass Then
                ' Same fixed-width padding for the 10-word serial number read from &H758B.
                SerNoToolStripStatusLabel.Text = (m_sendMBC.GetrecvStringByWord(10) + Space(10)).Substring(0, 10)
            Else
                Return False
            End If

            ' True only after the version, the mode and both identity reads succeed; every earlier
            ' exit or caught exception leaves it False.
            VerSerial = True

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function

    ''' <summary>
    ''' This is the non-interactive variant. It always rejects a mode mismatch regardless of
    ''' m_AccessMode and never offers a switch. It reports the reason through errorText and does not
    ''' update FirmwareVersion.
    ''' </summary>
    Function VerSerial2(ByVal stNo As Integer, ByRef errorText As String) As Boolean
        Dim pass As Boolean

        Try
            VerSerial2 = False
            ' Starts from the stored revision but is replaced by the freshly read one whenever the
            ' read succeeds, which is the only path that reaches the version check.
            Dim VerStr As String = FirmwareVersion

            pass = RcvCommand(4, stNo, &H7541, 4) '// Rev = Reg04(30018)
            If pass Then
                VerStr = m_sendMBC.GetrecvStringByWord(4)
            Else
                ' Passes on m_sendMBC's own status text so the caller can show why the read
                ' failed.
                errorText = m_sendMBC.InfoText
                Return False
            End If

            '//Check Version
            If m_PXRMode AndAlso (String.Compare(VerStr, "F13 ", StringComparison.InvariantCultureIgnoreCase) < 0) Then
                ' Uses the same "F13 " case-insensitive comparison as VerSerial, reporting the
                ' reason through errorText instead of a message box.
                errorText = GetXMLMessage("PXRMoedIsNotSupported")
                Return False
            End If

            '// Check operating mode change option
            If GetPXRFlag(stNo) <> m_PXRMode OrElse GetPXRMode(stNo) <> m_PXRMode Then    'Not the same mode
                ' Checks both the device flag and the device mode against m_PXRMode; either
                ' mismatch fails.
                errorText = GetXMLMessage("PXFModeMismatch1")
                Return False
            End If

            Return True

        Catch ex As Exception
            ' After an exception the result stays False, as set at the start, and errorText
            ' carries m_sendMBC's status text rather than the exception message.
            errorText = m_sendMBC.InfoText
        End Try
    End Function

    Private Function ColorFormula1() As Boolean
        Dim lData As Long = 0
        Dim lData1 As Long = 0
        ColorFormula1 = False
        ' Returns False when either the A1oP or A2oP row cannot be found in the grid.
        If Not GetGridPCValueByAbbrName("A1oP", lData) Then Exit Function
        If Not GetGridPCValueByAbbrName("A2oP", lData1) Then Exit Function
        ' Checks the last decimal digit of each value. For example, A1oP = 21 gives 21 Mod 10 = 1
        ' and the result is False, while 20 and 22 do not block.
        If (lData Mod 10) = 1 Or (lData1 Mod 10) = 1 Then Exit Function
        ColorFormula1 = True
    End Function

    Private Function ColorFormula2() As Boolean
        Dim lData As Long = 0
        ColorFormula2 = False
        If Not GetGridPCValueByAbbrName("CTrL", lData) Then Exit Function
        ' False when CTrL is 1 or 2 or the row is missing; any other value gives True.
        If lData = 1 Or lData = 2 Then Exit Function
        ColorFormula2 = True
    End Function

    Private Function ColorFormula3() As Boolean
        Dim lData As Long = 0
        ColorFormula3 = False
        If Not GetGridPCValueByAbbrName("ALM1", lData) Then Exit Function
        ' False when ALM1 is 1 to 11 or 16 to 31. Values 0, 12 to 15 and 32 or more give True.
        If (lData >= 1 And lData <= 11) Or (lData >= 16 And lData <= 31) Then Exit Function
        ColorFormula3 = True
    End Function

    Private Function ColorFormula4() As Boolean
        Dim lData As Long = 0
        ColorFormula4 = False
        If Not GetGridPCValueByAbbrName("ALM1", lData) Then Exit Function
        ' Narrower than ColorFormula3: only ALM1 values 16 to 31 give False, so 1 to 11 give True
        ' here.
        If (lData >= 16 And lData <= 31) Then Exit Function
        ColorFormula4 = True
    End Function

    Private Function ColorFormula5() As Boolean
        Dim lData As Long = 0
        ColorFormula5 = False
        If Not GetGridPCValueByAbbrName("ALM2", lData) Then Exit Function
        ' Same ranges as ColorFormula3 but applied to ALM2: 1 to 11 and 16 to 31 give False.
        If (lData >= 1 And lData <= 11) Or (lData >= 16 And lData <= 31) Then Exit Function
        ColorFormula5 = True
    End Function

    Private Function ColorFormula6() As Boolean
        Dim lData As Long = 0
        ColorFormula6 = False
        If Not GetGridPCValueByAbbrName("ALM2", lData) Then Exit Function
        ' Same as ColorFormula4 but for ALM2: only values 16 to 31 give False.
        If (lData >= 16 And lData <= 31) Then Exit Function
        ColorFormula6 = True
    End Function

End Class
