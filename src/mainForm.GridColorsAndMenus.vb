Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region "Color the grid"
    ''' <summary>
    ''' Color formula7
    ''' </summary>
    ''' <returns>True:To be colored ,False:Not colored</returns>
    ''' <remarks></remarks>
    Private Function ColorFormula7() As Boolean
        ' Returns False when either dSPC or CTrL cannot be read, or when dSPC is 1 and CTrL is 0.
        ' Every other pair returns True.
        Dim iDspc As Long = 0
        Dim iTrL As Long = 0

        ColorFormula7 = False

        If Not GetGridPCValueByAbbrName("dSPC", iDspc) Then
            Exit Function
        End If

        If Not GetGridPCValueByAbbrName("CTrL", iTrL) Then
            Exit Function
        End If

        If (iDspc = 1 And iTrL = 0) Then
            Exit Function
        End If

        ColorFormula7 = True
    End Function

    ''' <summary>
    ''' Color formula8
    ''' </summary>
    ''' <returns>True:To be colored ,False:Not colored</returns>
    ''' <remarks></remarks>
    Private Function ColorFormula8() As Boolean
        ' Returns True only when dSPC can be read and is not 1.
        Dim iDspc As Long = 0

        ColorFormula8 = False

        If Not GetGridPCValueByAbbrName("dSPC", iDspc) Then
            Exit Function
        End If

        If iDspc <> 1 Then
            ColorFormula8 = True
        End If
    End Function

    ''' <summary>
    ''' Color formula9
    ''' </summary>
    ''' <returns>True:To be colored ,False:Not colored</returns>
    ''' <remarks></remarks>
    Private Function ColorFormula9() As Boolean
        ' Returns False when either dSPC or CTrL cannot be read.
        Dim iDspc As Long = 0
        Dim itrl As Long = 0
        ColorFormula9 = False


        If Not GetGridPCValueByAbbrName("dSPC", iDspc) Then
            Exit Function
        End If

        If Not GetGridPCValueByAbbrName("CTrL", itrl) Then
            Exit Function
        End If

        If iDspc = 1 And (itrl = 1 Or itrl) Then
            Exit Function
        End If

        ColorFormula9 = True
    End Function

    ''' <summary>
    ''' Color formulaA
    ''' </summary>
    ''' <returns>True:To be colored ,False:Not colored</returns>
    ''' <remarks></remarks>
    Private Function ColorFormulaA() As Boolean
        Dim iAlm1 As Long = 0
        Dim iAlm2 As Long = 0

        ColorFormulaA = False

        If Not GetGridPCValueByAbbrName("ALM1", iAlm1) Then
            Exit Function
        End If

        If Not GetGridPCValueByAbbrName("ALM2", iAlm2) Then
            Exit Function
        End If

        ' Either alarm value being 12 suppresses the colouring.
        If iAlm1 = 12 Or iAlm2 = 12 Then
            Exit Function
        End If

        ColorFormulaA = True
    End Function

    ''' <summary>
    ''' Color formulaB
    ''' </summary>
    ''' <returns>True:To be colored,False:Not colored</returns>
    ''' <remarks></remarks>
    Private Function ColorFormulaB() As Boolean
        ' Returns True only when CTrL can be read and is non-zero.
        Dim iCTrL As Long = 0

        ColorFormulaB = False

        If Not GetGridPCValueByAbbrName("CTrL", iCTrL) Then
            Exit Function
        End If

        If (iCTrL <> 0) Then
            ColorFormulaB = True
        End If
    End Function

    ''' <summary>
    ''' Colored value
    ''' </summary>
    ''' <param name="mItem">Item name</param>
    ''' <returns>True:To be colored,False:Not colored</returns>
    ''' <remarks></remarks>
    Private Function BGColorChange(ByVal mItem As String) As Boolean
        ' The match is exact and case-sensitive, and only these six abbreviation names qualify.
        Dim colorItemAbbrNames() As String = {"A1oP", "A2oP", "CTrL", "ALM1", "ALM2", "dSPC"}
        Dim iIndex As Integer

        BGColorChange = False

        For iIndex = 0 To colorItemAbbrNames.Length - 1
            If colorItemAbbrNames(iIndex).Equals(mItem) Then
                BGColorChange = True
                Exit For
            End If
        Next
    End Function
#End Region

#Region "Check grid value"
    ''' <summary>
    ''' Save the grid Value column value for updating timely display
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGridInitValue()
        ' Copies every displayed Value into InitValue. GridValueCompare uses this snapshot to tell
        ' unchanged values (init colour) from edited ones (check colour), so it has to be called
        ' after loading or after values are accepted.
        Dim iRow As Integer

        Try
            For iRow = 0 To DataGridView1.RowCount - 1
                m_dataTable.Rows(iRow).Item("InitValue") = DataGridView1.Rows(iRow).Cells("Value").Value
            Next

            ' Lets pending paint messages run so the grid repaints before control returns.
            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Verify the input values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GridValueCompare()
        ' Rows with an empty AttrString are checked by converting the typed text. Other rows are
        ' checked through their stored PCValue. Both paths paint the Value cell in the error, init
        ' or check colour and count errors and updates for the status strip. Grid row i is assumed
        ' to be m_dataTable row i throughout, so the grid must not be sorted or filtered
        ' independently of the table.
        Dim iRow As Integer
        Dim bFault As Boolean
        Dim lMin As Long
        Dim lMax As Long
        Dim iPcValue As Long
        Dim iInputCheck As Integer
        Dim dInputValue As Double

        Dim iError As Integer = 0
        Dim iUpdate As Integer = 0                  'Record the changed number

        Dim objCell As DataGridViewComboBoxCell

        Try
            For iRow = 0 To DataGridView1.RowCount - 1
                With DataGridView1.Rows(iRow).Cells       'Create object cells if row=iRow
                    If (ChgDBItemToString(m_dataTable.Rows(iRow).Item("AttrString")).Equals("")) Then
                        ' Rows with ReadOnly = 1, PCValue = 999999 or Adress = 99999 skip the
                        ' range check entirely. They are always painted in the init colour and
                        ' never add to the error or update counts.
                        bFault = (m_dataTable.Rows(iRow).Item("ReadOnly") = 1) Or (m_dataTable.Rows(iRow).Item("PCValue") = 999999L) Or (m_dataTable.Rows(iRow).Item("Adress") = 99999L)

                        If (Not bFault) Then
                            m_tParameter.Max = ChgDBItemToLong(m_dataTable.Rows(iRow).Item("Max"))
                            m_tParameter.Min = ChgDBItemToLong(m_dataTable.Rows(iRow).Item("Min"))
                            m_tParameter.InpMax = ChgDBItemToDouble(m_dataTable.Rows(iRow).Item("InpMax"))
                            m_tParameter.InpMin = ChgDBItemToDouble(m_dataTable.Rows(iRow).Item("InpMin"))
                            Try
                                ' Formula 10 reads the cell text as binary and Formula 11 as hex.
                                ' For example, "1010" with Formula 10 gives 10, and "00FB" with
                                ' Formula 11 gives 251. Any other Formula goes through
                                ' ChgDBItemToDouble.
                                If (m_dataTable.Rows(iRow).Item("Formula") = 10) Then
                                    dInputValue = Convert.ToInt32(CStr(.Item("Value").Value), 2)
                                ElseIf (m_dataTable.Rows(iRow).Item("Formula") = 11) Then
                                    dInputValue = Convert.ToInt32(CStr(.Item("Value").Value), 16)
                                Else
                                    dInputValue = ChgDBItemToDouble(.Item("Value").Value)
                                End If
                            Catch ex As Exception
                                ' Text that fails to parse is treated as 0 and is range-checked as
                                ' 0.
                                dInputValue = 0
                            End Try
                            iPcValue = m_dataTable.Rows(iRow).Item("PCValue")
                            iInputCheck = InputCheck(iRow, dInputValue, iPcValue)

                            If iInputCheck < 0 Then     'Input condition exception handling
                                .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorError)
                                iError += 1
                            Else
                                ' Changed versus unchanged is decided by comparing the cell
                                ' against the InitValue snapshot taken in SetGridInitValue. If
                                ' that snapshot is stale, every edited row keeps counting as an
                                ' update.
                                If (.Item("Value").Value.Equals(m_dataTable.Rows(iRow).Item("InitValue"))) Then
                                    .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorInit)
                                Else
                                    .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorCheck)
                                    iUpdate += 1
                                End If
                            End If
                        Else
                            .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorInit)
                        End If
                    Else
                        bFault = False
                        iPcValue = m_dataTable.Rows(iRow).Item("PCValue")
                        lMin = m_dataTable.Rows(iRow).Item("Min")
                        lMax = m_dataTable.Rows(iRow).Item("Max")
                        If TypeOf .Item("Value") Is DataGridViewComboBoxCell Then
                            objCell = .Item("Value")
                            ' When Min and Max are both 0, the allowed range is the list index
                            ' range instead. With 4 items, PCValue 0 to 3 passes and anything else
                            ' is an error.
                            If lMax = 0 And lMin = 0 Then
                                If iPcValue < 0 Or iPcValue >= objCell.Items.Count Then
                                    bFault = True
                                End If
                            Else
                                If iPcValue < lMin Or iPcValue > lMax Then
                                    bFault = True
                                End If
                            End If
                        ElseIf TypeOf .Item("Value") Is DataGridViewButtonCell Then
                            ' Button cells are checked against Min and Max directly. Cells of any
                            ' other type never raise an error on this path.
                            If iPcValue < lMin Or iPcValue > lMax Then
                                bFault = True
                            End If
                        End If
                        If bFault Then     'Range vs data type exception processing
                            .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorError)
                            iError += 1
                        Else
                            If (.Item("Value").Value.Equals(m_dataTable.Rows(iRow).Item("InitValue"))) Then
                                .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorInit)
                            Else
                                .Item("Value").Style.ForeColor = m_CharColor(CharColor.CharColorCheck)
                                iUpdate += 1
                            End If
                        End If
                    End If
                End With
            Next

            ' Counts are right-aligned to a width of 3, so 7 shows as "  7".
            StatusStripError.Text = Space(3 - iError.ToString.Length) & iError.ToString
            StatusStripUpdate.Text = Space(3 - iUpdate.ToString.Length) & iUpdate.ToString
            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
#End Region

#Region "Display Abbreviation"
    ''' <summary>
    ''' Determine whether the line is the same as the previous line in the specified cell
    ''' </summary>
    ''' <param name="dgv">Data grid</param>
    ''' <param name="row">Data grid view row index</param>
    ''' <returns>Same with UP:1 ,Same with Down:2,Same with up and down:3</returns>
    ''' <remarks></remarks>
    Public Function IsTheSameCellValue(ByVal dgv As System.Windows.Forms.DataGridView, _
                                         ByVal row As Integer) As Integer

        ' The return value is a sum. 1 means this row, which is not the first, has an empty
        ' Discription and so joins the row above. 2 means the next row has an empty Discription
        ' and joins this one. 3 means both. Row 0 never gets 1, and the last grid row never gets
        ' 2.
        Dim canUp As Integer = 0
        Dim canDn As Integer = 0
        IsTheSameCellValue = 0
        'The description behind the Up cell is null column define the same & Judging part otherwise not common
        If row - 1 >= 0 Then
            If IsDBNull(m_dataTable.Rows(row).Item("Discription")) Or m_dataTable.Rows(row).Item("Discription").Equals("") Then
                canUp = 1
            End If
        End If
        'vale ela descrição comparar se e nula no número seguinte
        If row + 1 <= dgv.RowCount - 1 Then
            If IsDBNull(m_dataTable.Rows(row + 1).Item("Discription")) Or m_dataTable.Rows(row + 1).Item("Discription").Equals("") Then
                canDn = 2
            End If
        End If

        Return canDn + canUp
    End Function

    ''' <summary>
    ''' Merger draw events for display of the abbreviation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As _
        System.Windows.Forms.DataGridViewCellPaintingEventArgs)

        Dim dgv As System.Windows.Forms.DataGridView = _
        DirectCast(sender, System.Windows.Forms.DataGridView)
        'Determine if DataGridView control, then perform the merger
        ' Merge group name display when the description is null
        Try
            ' Only column index 5 is merged, so moving that column changes which cells lose their
            ' borders. Header rows and the last grid row keep their full borders.
            If ((e.RowIndex < 0) Or (e.ColumnIndex <> 5) Or (e.RowIndex = dgv.RowCount - 1)) Then
                Return
            End If
            ' abbreviation for the line drawing process, this condition will not be changed upwards and downwards draw the row
            Select Case IsTheSameCellValue(dgv, e.RowIndex)
                ' Dropping the top border joins this cell visually to the one above.
                Case 1
                    'Paint the next block same with Name displayed in the middle of line 1 case,the member box and the next block of the top did not draw the border
                    e.AdvancedBorderStyle.Top = System.Windows.Forms.DataGridViewAdvancedCellBorderStyle.None
                ' Dropping the bottom border joins this cell to the one below.
                Case 2
                    'Paint the previous block same withName displayed in the middle of line 2case,the member box and the next block of the top did not draw the border
                    e.AdvancedBorderStyle.Bottom = System.Windows.Forms.DataGridViewAdvancedCellBorderStyle.None
                Case 3
                    'Same as above, plus the Case
                    e.AdvancedBorderStyle.Bottom = System.Windows.Forms.DataGridViewAdvancedCellBorderStyle.None
                    e.AdvancedBorderStyle.Top = System.Windows.Forms.DataGridViewAdvancedCellBorderStyle.None
            End Select
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    ''' <summary>
    ''' Paint the numbers in the RowHead 
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As _
    System.Windows.Forms.DataGridViewRowPostPaintEventArgs)

        Dim dgv As System.Windows.Forms.DataGridView = _
        DirectCast(sender, System.Windows.Forms.DataGridView)
        Try
            If (dgv.RowHeadersVisible) Then

                ' Rows with a null No get no number drawn in their row header.
                If IsDBNull(m_dataTable.Rows(e.RowIndex).Item("No")) Then
                    Exit Sub
                Else
                    'use on the grids with number of categories only displayed}
                    Dim strRowNumber As String = CStr(m_dataTable.Rows(e.RowIndex).Item("No"))
                    'rectangle for drawing the autonumber
                    Dim r As Rectangle = New Rectangle(e.RowBounds.Left, e.RowBounds.Top, _
                        dgv.RowHeadersWidth, e.RowBounds.Height)
                    'shrink the rectangle by 2 pixel in every direction
                    r.Inflate(-2, -2)
                    'draw text in the rectangle using specified font, colors, and text format
                    TextRenderer.DrawText(e.Graphics, strRowNumber, e.InheritedRowStyle.Font, _
                        r, e.InheritedRowStyle.ForeColor, TextFormatFlags.Right Or _
                        TextFormatFlags.VerticalCenter)
                End If
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    ''' <summary>
    '''Description of the name within the box displays row select
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub dataGridView1_RowEnter(ByVal sender As Object, ByVal e As _
        System.Windows.Forms.DataGridViewCellEventArgs)

        Dim strDispName As String

        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            ' In PXR mode the row's DispName is shown instead of its AbbrName.
            If Not m_PXRMode Then
                strDispName = m_dataTable.Rows(e.RowIndex).Item("AbbrName")
            Else
                strDispName = m_dataTable.Rows(e.RowIndex).Item("DispName")
            End If
            ' Only DBNull falls back to Name. An empty Discription is shown as it is.
            If IsDBNull(m_dataTable.Rows(e.RowIndex).Item("Discription")) Then 'Not mention to any meaning
                Me.RichTextBox1.Text = GetXMLMessage("SelectDiscription") + vbCrLf + "  " + strDispName + ": " + m_dataTable.Rows(e.RowIndex).Item("Name")
            Else
                Me.RichTextBox1.Text = GetXMLMessage("SelectDiscription") + vbCrLf + "  " + strDispName + ": " + m_dataTable.Rows(e.RowIndex).Item("Discription")
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
#End Region

#Region "Interact"
    ''' <summary>
    ''' Dropdown list view
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As System.Windows.Forms.DataGridView = DirectCast(sender, System.Windows.Forms.DataGridView)

        Try
            ' The edit type is compared by its full type name. Sending F4 opens the drop-down list
            ' as soon as a combo cell is entered. Any exception here is swallowed without a
            ' message.
            If dgv(e.ColumnIndex, e.RowIndex).EditType.ToString = "System.Windows.Forms.DataGridViewComboBoxEditingControl" Then   'Only mention if ComboBox
                SendKeys.Send("{F4}")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Dropdown list view
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' DblClick处理
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)  'Process if it is double click
        Dim dgv As System.Windows.Forms.DataGridView = DirectCast(sender, System.Windows.Forms.DataGridView)
        Dim iRow As Integer
        Try
            ' A row index below 0 means a header was double-clicked.
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            iRow = e.RowIndex
            MaskCellDoubleClick(iRow, dgv)
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Para defini o bP como Mask ou não
    ''' </summary>
    ''' <param name="i"></param>
    ''' <param name="dgv"></param>
    ''' <remarks></remarks>
    Private Sub MaskCellDoubleClick(ByVal i As Integer, ByVal dgv As System.Windows.Forms.DataGridView)
        Dim tDatarow As DataRow
        Dim objCheckCell As DataGridViewCheckBoxCell
        Dim bValue As Boolean
        Try
            tDatarow = m_dataTable.Rows(i)
            ' Rows whose dP is "-" have no mask bit and ignore double-clicks.
            If Not tDatarow.Item("dP").Equals("-") Then
                objCheckCell = dgv.Rows(i).Cells("Mask")
                If objCheckCell.Value = True Then
                    bValue = True
                Else
                    bValue = False
                End If
                ' The order matters. SetbP changes the bit in the dP row, setMask then re-reads
                ' every dP value to refresh all Mask check boxes, and GridValueCompare recolours
                ' and recounts using the new hex value.
                SetbP(i, bValue)
                setMask()
                GridValueCompare()
            End If
            tDatarow = Nothing
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Fuctio para fazer o report Click1
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Report_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemReportOut.Click, Report.Click
        Dim OutputDoc As Report
        Try
            ' The report receives the grid itself along with the current texts of the PILC and
            ' serial-number labels, and it opens as a modal dialog.
            OutputDoc = New Report(DataGridView1, PILCToolStripStatusLabel.Text, SerNoToolStripStatusLabel.Text)
            OutputDoc.ShowDialog()      'Dialog mentioned 
            OutputDoc.Dispose()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    ''' <summary>
    ''' Determine bP change masked range
    ''' </summary>
    ''' <param name="mdP">Code name</param>
    ''' <param name="mdPBit">Nunber of code bits</param>
    ''' <returns>False:Can shield,Ture:Can not shield</returns>
    ''' <remarks></remarks>
    Private Function ComputebP(ByVal mdP As String, ByVal mdPBit As UShort) As Boolean
        Dim lValue As Long
        Try
            GetGridPCValueByAbbrName(mdP, lValue)
            ' A set bit gives False (Mask unchecked) and a clear bit gives True (Mask checked),
            ' which matches SetbP. If m_dPBit(n) is &H0004 and the value is &H0005, the And gives
            ' 4, so the result is False. If the dP value cannot be read, lValue stays 0 and the
            ' result is True. If an exception is caught, the function returns its default, False.
            If (lValue And m_dPBit(mdPBit)) > 0 Then
                ComputebP = False
            Else
                ComputebP = True
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function
    ''' <summary>
    ''' Set the datatable and grid code bit value
    ''' </summary>
    ''' <param name="mRow">Yanma number</param>
    ''' <param name="mb">0 or 1</param>
    ''' <remarks></remarks>
    Private Sub SetbP(ByVal mRow As Integer, ByVal mb As Boolean)

        Dim sdP As String
        Dim iRow As Integer
        Dim suBit As UShort
        Dim lValue As Long
        Try
            sdP = m_dataTable.Rows(mRow).Item("dP")
            suBit = m_dataTable.Rows(mRow).Item("dPBit")
            ' Looks up the grid row of the parameter named in dP. A key that is not present yields
            ' Nothing, which becomes row 0.
            iRow = m_AbbrNameHashtable.Item(sdP)
            If iRow > DataGridView1.RowCount Then
                Exit Sub
            End If

            lValue = 0
            GetGridPCValueByAbbrName(sdP, lValue)
            If mb Then
                ' Clears the bit. This equals Not bit within 16 bits only while the m_dPBit entry
                ' lies inside &HFFFF, and it also drops any bits above bit 15. For example, &H00FF
                ' with a bit of &H0004 gives &H00FB.
                lValue = lValue And (&HFFFFUS - m_dPBit(suBit))
            Else
                lValue = lValue Or m_dPBit(suBit)
            End If

            m_dataTable.Rows(iRow).Item("PCValue") = lValue
            ' Stores the new value in the table and shows it as four upper-case hex digits, so 251
            ' becomes "00FB". This is the text that the Formula 11 path in GridValueCompare parses
            ' back.
            DataGridView1.Rows(iRow).Cells("Value").Value = Format(m_dataTable.Rows(iRow).Item("PCValue"), "X4")
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    ''' <summary>
    ''' Set the value of bP mask
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setMask()
        Dim objCheckCell As DataGridViewCheckBoxCell
        Dim iRow As Integer
        Dim bValue As Boolean

        Try
            ' Recomputes every Mask check box from the current dP values. Rows with dP "-" are
            ' left untouched.
            For iRow = 0 To DataGridView1.RowCount - 1
                With DataGridView1.Rows(iRow).Cells

                    If Not m_dataTable.Rows(iRow).Item("dP").Equals("-") Then
                        With m_dataTable.Rows(iRow)
                            bValue = ComputebP(.Item("dP"), .Item("dPBit"))
                        End With


                        objCheckCell = .Item("Mask")
                        objCheckCell.Value = bValue
                    End If
                End With

            Next
            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try

    End Sub

    ''' <summary>
    ''' To enforce the SVH and SVL set value to Yamma
    ''' </summary>
    ''' <param name="autoFix">True:Processed according to the values in the grid false:The value of SVH, SVL Yamma processed according to the figures set</param>
    ''' <remarks></remarks>
    Private Sub setMinMaxBySvLSvh(ByVal autoFix As Boolean)
        Dim iRow As Integer
        Dim iSVHRow As Integer
        Dim iSVLRow As Integer
        Dim lSVHMax As Long
        Dim lSVLMin As Long
        Dim dSVHValue As Double
        Dim dSVLValue As Double
        Dim strInfo As String = ""
        Dim strArray As String()
        Dim objAbbrName As Object


        Try
            ' SVL and SVH live at fixed row indexes. Their raw PCValue becomes Min and Max, and
            ' their displayed Value becomes InpMin and InpMax, for every row whose MinMax text
            ' starts with "SVL".
            iSVLRow = ROW_SVL
            iSVHRow = ROW_SVH

            lSVLMin = m_dataTable.Rows(iSVLRow).Item("PCValue")
            lSVHMax = m_dataTable.Rows(iSVHRow).Item("PCValue")

            ' The displayed text is converted to Double here. Non-numeric text throws, and the
            ' whole step is abandoned through the Catch below.
            dSVLValue = DataGridView1.Rows(iSVLRow).Cells("Value").Value
            dSVHValue = DataGridView1.Rows(iSVHRow).Cells("Value").Value


            If autoFix Then
                For iRow = 0 To m_dataTable.Rows.Count - 1
                    With m_dataTable.Rows(iRow)
                        ' Only the first comma-separated field is tested. An empty or DBNull
                        ' MinMax splits to one empty string and never matches.
                        strArray = .Item("MinMax").ToString.Split(",")
                        If strArray(0).Equals("SVL") Then
                            .Item("Min") = lSVLMin
                            .Item("Max") = lSVHMax
                            .Item("InpMin") = dSVLValue
                            .Item("InpMax") = dSVHValue
                            If .Item("PCValue") < lSVLMin Or .Item("PCValue") > lSVHMax Then
                                objAbbrName = DataGridView1.Rows(iRow).Cells("AbbrName").Value
                                If strInfo.Equals("") Then
                                    strInfo = objAbbrName + ", "
                                Else
                                    strInfo = strInfo + objAbbrName + ", "
                                End If
                            End If
                        End If
                    End With
                Next

                strInfo = strInfo.TrimEnd(" ", ",")
                For iRow = 0 To m_dataTable.Rows.Count - 1
                    With m_dataTable.Rows(iRow)
                        strArray = .Item("MinMax").ToString.Split(",")
                        If strArray(0).Equals("SVL") Then
                            .Item("Min") = lSVLMin
                            .Item("Max") = lSVHMax
                            .Item("InpMin") = dSVLValue
                            .Item("InpMax") = dSVHValue
                            ' Clamps the stored value into the SVL to SVH range. With SVL 10 and
                            ' SVH 50, a value of 60 becomes 50.
                            If .Item("PCValue") < lSVLMin Then
                                .Item("PCValue") = .Item("Min")
                            ElseIf .Item("PCValue") > lSVHMax Then
                                .Item("PCValue") = .Item("Max")
                            End If
                        End If
                    End With
                Next
            End If

            ' Runs whether or not autoFix is set. Out-of-range rows get the error colour here, and
            ' in-range rows keep whatever colour they already had.
            For iRow = 0 To m_dataTable.Rows.Count - 1
                With m_dataTable.Rows(iRow)
                    strArray = .Item("MinMax").ToString.Split(",")
                    If strArray(0).Equals("SVL") Then
                        .Item("Min") = lSVLMin
                        .Item("Max") = lSVHMax
                        .Item("InpMin") = dSVLValue
                        .Item("InpMax") = dSVHValue
                        If .Item("PCValue") < lSVLMin Or .Item("PCValue") > lSVHMax Then
                            DataGridView1.Rows(iRow).Cells("Value").Style.ForeColor = m_CharColor(CharColor.CharColorError)
                        End If
                    End If
                End With
            Next
            My.Application.DoEvents()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Start language window 
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemLanguage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemLanguage.Click
        Dim frmLanguage As UserOptionsForm
        ' The options form opens modally, so the main form waits until it is closed.
        frmLanguage = New UserOptionsForm()
        Try
            'Form.ShowDialog Method
            'Shows the form as a modal dialog box.             
            frmLanguage.ShowDialog()
            frmLanguage.Dispose()
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Menu COM to BR9600
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemBR9600_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBR9600.Click
        ' These handlers only move the check mark so that exactly one of the four rates is
        ' checked. Adding a rate means updating every handler in this group.
        Try
            'Set the baud rate 

            ToolStripMenuItemBR9600.Checked = True
            ToolStripMenuItemBR19200.Checked = False
            ToolStripMenuItemBR38400.Checked = False
            ToolStripMenuItemBR115k.Checked = False
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Menu COM to BR19200
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemBR19200_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBR19200.Click
        Try
            'Set the baud rate
            ToolStripMenuItemBR9600.Checked = False
            ToolStripMenuItemBR19200.Checked = True
            ToolStripMenuItemBR38400.Checked = False
            ToolStripMenuItemBR115k.Checked = False
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Menu COM to BR38400
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemBR38400_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBR38400.Click
        Try
            'Set the baud rate
            ToolStripMenuItemBR9600.Checked = False
            ToolStripMenuItemBR19200.Checked = False
            ToolStripMenuItemBR38400.Checked = True
            ToolStripMenuItemBR115k.Checked = False
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Menu COM to BR115k
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemBR115k_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemBR115k.Click
        Try
            'Set the baud rate

            ToolStripMenuItemBR9600.Checked = False
            ToolStripMenuItemBR19200.Checked = False
            ToolStripMenuItemBR38400.Checked = False
            ToolStripMenuItemBR115k.Checked = True
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Menu COM to Even
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemPTEven_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPTEven.Click
        ' The parity items follow the same pattern, with exactly one of None, Even and Odd checked
        ' at a time.
        Try
            'Set the parity bit

            ToolStripMenuItemPTEven.Checked = True
            ToolStripMenuItemPTOdd.Checked = False
            ToolStripMenuItemPTNone.Checked = False
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Menu COM to Odd
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemPTOdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPTOdd.Click
        Try
            'Set the parity bit

            ToolStripMenuItemPTEven.Checked = False
            ToolStripMenuItemPTOdd.Checked = True
            ToolStripMenuItemPTNone.Checked = False
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub

    ''' <summary>
    ''' Menu COM to None
    ''' </summary>
    ''' <param name="sender">General standard</param>
    ''' <param name="e">General standard</param>
    ''' <remarks></remarks>
    Private Sub ToolStripMenuItemPTNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPTNone.Click
        Try
            'Set the parity bit

            ToolStripMenuItemPTEven.Checked = False
            ToolStripMenuItemPTOdd.Checked = False
            ToolStripMenuItemPTNone.Checked = True
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
#End Region

End Class
