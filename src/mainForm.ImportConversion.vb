' Imports a comma-separated parameter file into the form's parameter table m_dataTable,
' translating each value through a mapping table read from an embedded XML resource, and checks
' settings against the firmware version. PXRPXGToDataGrid builds the mapping the first time it
' runs, reads name,value pairs from the file, converts each through PXRPXGValue, writes a few
' values straight into m_dataTable, resolves the type and digit pair with PXR_PvTPvD or
' PXG_PvTPvD, and then pushes the other values through PXRPXGData_Convert. m_PXFHashtable is
' shared state across these calls: PXRPXGValue stores side values such as FLo1, FLo2, CtRL and
' SPEd in it, and the later passes read them back. GetUnitNameByAbbrName, CheckDo and IsF13Address
' read the grid state and FirmwareVersion once an import has filled them.
Imports System.IO
Imports System.Globalization

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form デザイナで生成されたコード "

#End Region
    ''' <summary>
    ''' Picks the target type for the PXG path from the imported PVt, PVU, PVb and PVF values and
    ''' limits PVd to that type's maximum. ArrayValue maps each source PVt from 0 to 19 to an
    ''' inclusive range of candidate target types. The first candidate whose mchgValue_PXF columns 0
    ''' and 1 satisfy PVb &gt;= column 0 and PVF &lt;= column 1 is chosen. If no candidate passes,
    ''' the high end of the range is used.
    ''' </summary>
    Private Sub PXG_PvTPvD(ByRef m_PXFHashtable As System.Collections.Hashtable)
        ' Column 0 holds the low end of each candidate range and column 1 the high end. For
        ' example, PVt 1 tries types 7 through 14. Rows 9 to 11 and row 14 collapse to the single
        ' type 19.
        Dim ArrayValue(19, 1) As Integer
        ArrayValue(0, 0) = 0
        ArrayValue(0, 1) = 6
        ArrayValue(1, 0) = 7
        ArrayValue(1, 1) = 14
        ArrayValue(2, 0) = 15
        ArrayValue(2, 1) = 18
        ArrayValue(3, 0) = 19
        ArrayValue(3, 1) = 22
        ArrayValue(4, 0) = 23
        ArrayValue(4, 1) = 23
        ArrayValue(5, 0) = 24
        ArrayValue(5, 1) = 24
        ArrayValue(6, 0) = 25
        ArrayValue(6, 1) = 25
        ArrayValue(7, 0) = 26
        ArrayValue(7, 1) = 27
        ArrayValue(8, 0) = 28
        ArrayValue(8, 1) = 30
        ArrayValue(9, 0) = 19
        ArrayValue(9, 1) = 19
        ArrayValue(10, 0) = 19
        ArrayValue(10, 1) = 19
        ArrayValue(11, 0) = 19
        ArrayValue(11, 1) = 19
        ArrayValue(12, 0) = 34
        ArrayValue(12, 1) = 34
        ArrayValue(13, 0) = 36
        ArrayValue(13, 1) = 36
        ArrayValue(14, 0) = 19
        ArrayValue(14, 1) = 19
        ArrayValue(15, 0) = 37
        ArrayValue(15, 1) = 37
        ArrayValue(16, 0) = 38
        ArrayValue(16, 1) = 38
        ArrayValue(17, 0) = 39
        ArrayValue(17, 1) = 39
        ArrayValue(18, 0) = 40
        ArrayValue(18, 1) = 40
        ArrayValue(19, 0) = 41
        ArrayValue(19, 1) = 41
        Try
            ' The hashtable values are Objects and are converted by late binding. A missing key
            ' yields Nothing, which converts to 0. Converting a Double to Integer rounds to the
            ' nearest even number, so 2.5 becomes 2.
            Dim PVt As Integer = m_PXFHashtable("PVt")
            Dim PVU As Integer = m_PXFHashtable("PVU")
            Dim PVb As Double = m_PXFHashtable("PVb")
            Dim PVF As Double = m_PXFHashtable("PVF")
            Dim PVd As Integer = m_PXFHashtable("PVd")
            Dim mPVd As Integer = PVd
            Dim mLowNum, mHighNum As Integer
            Dim mPVt As Integer
            ' A PVt beyond the table skips the search and forces type 19 with a digit value of 1.
            If PVt > 19 Then
                mPVt = 19
                mPVd = 1
            Else
                mLowNum = ArrayValue(PVt, 0)
                mHighNum = ArrayValue(PVt, 1)
                ' This default means a failed search keeps the highest candidate. For example, PVt
                ' 2 ends at type 18 when none of types 15 to 18 passes.
                mPVt = mHighNum
                For mTypeNo As Integer = mLowNum To mHighNum
                    ' VB's And does not short-circuit, so both lookups run for every candidate.
                    ' mchgValue_PXF is indexed by unit, type and column.
                    If PVb >= mchgValue_PXF(PVU, mTypeNo, 0) And PVF <= mchgValue_PXF(PVU, mTypeNo, 1) Then
                        mPVt = mTypeNo
                        Exit For
                    End If
                Next
                Dim mPVdMax As Integer
                ' Types 19, 44 and 45 are capped at 1 digit. Every other type takes its cap from
                ' column 3 of mchgValue_PXF.
                If mPVt = 19 Or mPVt = 44 Or mPVt = 45 Then
                    mPVdMax = 1
                Else
                    mPVdMax = mchgValue_PXF(PVU, mPVt, 3)
                End If
                ' The cap can only lower PVd and never raises it. For example, PVd 3 with a cap of
                ' 2 becomes 2.
                If PVd > mPVdMax Then
                    mPVd = mPVdMax
                End If
            End If
            ' These writes replace the raw PVd that PXRPXGToDataGrid stored in the table just
            ' before this call. If an earlier step throws, neither row is written and the error is
            ' reported as fatal.
            m_dataTable.Rows.Item(ROW_PVD).Item("PCValue") = mPVd
            m_dataTable.Rows.Item(ROW_PVT).Item("PCValue") = mPVt
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same type search and digit cap as PXG_PvTPvD for the PXR path, using a 17-entry
    ''' range table. In this table, entries 10 and 11 map to types 44 and 45.
    ''' </summary>
    Private Sub PXR_PvTPvD(ByRef m_PXFHashtable As System.Collections.Hashtable)
        Dim ArrayValue(16, 1) As Integer
        ArrayValue(0, 0) = 0
        ArrayValue(0, 1) = 6
        ArrayValue(1, 0) = 7
        ArrayValue(1, 1) = 14
        ArrayValue(2, 0) = 15
        ArrayValue(2, 1) = 18
        ArrayValue(3, 0) = 19
        ArrayValue(3, 1) = 22
        ArrayValue(4, 0) = 23
        ArrayValue(4, 1) = 23
        ArrayValue(5, 0) = 24
        ArrayValue(5, 1) = 24
        ArrayValue(6, 0) = 25
        ArrayValue(6, 1) = 25
        ArrayValue(7, 0) = 26
        ArrayValue(7, 1) = 27
        ArrayValue(8, 0) = 28
        ArrayValue(8, 1) = 30
        ArrayValue(9, 0) = 19
        ArrayValue(9, 1) = 19
        ArrayValue(10, 0) = 44
        ArrayValue(10, 1) = 44
        ArrayValue(11, 0) = 45
        ArrayValue(11, 1) = 45
        ArrayValue(12, 0) = 34
        ArrayValue(12, 1) = 34
        ArrayValue(13, 0) = 36
        ArrayValue(13, 1) = 36
        ArrayValue(14, 0) = 19
        ArrayValue(14, 1) = 19
        ArrayValue(15, 0) = 19
        ArrayValue(15, 1) = 19
        ArrayValue(16, 0) = 38
        ArrayValue(16, 1) = 38
        Try
            Dim PVt As Integer = m_PXFHashtable("PVt")
            Dim PVU As Integer = m_PXFHashtable("PVU")
            Dim PVb As Double = m_PXFHashtable("PVb")
            Dim PVF As Double = m_PXFHashtable("PVF")
            Dim PVd As Integer = m_PXFHashtable("PVd")
            Dim mPVd As Integer = PVd
            Dim mLowNum, mHighNum As Integer
            Dim mPVt As Integer
            ' Both bounds are tested here, so a negative PVt also falls back to type 19 with 1
            ' digit.
            If PVt > 16 Or PVt < 0 Then
                mPVt = 19
                mPVd = 1
            Else
                mLowNum = ArrayValue(PVt, 0)
                mHighNum = ArrayValue(PVt, 1)
                mPVt = mHighNum
                For mTypeNo As Integer = mLowNum To mHighNum
                    If PVb >= mchgValue_PXF(PVU, mTypeNo, 0) And PVF <= mchgValue_PXF(PVU, mTypeNo, 1) Then
                        mPVt = mTypeNo
                        Exit For
                    End If
                Next
                Dim mPVdMax As Integer
                If mPVt = 19 Or mPVt = 44 Or mPVt = 45 Then
                    mPVdMax = 1
                Else
                    mPVdMax = mchgValue_PXF(PVU, mPVt, 3)
                End If
                If PVd > mPVdMax Then
                    mPVd = mPVdMax
                End If
            End If
            m_dataTable.Rows.Item(ROW_PVD).Item("PCValue") = mPVd
            m_dataTable.Rows.Item(ROW_PVT).Item("PCValue") = mPVt
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Imports the parameter file fName into the grid table. mFlag 1 selects the PXR mapping and
    ''' any other value selects PXG. Returns True only when every step completes. On an exception
    ''' the message is reported and False is returned, even though some rows of m_dataTable may
    ''' already have been written.
    ''' </summary>
    Private Function PXRPXGToDataGrid(ByVal fName As String, ByRef m_DataChangetable As System.Data.DataTable, ByRef m_Hashtable As System.Collections.Hashtable, ByRef m_PXFHashtable As System.Collections.Hashtable, ByVal mFlag As Integer) As Boolean    'PXR、PXG用DataGridView設定
        Dim strData As String = ""
        Dim ret As Boolean
        Dim strReader As StringReader
        Dim mVal As String = ""
        Dim ds As New DataSet
        Try
            ret = False
            ' The mapping is built only when the caller's table is empty. Because the table is
            ' passed ByRef, the new table goes back to the caller, so later calls reuse the table
            ' and both hashtables as they stand.
            If m_DataChangetable.Rows.Count <= 0 Then
                If mFlag = 1 Then
                    If m_PXRMode = False Then
                        strReader = New StringReader(My.Resources.PXR)
                    Else
                        strReader = New StringReader(My.Resources.PXR_PXR)
                    End If
                Else
                    strReader = New StringReader(My.Resources.PXG)
                End If
                m_DataChangetable.Clear()
                ' InferSchema builds the columns from the XML itself. The code relies on the
                ' columns PXXAbbrName, PXFAbbrName, Formula and AttrString.
                ds.ReadXml(strReader, XmlReadMode.InferSchema)
                m_DataChangetable = ds.Tables(0)
                m_PXFHashtable.Clear()
                For i As Integer = 0 To m_DataChangetable.Rows.Count - 1
                    Dim wRow As DataRow = m_DataChangetable.Rows(i)
                    ' m_Hashtable maps each source name to its row index. Hashtable.Add throws on
                    ' a duplicate key, so a repeated PXXAbbrName, or a name already present
                    ' because m_Hashtable was not cleared, aborts the import.
                    m_Hashtable.Add(wRow("PXXAbbrName"), i)
                    ' Several mapping rows can feed the same target name. Only the first one
                    ' creates the target's 0.0 entry, because the indexer returns Nothing for an
                    ' absent key.
                    If IsNothing(m_PXFHashtable(wRow("PXFAbbrName"))) = True Then
                        m_PXFHashtable.Add(wRow("PXFAbbrName"), 0.0)
                    End If
                    wRow = Nothing
                Next
                ' These keys do not come from the XML. They are filled by formula side effects in
                ' PXRPXGValue and converted explicitly near the end of this function.
                If mFlag = 1 Then
                    m_PXFHashtable.Add("FLo1", 0.0)
                    m_PXFHashtable.Add("FLo2", 0.0)
                Else
                    m_PXFHashtable.Add("A1tP", 0.0)
                    m_PXFHashtable.Add("A2tP", 0.0)
                    m_PXFHashtable.Add("A3tP", 0.0)
                    m_PXFHashtable.Add("A4tP", 0.0)
                    m_PXFHashtable.Add("A5tP", 0.0)
                    m_PXFHashtable.Add("SPEd", 0.0)
                End If
            End If
            ' Holds the file's source name and value strings, keyed by name.
            Dim SavePParaHashtable As New System.Collections.Hashtable
            ' Using closes the file also when a line throws.
            Using cr As StreamReader = New StreamReader(fName, System.Text.Encoding.GetEncoding(EncodingCode))
            Do
                strData = cr.ReadLine()
                Dim lineFields As String() = Nothing
                If strData Is Nothing = False Then
                    ' Quotes become spaces that Trim removes later, and the boolean markers become
                    ' digits. For example, "PVb",#TRUE# becomes key PVb with value 1. Lines that
                    ' do not split into exactly two fields are ignored, and a repeated name makes
                    ' Add throw.
                    strData = strData.Replace(ControlChars.Quote, " "c)
                    strData = strData.Replace("#FALSE#", "0")
                    strData = strData.Replace("#TRUE#", "1")
                    lineFields = strData.Split(",")
                    If lineFields.Length = 2 Then
                        SavePParaHashtable.Add(lineFields(0).Trim, lineFields(1).Trim)
                    End If
                End If
            Loop Until strData Is Nothing
            cr.Close()
            End Using
            ' In the first pass, each mapping row whose source name appears in the file and whose
            ' target key exists gets its value converted. Rows are processed in table order, so a
            ' later row can overwrite an earlier one, and formula 3 adds to the value an earlier
            ' row left.
            For i As Integer = 0 To m_DataChangetable.Rows.Count - 1
                Dim wRow As DataRow = m_DataChangetable.Rows(i)
                If IsNothing(SavePParaHashtable(wRow("PXXAbbrName"))) = False Then
                    mVal = SavePParaHashtable(wRow("PXXAbbrName"))
                    If IsNothing(m_PXFHashtable(wRow("PXFAbbrName"))) = False Then
                        m_PXFHashtable((wRow("PXFAbbrName"))) = PXRPXGValue(m_PXFHashtable, m_DataChangetable, i, mVal.Trim)
                    End If
                End If
                wRow = Nothing
            Next
            ' The converted raw values go into the table before the type is resolved, because the
            ' *_PvTPvD methods read them from m_PXFHashtable and then overwrite the PVd row.
            m_dataTable.Rows.Item(ROW_PVB).Item("PCValue") = m_PXFHashtable("PVb")
            m_dataTable.Rows.Item(ROW_PVF).Item("PCValue") = m_PXFHashtable("PVF")
            m_dataTable.Rows.Item(ROW_PVU).Item("PCValue") = m_PXFHashtable("PVU")
            m_dataTable.Rows.Item(ROW_PVD).Item("PCValue") = m_PXFHashtable("PVd")
            If mFlag = 1 Then
                PXR_PvTPvD(m_PXFHashtable)
            Else
                PXG_PvTPvD(m_PXFHashtable)
            End If
            ' This call is ordered after the type and digit rows have been written.
            PvTPvUChange(3)
            For i As Integer = 0 To m_DataChangetable.Rows.Count - 1
                Dim wRow As DataRow = m_DataChangetable.Rows(i)
                If IsNothing(m_PXFHashtable(wRow("PXFAbbrName"))) = False Then
                    If IsNothing(SavePParaHashtable(wRow("PXXAbbrName"))) = False Then
                        ' PVd and PVt are skipped here because the *_PvTPvD call has already
                        ' written their final values.
                        If wRow("PXFAbbrName").ToString.Equals("PVd") = False And wRow("PXFAbbrName").ToString.Equals("PVt") = False Then
                            PXRPXGData_Convert(wRow("PXFAbbrName"), m_PXFHashtable(wRow("PXFAbbrName")))
                        End If
                    End If
                End If
                wRow = Nothing
            Next
            ' The side values are converted even when the file never named them. In that case they
            ' keep the 0.0 seed, or hold whatever a formula stored. CtRL is not seeded, so it has
            ' a value only if the mapping lists it or formula 1 set it.
            If mFlag = 1 Then
                PXRPXGData_Convert("FLo1", m_PXFHashtable("FLo1"))
                PXRPXGData_Convert("FLo2", m_PXFHashtable("FLo2"))
                PXRPXGData_Convert("CtRL", m_PXFHashtable("CtRL"))
            Else
                PXRPXGData_Convert("A1tP", m_PXFHashtable("A1tP"))
                PXRPXGData_Convert("A2tP", m_PXFHashtable("A2tP"))
                PXRPXGData_Convert("A3tP", m_PXFHashtable("A3tP"))
                PXRPXGData_Convert("A4tP", m_PXFHashtable("A4tP"))
                PXRPXGData_Convert("A5tP", m_PXFHashtable("A5tP"))
                PXRPXGData_Convert("SPEd", m_PXFHashtable("SPEd"))
                ' A tC1 or tC2 below 1, including the 0.0 seed, is replaced by 30 directly in the
                ' grid table.
                If m_PXFHashtable("tC1") < 1 Then
                    m_dataTable.Rows.Item(ROW_TC1).Item("PCValue") = 30
                End If
                If m_PXFHashtable("tC2") < 1 Then
                    m_dataTable.Rows.Item(ROW_TC2).Item("PCValue") = 30
                End If
            End If
            ret = True
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Converts one source string for mapping row mRow into its target number. First it applies the
    ''' AttrString list lookup (PXG mode only), then the row's Formula code. Some formulas also
    ''' write side values into m_PXFHashtable. A non-numeric mValue throws before fval is set, so 0
    ''' is returned after the error is reported.
    ''' </summary>
    Private Function PXRPXGValue(ByRef m_PXFHashtable As System.Collections.Hashtable, ByVal m_Datatable As DataTable, ByVal mRow As Integer, ByVal mValue As String) As Double
        Dim fval As Double
        Dim mVal As String
        Try
            Dim sval As Double = mValue
            fval = sval
            ' When mRow is outside the table, the plain number is returned unchanged.
            If mRow < m_Datatable.Rows.Count Then
                Dim wRow As DataRow = m_Datatable.Rows(mRow)
                Dim mIndex As Integer = 0
                Dim mFormula As Integer = 0
                ' A DBNull or blank Formula means code 0, which applies no formula.
                If IsDBNull(wRow("Formula")) = False Then
                    mVal = wRow.Item("Formula")
                    If mVal.Trim.Equals("") = False Then
                        mFormula = mVal
                    End If
                End If
                ' Outside PXR mode, AttrString acts as a comma list indexed by the source value.
                ' For example, the list 0,5,10 with value 2 gives 10. An index past the end keeps
                ' the plain number. Formula 7 is excluded because it reads AttrString in its own
                ' way.
                If m_PXRMode = False Then
                    If IsDBNull(wRow("AttrString")) = False AndAlso mFormula <> 7 Then
                        mVal = wRow.Item("AttrString")
                        If mVal.Trim.Equals("") = False Then
                            Dim aVal() As String = mVal.Split(",")
                            mIndex = mValue
                            If mIndex < aVal.Length Then
                                fval = aVal(mIndex)
                            End If
                        End If
                    End If
                End If
                If mFormula > 0 Then  'Formula
                    ' Formula 1: a value of zero or below becomes 0.1 and also sets CtRL to 0.
                    If mFormula = 1 Then
                        If sval <= 0 Then
                            fval = 0.1
                            m_PXFHashtable("CtRL") = 0
                        End If
                    ElseIf mFormula = 2 Then
                        ' Formula 2 leaves the returned value unchanged and only sets FLo1 and
                        ' FLo2. Odd values set FLo1 to 105 and even values set it to -5. FLo2 is
                        ' 105 only for 6, 7, 10, 11, 14, 15, 18 and 19, and -5 otherwise. Values
                        ' outside 0 to 19 leave both unchanged.
                        Select Case CInt(mValue)
                            Case 0
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = -5
                            Case 1
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = -5
                            Case 2
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = -5
                            Case 3
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = -5
                            Case 4
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = -5
                            Case 5
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = -5
                            Case 6
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = 105
                            Case 7
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = 105
                            Case 8
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = -5
                            Case 9
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = -5
                            Case 10
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = 105
                            Case 11
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = 105
                            Case 12
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = -5
                            Case 13
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = -5
                            Case 14
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = 105
                            Case 15
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = 105
                            Case 16
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = -5
                            Case 17
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = -5
                            Case 18
                                m_PXFHashtable("FLo1") = -5
                                m_PXFHashtable("FLo2") = 105
                            Case 19
                                m_PXFHashtable("FLo1") = 105
                                m_PXFHashtable("FLo2") = 105
                        End Select
                    ElseIf mFormula = 3 Then
                        ' Formula 3 adds a hundredth of the value to the number already stored
                        ' under the target. For example, a stored 12 with a value of 50 gives
                        ' 12.5.
                        fval = m_PXFHashtable(wRow("PXFAbbrName")) + sval / 100.0
                    ElseIf mFormula = 4 Then
                        ' Formula 4: zero becomes 1.
                        If sval = 0 Then
                            fval = 1
                        End If
                    ElseIf mFormula = 5 Then
                        ' Formula 5: values 0 to 2 set SPEd to 0 and values 3 to 5 set SPEd to 1.
                        ' Within each group the returned value cycles 1, 2, 0, so 4 gives SPEd 1
                        ' and a return of 2. Other values keep their earlier result.
                        Select Case CInt(mValue)
                            Case 0
                                m_PXFHashtable("SPEd") = 0
                                fval = 1
                            Case 1
                                m_PXFHashtable("SPEd") = 0
                                fval = 2
                            Case 2
                                m_PXFHashtable("SPEd") = 0
                                fval = 0
                            Case 3
                                m_PXFHashtable("SPEd") = 1
                                fval = 1
                            Case 4
                                m_PXFHashtable("SPEd") = 1
                                fval = 2
                            Case 5
                                m_PXFHashtable("SPEd") = 1
                                fval = 0
                        End Select
                    ElseIf mFormula = 6 Then
                        ' Formula 6 uses the same floor of 0.1 as formula 1 but does not touch
                        ' CtRL.
                        If sval <= 0 Then
                            fval = 0.1
                        End If
                    ElseIf mFormula = 7 Then
                        ' Formula 7 needs AttrString to hold exactly two entries. The first is the
                        ' default return value and the second names a companion key in
                        ' m_PXFHashtable, which receives a value chosen from the source value.
                        mVal = wRow.Item("AttrString")
                        If mVal.Trim.Equals("") = False Then
                            Dim aVal() As String = mVal.Split(",")
                            If aVal.Length = 2 Then
                                Select Case CInt(mValue)
                                    ' For these values the companion key stores the original
                                    ' source string and the default is returned.
                                    Case 0 To 11, 16 To 34
                                        m_PXFHashtable(aVal(1)) = mValue
                                        fval = CInt(aVal(0))
                                    Case 35
                                        m_PXFHashtable(aVal(1)) = 0
                                        fval = 25
                                    Case 41
                                        m_PXFHashtable(aVal(1)) = 37
                                        fval = CInt(aVal(0))
                                    Case 42
                                        m_PXFHashtable(aVal(1)) = 38
                                        fval = CInt(aVal(0))
                                    Case 43
                                        m_PXFHashtable(aVal(1)) = 41
                                        fval = CInt(aVal(0))
                                    ' The ranges are mapped linearly. For example, 53 gives 12 and
                                    ' 62 gives 22, with the companion key set to 0 in both cases.
                                    Case 51 To 56
                                        m_PXFHashtable(aVal(1)) = 0
                                        fval = mValue - 51 + 10
                                    Case 60 To 63
                                        m_PXFHashtable(aVal(1)) = 0
                                        fval = mValue - 60 + 20
                                    Case 65
                                        m_PXFHashtable(aVal(1)) = 0
                                        fval = 24
                                    Case Else
                                        ' Case Else also catches values such as 12 to 15 and 36 to
                                        ' 40. The range 71 to 102 maps to 170 to 201, so 80 gives
                                        ' 179. Anything else returns the default with the
                                        ' companion key set to 0.
                                        If mValue >= 71 And mValue <= 102 Then
                                            m_PXFHashtable(aVal(1)) = 0
                                            fval = mValue - 71 + 170
                                        Else
                                            m_PXFHashtable(aVal(1)) = 0
                                            fval = CInt(aVal(0))
                                        End If
                                End Select
                            End If
                        End If
                    ElseIf mFormula = 8 Then
                        ' Formula 8: values of -3 or below snap to -5 and values of 103 or above
                        ' snap to 105. Values in between, such as -2, pass through unchanged.
                        If sval <= -3 Then
                            fval = -5
                        End If
                        If sval >= 103 Then
                            fval = 105
                        End If
                    ElseIf mFormula = 9 Then
                        ' Formula 9 caps the value at 120.
                        If sval >= 120 Then
                            fval = 120
                        End If
                    End If
                End If
                wRow = Nothing
            End If
            PXRPXGValue = fval
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            ' On an error, whatever fval held at that point is returned. That is 0 if parsing
            ' failed, or the plain number if a later step failed.
            PXRPXGValue = fval
        End Try
    End Function
    ''' <summary>
    ''' Returns the unit text for a parameter abbreviation. For PVU, the type currently in the grid
    ''' decides the unit: types 37 to 40 give V, 41 gives mV, and 42 to 43 give mA. Other types and
    ''' other abbreviations defer to GetGridValueByAbbrName. The result is False only if that call
    ''' fails or an exception occurs.
    ''' </summary>
    Private Function GetUnitNameByAbbrName(ByVal mAbbr As String, ByRef mUnitName As String) As Boolean
        GetUnitNameByAbbrName = True
        mUnitName = ""
        Try
            If mAbbr.Equals("PVU") Then
                Dim PvT As Integer
                With m_dataTable
                    PvT = .Rows(ROW_PVT)("PCValue")
                End With
                If PvT >= 37 And PvT <= 40 Then
                    mUnitName = "V"
                Else
                    If PvT = 41 Then
                        mUnitName = "mV"
                    Else
                        If PvT >= 42 And PvT <= 43 Then
                            mUnitName = "mA"
                        Else
                            GetUnitNameByAbbrName = GetGridValueByAbbrName(mAbbr, mUnitName)
                        End If
                    End If
                End If
            Else
                GetUnitNameByAbbrName = GetGridValueByAbbrName(mAbbr, mUnitName)
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            GetUnitNameByAbbrName = False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Before firmware F10, lists the button-cell rows whose abbreviation is in mlist and whose
    ''' value lies between 110 and 115. If any are found, it shows them and returns False.
    ''' Otherwise, and on later firmware, it returns True.
    ''' </summary>
    Public Function CheckDo() As Boolean
        Dim f10line As String = ""
        Dim mabbr As String = ""
        Dim mval As UShort
        Dim mlist As String = "oU1t,oU2t,do1t,do2t,do3t,do4t,do5t,do6t,LoU1,LoU2,LEV1,LEV2,LEV3,LEV4,LEV5,LEV6,LStb,LMAN"
        CheckDo = True
        Try
            Dim jaCompareInfo As CompareInfo
            jaCompareInfo = CompareInfo.GetCompareInfo("ja-JP")
            ' The version is compared using Japanese culture rules with case ignored. For example,
            ' F09 sorts before F10 and so triggers the check.
            If jaCompareInfo.Compare(FirmwareVersion.ToUpper, "F10 ", System.Globalization.CompareOptions.IgnoreCase) < 0 Then
                For iRow As Integer = 0 To DataGridView1.RowCount - 1
                    If TypeOf DataGridView1.Rows(iRow).Cells("Value") Is DataGridViewButtonCell Then
                        ' Grid rows and m_dataTable rows are assumed to share the same index.
                        ' Because mval is a UShort, a negative PCValue throws, and CheckDo then
                        ' returns False.
                        mval = m_dataTable.Rows(iRow).Item("PCValue")
                        mabbr = DataGridView1.Rows(iRow).Cells("AbbrName").Value
                        ' Contains tests for a substring of the comma-joined list, not for an
                        ' exact list item.
                        If mlist.Contains(mabbr) Then
                            If mval >= 110 And mval <= 115 Then
                                If f10line.Equals("") Then
                                    f10line = mabbr & vbNewLine
                                Else
                                    f10line = f10line & mabbr & vbNewLine
                                End If
                            End If
                        End If
                    End If
                Next
                If f10line.Equals("") = False Then
                    ' The collected names are wrapped between the two message texts looked up by
                    ' key.
                    f10line = GetXMLMessage("f9Message1") & vbNewLine & vbNewLine & f10line
                    f10line = f10line & vbNewLine & GetXMLMessage("f9Message2") & vbNewLine & vbNewLine
                    MsgBox(f10line, MsgBoxStyle.Critical, Me.Text)
                    CheckDo = False
                End If
            End If
        Catch ex As Exception
            CheckDo = False
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally
        End Try
    End Function
    Private Function IsF13Address(ByVal addr As Integer) As Boolean
        ' Returns True only outside PXR mode, on firmware that sorts before F13 (invariant
        ' culture, case ignored), when addr is in F13AddrListPXF. BinarySearch gives meaningful
        ' results only if that list is sorted ascending. The Count test skips the search when the
        ' list is empty.
        If Not m_PXRMode AndAlso String.Compare(FirmwareVersion, "F13 ", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            If F13AddrListPXF.Count > 0 AndAlso F13AddrListPXF.BinarySearch(addr) >= 0 Then Return True
        End If
        Return False
    End Function
End Class
