' Validates and commits edits to the parameter grid's "Value" column, and rebuilds each row's
' displayed value, unit and range text from the raw PC values held in m_dataTable. CellValidating
' turns typed text into a raw PCValue through the shared m_tParameter object, writes it back to
' m_dataTable and rewrites the cell. It then calls Recalculation when the row's Recalculation
' column asks for it, and always calls GridValueCompare. Recalculation reloads the same
' m_tParameter for each row, so its fields must be set again before every conversion. ReBGColor
' and GetBGColor choose cell background colours from the m_BKColor table.
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region "DataGridView操作イベント"
    ''' <summary>
    ''' Handles three kinds of cell. A row with an empty or null AttrString is numeric: the text is
    ''' parsed, range-checked, converted to a PCValue and shown again in normal form. A combo box
    ''' cell stores the chosen item index as PCValue. Any other cell is simply committed. Every
    ''' rejection shows a message, cancels the edit, keeps focus on the cell and sets
    ''' m_DataCheckFlag. Any exception is reported as fatal and is not rethrown.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        Dim tgrid As DataGridView = CType(sender, DataGridView)
        Dim ErrMsg As String
        Dim mPCValue As Long
        Dim DataCheckFlag As Boolean
        Dim mSetRowIndex As Integer

        ' The flag is cleared on every pass and set True only on the rejection paths below, so it
        ' reflects the most recent edit only.
        m_DataCheckFlag = False
        Try
            ' The new-row placeholder and cells whose content has not been edited are not
            ' validated.
            If e.RowIndex = tgrid.NewRowIndex OrElse Not tgrid.IsCurrentCellDirty Then
                Exit Sub
            End If
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            ' Only the "Value" column is validated; edits to other columns pass through untouched.
            If tgrid.Columns(e.ColumnIndex).Name <> "Value" Then
                Exit Sub
            End If

            ' If the text is the same as the cell's current formatted value, the edit is
            ' cancelled, so nothing is converted or recalculated.
            If e.FormattedValue = tgrid.Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue Then
                tgrid.CancelEdit()
                e.Cancel = True
                Exit Sub
            End If


            '値をセット
            If tgrid.Columns(e.ColumnIndex).Name = "Value" Then
                Dim mRecalc As String

                ' The flag is read before any branch runs, so the recalculation step at the end
                ' uses this row's setting whichever cell type was edited.
                mRecalc = m_dataTable.Rows(e.RowIndex)("Recalculation")
                ' An empty or null AttrString marks a numeric entry. Rows with attribute text fall
                ' through to the combo box or plain-text branches further down.
                If IsDBNull(m_dataTable.Rows(e.RowIndex)("AttrString")) Or m_dataTable.Rows(e.RowIndex)("AttrString").Equals("") Then
                    If tgrid.CurrentCell.EditedFormattedValue.Equals("") Then
                        Call MessageOutPut(Others.GetXMLMessage("errorInput1"), 4)
                        tgrid.CancelEdit()              'フォーカスをセルにあてる
                        e.Cancel = True                 '編集終了
                        m_DataCheckFlag = True          '入力NG
                        Exit Sub
                    End If
                    ' Assume the parse succeeds; a conversion exception clears the flag.
                    DataCheckFlag = True
                    mSetRowIndex = 0
                    Try
                        ' Formula 10 parses the text as binary and 11 as hexadecimal, so "0101"
                        ' gives 5 and "00FF" gives 255. Any other formula parses a double. Text
                        ' that is invalid for the chosen base throws, and the catch turns that
                        ' into a rejection.
                        If (m_dataTable.Rows(e.RowIndex)("Formula") = 10) Then
                            m_tParameter.Value = Convert.ToInt32(tgrid.CurrentCell.EditedFormattedValue, 2)
                        ElseIf (m_dataTable.Rows(e.RowIndex)("Formula") = 11) Then
                            m_tParameter.Value = Convert.ToInt32(tgrid.CurrentCell.EditedFormattedValue, 16)
                        Else
                            m_tParameter.Value = CDbl(tgrid.CurrentCell.EditedFormattedValue)
                        End If
                    Catch ex As Exception
                        DataCheckFlag = False
                    End Try

                    If Not DataCheckFlag Then
                        Call MessageOutPut(Others.GetXMLMessage("errorInput2"), 4)
                        tgrid.CancelEdit()              'フォーカスをセルにあてる
                        e.Cancel = True                 '編集終了
                        m_DataCheckFlag = True             '入力NG
                        Exit Sub
                    End If

                    ' m_tParameter is shared with Recalculation, so every field the conversion
                    ' uses is reloaded here: the PVB, PVD and PVF rows' PC values, then the edited
                    ' row's limits, formula and decimal-point setting.
                    m_tParameter.Pvb = m_dataTable.Rows(ROW_PVB)("PCValue")
                    m_tParameter.Pvd = m_dataTable.Rows(ROW_PVD)("PCValue")
                    m_tParameter.Pvf = m_dataTable.Rows(ROW_PVF)("PCValue")
                    With m_dataTable.Rows(e.RowIndex)
                        m_tParameter.AbbrName = .Item("AbbrName")
                        m_tParameter.Max = .Item("Max")
                        m_tParameter.Min = .Item("Min")
                        m_tParameter.InpMax = .Item("InpMax")
                        m_tParameter.InpMin = .Item("InpMin")
                        m_tParameter.Formula = .Item("Formula")
                        m_tParameter.FloatPoint = .Item("FloatPoint")
                    End With

                    ' Rounding is applied to the typed value before it is converted to the raw PC
                    ' value.
                    Call m_tParameter.FormulaRound()

                    DataCheckFlag = True
                    Try
                        ' FormulaToPCValue reports success through its return value, and an
                        ' exception counts as failure. InputCheck below still runs either way, and
                        ' either failure leads to a rejection.
                        DataCheckFlag = m_tParameter.FormulaToPCValue(mPCValue)
                    Catch ex As Exception
                        DataCheckFlag = False
                    End Try

                    ' A negative result means rejection: -2 and -3 pick their own message keys,
                    ' with the PXR variant when m_PXRMode is set. Any other negative result, or a
                    ' failed conversion, uses errorInput3.
                    mSetRowIndex = InputCheck(e.RowIndex, m_tParameter.Value, m_tParameter.PCValue)

                    '入力チェックエラー
                    If Not (DataCheckFlag) Or mSetRowIndex < 0 Then
                        If mSetRowIndex < 0 Then
                            If mSetRowIndex = -2 Then
                                If m_PXRMode = False Then
                                    ErrMsg = Others.GetXMLMessage("errorPvTPvb")
                                Else
                                    ErrMsg = Others.GetXMLMessage("errorPvTPvbPXR")
                                End If
                            ElseIf mSetRowIndex = -3 Then
                                If m_PXRMode = False Then
                                    ErrMsg = Others.GetXMLMessage("errorSvhSvL")
                                Else
                                    ErrMsg = Others.GetXMLMessage("errorSvhSvLPXR")
                                End If
                            Else
                                ErrMsg = Others.GetXMLMessage("errorInput3")
                            End If
                        Else
                            ErrMsg = Others.GetXMLMessage("errorInput3")
                        End If
                        Call MessageOutPut(ErrMsg, 4)
                        tgrid.CancelEdit()              'フォーカスをセルにあてる
                        e.Cancel = True                 '編集終了
                        m_DataCheckFlag = True          '入力NG
                        Exit Sub
                    End If


                    ' The display value is recomputed from the accepted PC value before the edit
                    ' is committed and the raw value is stored in m_dataTable.
                    Call m_tParameter.FormulaToValue()
                    tgrid.EndEdit()

                    m_dataTable.Rows(e.RowIndex)("PCValue") = m_tParameter.PCValue

                    With tgrid.Rows(e.RowIndex).Cells("Value")
                        Dim mBin As String
                        Dim mZERO As String

                        ' The cell is rewritten from the raw value, so input is normalised. In
                        ' binary mode PCValue 5 gives "101", padded with one "0" to "0101". In hex
                        ' mode "X4" turns 255 into "00FF". Other formulas use FormatValue.
                        If m_dataTable.Rows(e.RowIndex)("Formula") = 10 Then
                            mBin = Convert.ToString(m_tParameter.PCValue, 2)
                            mZERO = "0000"
                            mBin = (mZERO.Substring(0, (4 - mBin.Length))) & (mBin)
                            .Value = mBin
                        ElseIf m_dataTable.Rows(e.RowIndex)("Formula") = 11 Then
                            .Value = Format(m_tParameter.PCValue, "X4")
                        Else
                            .Value = m_tParameter.FormatValue()
                        End If
                    End With

                    ' The text colour shows whether the committed value equals the row's
                    ' InitValue.
                    If tgrid.Rows(e.RowIndex).Cells("Value").Value = m_dataTable.Rows(e.RowIndex)("InitValue") Then
                        tgrid.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(CharColor.CharColorInit)
                    Else
                        tgrid.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(CharColor.CharColorCheck)
                    End If

                    '補正
                    If e.RowIndex = ROW_SVL Or e.RowIndex = ROW_SVH Then
                        Call setMinMaxBySvLSvh(True)
                    End If
                    ' PXR片方向制御の設定をP比例帯に合わせる
                    If m_PXRMode Then
                        ' In PXR mode, an edit to the P row is followed by setCTRLByp.
                        If e.RowIndex = ROW_P Then
                            Call setCTRLByp()
                        End If
                    End If

                ElseIf TypeOf tgrid.CurrentCell Is DataGridViewComboBoxCell Then
                    'コンボボックスの場合
                    Dim ComboBoxCell As DataGridViewComboBoxCell = CType(tgrid.CurrentCell, DataGridViewComboBoxCell)
                    ' The index of the chosen item text becomes the row's PCValue.
                    Dim setIndex As Integer = Others.GetIndexByString(ComboBoxCell.Items, tgrid.CurrentCell.EditedFormattedValue)

                    ' A positive Max caps the selectable index; for example, with Max 3, index 4
                    ' is rejected. When Max is zero or less, any index is accepted here.
                    If m_dataTable.Rows(e.RowIndex)("Max") > 0 Then
                        If setIndex > m_dataTable.Rows(e.RowIndex)("Max") Then
                            Call MessageOutPut(Others.GetXMLMessage("errorInput3"), 4)
                            tgrid.CancelEdit()              'フォーカスをセルにあてる
                            e.Cancel = True                 '編集終了
                            m_DataCheckFlag = True          '入力NG
                            Exit Sub
                        End If
                    End If
                    tgrid.EndEdit()

                    ' The dependent updates below run only when the stored index actually changes.
                    If m_dataTable.Rows(e.RowIndex)("PCValue") <> setIndex Then
                        m_dataTable.Rows(e.RowIndex)("PCValue") = setIndex

                        '補正
                        Dim chkIndex As Integer = CheckAlarm(e.RowIndex)
                        ' CheckAlarm returns a non-negative row index when this row has an
                        ' associated alarm setting, and that index is passed to SetAlarm with the
                        ' new selection.
                        If chkIndex >= 0 Then
                            Call SetAlarm(chkIndex, setIndex)
                        End If
                        ' PvTPvUChange is called with 1 after a PVT or PVU change, and with 2
                        ' after a PVD change.
                        If e.RowIndex = ROW_PVT Or e.RowIndex = ROW_PVU Then
                            Call PvTPvUChange(1)
                        End If
                        If e.RowIndex = ROW_PVD Then
                            Call PvTPvUChange(2)
                        End If
                        ' 標準制御の設定をTCUSの動作設定に合わせる
                        If Others.m_PXRMode = False Then
                            ' Outside PXR mode, a change to the TCUS row calls setTCByTCUS with
                            ' that row.
                            If e.RowIndex = Others.ROW_TCUS Then
                                Call setTCByTCUS(Others.ROW_TCUS)
                            End If
                        End If

                        If tgrid.Rows(e.RowIndex).Cells("Value").Value = m_dataTable.Rows(e.RowIndex)("InitValue") Then
                            tgrid.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(CharColor.CharColorInit)
                        Else
                            tgrid.Rows(e.RowIndex).Cells("Value").Style.ForeColor = m_CharColor(CharColor.CharColorCheck)
                        End If
                    End If
                Else
                    'TextBoxだったら
                    tgrid.EndEdit()
                End If


                '再計算
                If mRecalc.Equals("1") Then
                    ' A Recalculation value of "1" refreshes the grid, "9" also calls setMask, and
                    ' any other value does neither. GridValueCompare then runs for every accepted
                    ' Value edit.
                    Call Recalculation(CalculationFlag.NotChangeValue)
                ElseIf mRecalc.Equals("9") Then
                    Call Recalculation(CalculationFlag.NotChangeValue)

                    'マスク
                    Call setMask()
                End If

                'データグリッドのオリジナル値との比較
                Call GridValueCompare()

            End If

        Catch ex As Exception
            ' Any unexpected exception during validation is reported as fatal instead of being
            ' thrown.
            Call MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking a button cell in the Value column opens a modal ComboboxSelectForm for that cell
    ''' and row. When the dialog closes, it is disposed and GridValueCompare runs. Clicks on other
    ''' cells or columns do nothing.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim tgrid As DataGridView = CType(sender, DataGridView)

        Try
            '値をセット
            If tgrid.Columns(e.ColumnIndex).Name = "Value" Then
                'ボタンだったら反転表示
                If TypeOf tgrid.CurrentCell Is DataGridViewButtonCell Then
                    With tgrid
                        Dim ButtonCell As DataGridViewButtonCell = CType(.CurrentCell, DataGridViewButtonCell)
                        Dim dlg As New ComboboxSelectForm(ButtonCell, e.RowIndex)
                        ' The clicked button cell is made current before the dialog is shown.
                        .CurrentCell = ButtonCell
                        dlg.ShowDialog()
                        dlg.Dispose()
                    End With
                    '再計算
                    Call GridValueCompare()
                End If
            End If
        Catch ex As Exception
            ' Exceptions from the dialog are reported as fatal and are not thrown.
            Call MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub


#End Region

#Region "リコンパイル処理"
    ''' <summary>
    ''' Rebuilds the Value, Unit and Range cells of the grid from m_dataTable, reusing m_tParameter
    ''' for each row. When mFlag is 2, combo box and button cells are also refreshed from their
    ''' stored indices. Grid rows and m_dataTable rows are matched by index, so the two must stay
    ''' aligned.
    ''' </summary>
    Private Sub Recalculation(ByVal mFlag As Integer)
        Dim i As Integer
        Dim checkFlag As Boolean
        Dim MMax As Double
        Dim MMin As Double
        Dim mRange As String
        Dim mRangeMin As String = ""
        Dim mRangeMax As String = ""
        Dim mUnit As String

        Try
            ' The PVB, PVD and PVF PC values are loaded first, so every conversion in the loops
            ' below uses their current settings.
            m_tParameter.Pvb = m_dataTable.Rows(ROW_PVB)("PCValue")
            m_tParameter.Pvd = m_dataTable.Rows(ROW_PVD)("PCValue")
            m_tParameter.Pvf = m_dataTable.Rows(ROW_PVF)("PCValue")

            mUnit = ""

            '計算式
            m_tParameter.AbbrName = "PVb"

            ' The PVb limits -1999 and 9999 are converted with the PVd decimal point into MMin and
            ' MMax. The branch below reassigns both from each row's Min and Max.
            m_tParameter.Min = -1999
            m_tParameter.Max = 9999
            m_tParameter.FloatPoint = "PVd"
            m_tParameter.Formula = 0
            m_tParameter.PCValue = m_tParameter.Min
            MMin = m_tParameter.FormulaToValue
            m_tParameter.PCValue = m_tParameter.Max
            MMax = m_tParameter.FormulaToValue

            If mFlag = 2 Then
                'コンボボックスのときは
                For i = 0 To DataGridView1.RowCount - 1
                    ' In both loops, rows whose Adress is 99999 or whose PCValue is 999999 are
                    ' skipped and left as they are.
                    If m_dataTable.Rows(i)("Adress") = 99999 Then
                        Continue For
                    Else
                        If m_dataTable.Rows(i)("PCValue") = 999999 Then
                            Continue For
                        End If
                    End If
                    If TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewComboBoxCell Or _
                    TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewButtonCell Then
                        Dim mSelectIndex As Integer
                        Dim mSelectItem As String

                        mSelectIndex = m_dataTable.Rows(i)("PCValue")

                        MMax = m_dataTable.Rows(i)("Max")
                        MMin = m_dataTable.Rows(i)("Min")

                        checkFlag = False
                        If TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewComboBoxCell Then
                            'コンボボックスだったら
                            Dim ComboBoxCell As DataGridViewComboBoxCell = CType(DataGridView1.Rows(i).Cells("Value"), DataGridViewComboBoxCell)
                            ' When Min and Max are both 0, the index is checked against the item
                            ' count; otherwise it is checked against Min..Max. An index outside
                            ' the range blanks the cell instead of reading Items past its end. For
                            ' example, with 3 items, PCValue 3 gives "".
                            If MMax = 0 And MMin = 0 Then
                                If mSelectIndex < 0 Or mSelectIndex >= ComboBoxCell.Items.Count Then
                                    checkFlag = True
                                End If
                            Else
                                If mSelectIndex < MMin Or mSelectIndex > MMax Then
                                    checkFlag = True
                                End If
                            End If
                            If checkFlag Then
                                DataGridView1.Rows(i).Cells("Value").Value = ""
                            Else
                                DataGridView1.Rows(i).Cells("Value").Value = ComboBoxCell.Items(mSelectIndex)
                            End If
                        ElseIf TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewButtonCell Then
                            'ボタンだったら
                            Dim ButtonCell As DataGridViewButtonCell = CType(DataGridView1.Rows(i).Cells("Value"), DataGridViewButtonCell)

                            Dim mTag As Integer
                            Try
                                ' A Tag that cannot be converted falls back to 0. getXMLComboItem
                                ' then supplies the button text for that tag and index.
                                mTag = CInt(ButtonCell.Tag)
                            Catch ex As Exception
                                mTag = 0
                            End Try

                            mSelectItem = getXMLComboItem(mTag, mSelectIndex)

                            DataGridView1.Rows(i).Cells("Value").Value = mSelectItem
                        End If
                    End If
                Next
            End If

            'データグリッド設定
            For i = 0 To DataGridView1.RowCount - 1
                If m_dataTable.Rows(i)("Adress") = 99999 Then
                    Continue For
                Else
                    If m_dataTable.Rows(i)("PCValue") = 999999 Then
                        Continue For
                    End If
                End If
                ' This loop handles numeric and text cells only; combo box and button cells are
                ' refreshed only by the mFlag 2 branch.
                If Not (TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewComboBoxCell Or _
                TypeOf DataGridView1.Rows(i).Cells("Value") Is DataGridViewButtonCell) Then

                    With m_dataTable.Rows(i)
                        m_tParameter.AbbrName = .Item("AbbrName")
                        m_tParameter.Min = .Item("Min")
                        m_tParameter.Max = .Item("Max")
                        m_tParameter.FloatPoint = .Item("FloatPoint")
                        m_tParameter.Formula = .Item("Formula")
                        m_tParameter.PCValue = .Item("PCValue")
                    End With

                    'ちゃんと数通り数値を入れる
                    m_tParameter.FormulaToValue()
                    With DataGridView1.Rows(i).Cells
                        ' The display form follows the formula: 10 is a 4-digit binary string, 11
                        ' is 4-digit hex, 12 is the character whose code is PCValue, and anything
                        ' else goes through FormatValue.
                        If m_dataTable.Rows(i)("Formula") = 10 Then
                            .Item("Value").Value = m_tParameter.ChangeToBinary(m_dataTable.Rows(i)("PCValue"), 4)
                        ElseIf m_dataTable.Rows(i)("Formula") = 11 Then
                            .Item("Value").Value = Format(m_dataTable.Rows(i)("PCValue"), "X4")
                        ElseIf m_dataTable.Rows(i)("Formula") = 12 Then
                            .Item("Value").Value = CStr(Chr(m_dataTable.Rows(i)("PCValue")))
                        Else
                            .Item("Value").Value = m_tParameter.FormatValue()
                        End If
                    End With

                    ' A Unit that names another parameter (a key in m_AbbrNameHashtable) is
                    ' resolved at run time. When it names this row itself, the row's own displayed
                    ' value is the unit text. Otherwise GetUnitNameByAbbrName supplies it. A Unit
                    ' that is not a key is used as literal text.
                    If Not (IsDBNull(m_dataTable.Rows(i)("Unit"))) AndAlso m_dataTable.Rows(i)("Unit") <> "" Then
                        If Not IsNothing(m_AbbrNameHashtable(m_dataTable.Rows(i)("Unit"))) Then
                            If m_dataTable.Rows(i)("Unit").Equals(m_dataTable.Rows(i)("AbbrName")) Then
                                mUnit = DataGridView1.Rows(i).Cells("Value").Value
                            Else
                                Call GetUnitNameByAbbrName(m_dataTable.Rows(i)("Unit"), mUnit)
                            End If
                        Else
                            mUnit = m_dataTable.Rows(i)("Unit")
                            ' A leading "*" names a base row whose PC value picks the unit: for
                            ' tiMU, 0 gives "h" and anything else "m"; for REMR, values below 4
                            ' give "V" and others "mA". Any other "*" name keeps the literal text,
                            ' asterisk included.
                            If mUnit.StartsWith("*") Then
                                Dim UnitChar As String = mUnit.TrimStart("*")
                                Dim BaseRow As Integer = CInt(m_AbbrNameHashtable(UnitChar))
                                Dim PCVal As Object = m_dataTable.Rows(BaseRow)("PCValue")
                                If UnitChar.Equals("tiMU") Then
                                    'tiMU	-1=m,0=h
                                    If PCVal = 0 Then
                                        mUnit = "h"
                                    Else
                                        mUnit = "m"
                                    End If
                                ElseIf UnitChar.Equals("REMR") Then
                                    'REMR 0=V (0～ 3) 1=mA(4～7)
                                    If PCVal < 4 Then
                                        mUnit = "V"
                                    Else
                                        mUnit = "mA"
                                    End If
                                End If
                            End If
                        End If
                    Else
                        mUnit = ""
                    End If

                    With m_dataTable.Rows(i)
                        ' For formulas below 8, the raw Min and Max go through the same conversion
                        ' as the value, and the formatted results become both InpMin/InpMax and
                        ' the range text.
                        If .Item("Formula") < 8 Then
                            m_tParameter.PCValue = m_tParameter.Min
                            m_tParameter.Value = m_tParameter.FormulaToValue()
                            .Item("InpMin") = m_tParameter.FormatValue()
                            mRangeMin = m_tParameter.FormatValue()

                            m_tParameter.PCValue = m_tParameter.Max
                            m_tParameter.Value = m_tParameter.FormulaToValue
                            .Item("InpMax") = m_tParameter.FormatValue()
                            mRangeMax = m_tParameter.FormatValue()
                        ' For formulas not listed here, mRangeMin, mRangeMax, InpMin and InpMax are not
                        ' reassigned, so the range text keeps whatever the previous row left.
                        ElseIf .Item("Formula") = 8 Then
                            .Item("InpMin") = 0.0
                            .Item("InpMax") = 99.59
                            mRangeMin = .Item("InpMin").ToString
                            mRangeMax = .Item("InpMax").ToString
                        ElseIf .Item("Formula") = 10 Then
                            .Item("InpMin") = .Item("Min")
                            .Item("InpMax") = .Item("Max")
                            ' In binary and hex modes, the raw limits themselves are the input
                            ' limits. For example, Min 0 and Max 255 in hex mode give the range
                            ' "0000～00FF" followed by the unit.
                            mRangeMin = m_tParameter.ChangeToBinary(.Item("Min"), 4)
                            mRangeMax = m_tParameter.ChangeToBinary(.Item("Max"), 4)
                        ElseIf .Item("Formula") = 11 Then '11:16進
                            .Item("InpMin") = .Item("Min")
                            .Item("InpMax") = .Item("Max")
                            mRangeMin = Format(.Item("Min"), "X4")
                            mRangeMax = Format(.Item("Max"), "X4")
                        End If
                    End With

                    ' The range is "min～max unit". A trailing space remains when the unit is
                    ' empty.
                    mRange = mRangeMin & "～" & mRangeMax & " " & mUnit


                    'Unit
                    If m_dataTable.Rows(i)("Adress") = 99999 Then
                        DataGridView1.Rows(i).Cells("Unit").Value = ""
                    Else
                        DataGridView1.Rows(i).Cells("Unit").Value = mUnit
                    End If

                    ' Read-only rows show no range.
                    If m_dataTable.Rows(i)("ReadOnly") = 1 Then
                        DataGridView1.Rows(i).Cells("Range").Value = ""
                    Else
                        DataGridView1.Rows(i).Cells("Range").Value = mRange
                    End If

                End If
            Next i
            ' Lets pending window messages run so the updated grid repaints before the caller
            ' continues.
            My.Application.DoEvents()
        Catch ex As Exception
            Call MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    '背景色変更認可
    Private Sub ReBGColor(Optional ByVal mFlag As Integer = 0)
        ' Always colours the Name cell with m_BKColor(0). When mFlag is 0, the default, it also
        ' colours the AbbrName cell of rows whose FloatPoint is "PVd" with m_BKColor(2), and the
        ' Value cell of read-only rows with m_BKColor(0).
        Dim i As Integer

        Try
            'データグリッド設定
            '背景色変更
            For i = 0 To DataGridView1.RowCount - 1
                If mFlag = 0 Then

                    If m_dataTable.Rows(i)("FloatPoint").Equals("PVd") Then
                        DataGridView1.Rows(i).Cells("AbbrName").Style.BackColor = m_BKColor(2)
                    End If

                    If m_dataTable.Rows(i)("ReadOnly") = 1 Then
                        DataGridView1.Rows(i).Cells("Value").Style.BackColor = m_BKColor(0)
                    End If
                End If
                DataGridView1.Rows(i).Cells("Name").Style.BackColor = m_BKColor(0)
            Next i
            My.Application.DoEvents()
        Catch ex As Exception
            Call MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    ''' <summary>
    ''' Returns two colours through ByRef arguments and True on success. mColor depends on the high
    ''' byte of the code and nColor on the low byte. On any exception the result is False, and the
    ''' colours may not have been assigned.
    ''' </summary>
    Private Function GetBGColor(ByVal mStr As String, ByRef mColor As Color, ByRef nColor As Color) As Boolean
        Dim cFlag As Boolean

        Try
            GetBGColor = True

            Dim bStr As Integer
            ' Prefixing "&" turns a code such as "H0203" into the hex literal "&H0203", which CInt
            ' reads as 515.
            bStr = CInt("&" & mStr)
            ' The high byte chooses the formula: &H0201 and &H02FF both give 2.
            Select Case bStr \ 256
                Case &H1
                    cFlag = ColorFormula1()
                Case &H2
                    cFlag = ColorFormula2()
                Case &H3
                    cFlag = ColorFormula3()
                Case &H4
                    cFlag = ColorFormula4()
                Case &H5
                    cFlag = ColorFormula5()
                Case &H6
                    cFlag = ColorFormula6()
                Case &H7
                    cFlag = ColorFormula7()
                Case &H8
                    cFlag = ColorFormula8()
                Case &H9
                    cFlag = ColorFormula9()
                Case &HA
                    cFlag = ColorFormulaA()
                Case &HB
                    cFlag = ColorFormulaB()
                Case Else
                    cFlag = False
            End Select

            ' mColor is m_BKColor(1) when the selected ColorFormula returns True, and m_BKColor(2)
            ' when it returns False or the high byte is outside 1 to B. Only the RGB parts are
            ' copied, so the new colour is fully opaque.
            If cFlag Then
                'パラメータグループ色
                mColor = Color.FromArgb(m_BKColor(1).R, m_BKColor(1).G, m_BKColor(1).B)
            Else
                'その他の項目
                mColor = Color.FromArgb(m_BKColor(2).R, m_BKColor(2).G, m_BKColor(2).B)
            End If


            ' Continuing the 515 example, 515 Mod 256 is 3, so nColor is m_BKColor(2). A code such
            ' as "H0101" gives a low byte of 1 and so m_BKColor(0).
            Select Case bStr Mod 256
                Case &H1                '表示項目だったら
                    nColor = Color.FromArgb(m_BKColor(0).R, m_BKColor(0).G, m_BKColor(0).B)

                Case Else
                    'その他の項目
                    nColor = Color.FromArgb(m_BKColor(2).R, m_BKColor(2).G, m_BKColor(2).B)

            End Select

        Catch ex As Exception
            ' A string that cannot be parsed as a hex literal ends up here: the function returns
            ' False and reports a fatal message.
            GetBGColor = False
            Call MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Function

#End Region

End Class
