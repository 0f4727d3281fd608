''' <summary>
''' Shared state, constants and helpers used by every form: the parameter table, the language
''' texts, the row numbers of the parameters the code names, logging and the value conversion of
''' TParameter.
''' </summary>
Public Module Others

#Region "Shared state"
    Public m_dataTable As DataTable
    Public m_newFont As Font
    Public m_prtNewFont As Font
    Public m_Language As String = "English"
    Public m_Chinese As Boolean = False
    ''' <summary>True when the controller runs in PXR mode (ParameterData_PXR and Data_PXR).</summary>
    Public m_PXRMode As Boolean = False
    ''' <summary>Start-up choice: 1 PXF data offline, 0 PXR data offline, 2 read the controller.</summary>
    Public m_ModeSelect As Integer = 1
    ''' <summary>A ModeOptionForm.AccessType value.</summary>
    Public m_AccessMode As Integer = 0
    Public SelectStationItem As String = "1"
    ''' <summary>Firmware version read by VerSerial, for example "F13 ".</summary>
    Public FirmwareVersion As String = ""

    Public RECVSENDWORD_MAX As Integer = 60
    ''' <summary>1 adds the register address to communication error messages.</summary>
    Public ERROR_ADRESS As Integer = 0
    ''' <summary>Widths of the grid columns Mask, AbbrName, Name, Value, Unit and Range.</summary>
    Public gridColumnWidth() As Integer = {40, 80, 220, 110, 60, 160}
    ''' <summary>Report column widths (in characters) of AbbrName, Name, Value and Unit.</summary>
    Public txtColumnWidth() As Integer = {16, 48, 24, 16}
    Public dataSplitterDistance2 As Integer
    ''' <summary>m_dPBit(n) is bit n.</summary>
    Public m_dPBit() As UShort = {&H1US, &H2US, &H4US, &H8US, &H10US, &H20US, &H40US, &H80US, _
                                  &H100US, &H200US, &H400US, &H800US, &H1000US, &H2000US, &H4000US, &H8000US}

    ' Row numbers in m_dataTable, set by InitGridData from the abbreviations.
    Public ROW_PVT As Integer
    Public ROW_PVF As Integer
    Public ROW_PVB As Integer
    Public ROW_PVD As Integer
    Public ROW_PVU As Integer
    Public ROW_SVL As Integer
    Public ROW_SVH As Integer
    Public ROW_A1TP As Integer
    Public ROW_A2TP As Integer
    Public ROW_A3TP As Integer
    Public ROW_A4TP As Integer
    Public ROW_A5TP As Integer
    Public ROW_A6TP As Integer
    Public ROW_P As Integer
    Public ROW_CTRL As Integer
    Public ROW_TC1 As Integer
    Public ROW_TC2 As Integer
    Public ROW_TCUS As Integer

    ''' <summary>First line of a saved file; start-up appends the program version.</summary>
    Public CONSTVER As String = "PXF Loader Data File Ver."
    ''' <summary>Text the first line of every loadable file contains.</summary>
    Public Const CONSTVER1 As String = "PXF Loader Data File"
    ''' <summary>Code page of data files and reports (GB2312: a Chinese character takes two bytes).</summary>
    Public Const EncodingCode As Integer = 936
    Public Const ONE_SECOND As Integer = 1000
    Public Const FIFTY_MILISEC As Integer = 50

    Public xmlItemsDoc As Xml.XmlDocument
    Public xmlComboboxDoc As Xml.XmlDocument
    Public m_MessageHashtable As New Hashtable

    ' Conversion tables of the PXR and PXG imports, built on first use.
    Public m_PXRdataTable As New DataTable
    Public m_PXGdataTable As New DataTable
    Public m_PXRHashtable As New Hashtable
    Public m_PXRPXFHashtable As New Hashtable
    Public m_PXGHashtable As New Hashtable
    Public m_PXGPXFHashtable As New Hashtable
#End Region

#Region "Enums"
    Public Enum MsgLvl
        err_fatal = 3
    End Enum

    ''' <summary>Indexes of mainForm.m_CharColor.</summary>
    Public Enum CharColor
        CharColorInit = 1
        CharColorCheck = 2
        CharColorError = 3
    End Enum

    ''' <summary>Recalculation flag: 2 also refreshes combo and button cells from PCValue.</summary>
    Public Enum CalculationFlag
        NotChangeValue = 0
        NotChangeViewValue = 2
    End Enum
#End Region

#Region "Language texts"
    ''' <summary>Text of a message from Messages.XML.</summary>
    Public Function GetXMLMessage(ByVal mName As String) As String
        Return CStr(m_MessageHashtable(mName))
    End Function

    ''' <summary>
    ''' Text and tool tip of a control from Itemes.XML (&lt;item name text tooltip/&gt;). An unknown
    ''' name gives the name itself and no tool tip.
    ''' </summary>
    Public Function GetXMLItem(ByVal mName As String, ByRef mToolTip As String) As String
        Dim elem As Xml.XmlElement = CType(xmlItemsDoc.SelectSingleNode("//item[@name='" & mName & "']"), Xml.XmlElement)
        If elem Is Nothing Then
            mToolTip = ""
            Return mName
        End If
        mToolTip = elem.GetAttribute("tooltip")
        Return elem.GetAttribute("text")
    End Function

    ''' <summary>
    ''' Text of code mValue in list mGroup of ComboboxGroup.XML
    ''' (&lt;group no&gt;&lt;item value text/&gt;), "" when the code is not listed.
    ''' </summary>
    Public Function getXMLComboItem(ByVal mGroup As Integer, ByVal mValue As Long) As String
        Dim elem As Xml.XmlElement = CType(xmlComboboxDoc.SelectSingleNode("//group[@no='" & mGroup & "']/item[@value='" & mValue & "']"), Xml.XmlElement)
        If elem Is Nothing Then Return ""
        Return elem.GetAttribute("text")
    End Function

    ''' <summary>Index of the combo item equal to mText, -1 when there is none.</summary>
    Public Function GetIndexByString(ByVal mItems As IList, ByVal mText As Object) As Integer
        Return mItems.IndexOf(mText)
    End Function
#End Region

#Region "Helpers"
    ''' <summary>DataRow item or cell value as text; DBNull and Nothing give "".</summary>
    Public Function ChgDBItemToString(ByVal mItem As Object) As String
        If mItem Is Nothing OrElse IsDBNull(mItem) Then Return ""
        Return mItem.ToString
    End Function

    Public Function ChgDBItemToLong(ByVal mItem As Object) As Long
        If mItem Is Nothing OrElse IsDBNull(mItem) Then Return 0
        Return CLng(mItem)
    End Function

    Public Function ChgDBItemToDouble(ByVal mItem As Object) As Double
        If mItem Is Nothing OrElse IsDBNull(mItem) Then Return 0
        Return CDbl(mItem)
    End Function

    ''' <summary>Appends a time-stamped line to PXFLoader.log in the current directory.</summary>
    Public Sub LogWrite(ByVal msg As String)
        Try
            IO.File.AppendAllText("PXFLoader.log", Format(Now, "yyyy/MM/dd HH:mm:ss.fff") & " " & msg & vbCrLf)
        Catch ex As Exception
            ' Logging never stops the caller.
        End Try
    End Sub

    Public Sub Sleep(ByVal ms As Integer)
        Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' Register number to Modbus protocol address: 30017 gives 17 (register 30018, counted from
    ''' 30001 = 0), 40114 gives 114.
    ''' </summary>
    Public Function ChangeAdress(ByVal mAdress As Integer) As UShort
        If mAdress >= 40000 Then Return CUShort(mAdress - 40000)
        If mAdress >= 30000 Then Return CUShort(mAdress - 30000)
        Return CUShort(mAdress)
    End Function
#End Region

    ''' <summary>
    ''' One parameter's value conversion. The controller keeps every value as an integer
    ''' (PCValue); FloatPoint gives its decimals, either a digit or "PVd" (then Pvd, the PVd
    ''' row's value). Formula 8 is a time 0.00 to 99.59 kept as 99 * 60 + 59.
    ''' </summary>
    Public Class TParameter
        Public Value As Double
        Public PCValue As Long
        Public Pvb As Long
        Public Pvd As Long
        Public Pvf As Long
        Public AbbrName As String = ""
        Public Min As Long
        Public Max As Long
        Public InpMin As Double
        Public InpMax As Double
        Public Formula As Short
        Public FloatPoint As String = "0"

        Private Function Decimals() As Integer
            If Formula = 8 Then Return 2
            If FloatPoint = "PVd" Then Return CInt(Pvd)
            Return CInt(Val(FloatPoint))
        End Function

        ''' <summary>PCValue to Value; returns Value.</summary>
        Public Function FormulaToValue() As Double
            If Formula = 8 Then
                Value = (PCValue \ 60) + (PCValue Mod 60) / 100
            Else
                Value = Math.Round(PCValue / 10 ^ Decimals(), Decimals())
            End If
            Return Value
        End Function

        ''' <summary>Rounds Value to its decimals; returns it.</summary>
        Public Function FormulaRound() As Double
            Value = Math.Round(Value, Decimals(), MidpointRounding.AwayFromZero)
            Return Value
        End Function

        ''' <summary>
        ''' Value to PCValue, also given back in mPCValue. False when Value is no valid time
        ''' (formula 8 with more than 59 after the point).
        ''' </summary>
        Public Function FormulaToPCValue(ByRef mPCValue As Long) As Boolean
            If Formula = 8 Then
                Dim mMinute As Long = CLng(Math.Round((Value - Fix(Value)) * 100))
                If mMinute < 0 Or mMinute > 59 Then Return False
                mPCValue = CLng(Fix(Value)) * 60 + mMinute
            Else
                mPCValue = CLng(Math.Round(Value * 10 ^ Decimals()))
            End If
            PCValue = mPCValue
            Return True
        End Function

        ''' <summary>Value as text with its decimals, for example 12.5 with 2 decimals gives "12.50".</summary>
        Public Function FormatValue() As String
            Return Value.ToString("F" & Decimals())
        End Function

        ''' <summary>mValue in binary, padded with zeros to mDigits, for example 5 and 4 give "0101".</summary>
        Public Function ChangeToBinary(ByVal mValue As Long, ByVal mDigits As Integer) As String
            Return Convert.ToString(mValue, 2).PadLeft(mDigits, "0"c)
        End Function
    End Class

End Module
