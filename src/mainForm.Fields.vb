' Holds the state of the main form and sets the form up when it is built. String, hashtable,
' address-range and flag fields start at fixed values, and several are public so other code can
' read or set them. A three-dimensional table of doubles provides rows of numbers that are picked
' by block and row. The constructor builds the controls first, then calls two setup methods in a
' fixed order.
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

#Region "xi[ϐ"
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on it work before a name
    ''' has been assigned.
    ''' </summary>
    Private m_CSVFileName As String = ""
    Private m_ReportFileName As String = ""

    ''' <summary>
    ''' Created once with the form by its field initializer, so the same instance serves the form
    ''' for its whole lifetime.
    ''' </summary>
    Private m_sendMBC As New ModBusComm
    Dim m_AbbrNameHashtable As New Hashtable
    Dim m_AdressHashtable As New Hashtable
    Private m_tParameter As New Others.TParameter
    ''' <summary>
    ''' Together with m_maxAdress this starts as an inverted range, with the minimum set above the
    ''' maximum. Before any address is stored, min is greater than max.
    ''' </summary>
    Private m_minAdress As Long = 99999
    Private m_sendminAdress As Long = 99999
    Private m_maxAdress As Long = 0
    ''' <summary>
    ''' Both flags start False when the form is built.
    ''' </summary>
    Private m_LoadEventFlag As Boolean = False
    Private m_DataCheckFlag As Boolean = False
#End Region

#Region "O[oϐ"

    ''' <summary>
    ''' Three background colours, selected by index 0 to 2. Any index outside that range throws.
    ''' </summary>
    Dim m_BKColor() As Color = {Color.LightGray, Color.LemonChiffon, Color.LightSkyBlue}
    ''' <summary>
    ''' Four text colours, selected by index 0 to 3.
    ''' </summary>
    Dim m_CharColor() As Color = {Color.Black, Color.Blue, Color.ForestGreen, Color.Red}

    Private mOldPvdValue As Integer = 0
    Private mReadportEvent As Boolean = False
    ''' <summary>
    ''' SendFlag and RecvFlag each have a text twin, SendFlagString and RecvFlagString. At
    ''' construction every Boolean is False and every string is "0", so each pair starts out
    ''' matching.
    ''' </summary>
    Public SendFlag As Boolean = False
    Public RecvFlag As Boolean = False
    Public SendFlagString As String = "0"
    Public RecvFlagString As String = "0"

    ''' <summary>
    ''' Starts at MsgLvl.err_fatal, and code that uses it can change it later.
    ''' </summary>
    Public MessageOutNum As Integer = MsgLvl.err_fatal

#End Region

#Region "FB13Xe[ԍ񋓑"

    ''' <summary>
    ''' Starts empty. Its entries are added elsewhere through this public field.
    ''' </summary>
    Public F13AddrListPXF As New Generic.List(Of Integer)

#End Region

    ''' <summary>
    ''' A rectangular array of size (2, 46, 4). The first index picks one of two blocks, the second
    ''' picks a row from 0 to 45, and the third picks one of four columns. VB requires every row to
    ''' have exactly four values, and integer literals such as {0, 5000, 3, 3} widen to Double. Rows
    ''' 37 to 43 are the same in both blocks. In the remaining rows the first two columns differ
    ''' between blocks, for example row 0 is {0, 150} in block 0 and {32, 302} in block 1. The third
    ''' column is 3 only in rows 37 to 43 and 1 in every other row.
    ''' </summary>
    Private mchgValue_PXF(,,) As Double = _
                    New Double(,,) {{{0.0, 150.0, 1.0, 1.0}, _
                              {0.0, 300.0, 1.0, 1.0}, _
                              {0.0, 500.0, 1.0, 1.0}, _
                              {0.0, 600.0, 1.0, 1.0}, _
                              {-50.0, 100.0, 1.0, 1.0}, _
                              {-100.0, 200.0, 1.0, 1.0}, _
                              {-199.9, 600.0, 1.0, 1.0}, _
                              {0.0, 150.0, 1.0, 1.0}, _
                              {0.0, 300.0, 1.0, 1.0}, _
                              {0.0, 500.0, 1.0, 1.0}, _
                              {0.0, 600.0, 1.0, 1.0}, _
                              {-50.0, 100.0, 1.0, 1.0}, _
                              {-100.0, 200.0, 1.0, 1.0}, _
                              {-199.9, 600.0, 1.0, 1.0}, _
                              {-200.0, 850.0, 1.0, 0.0}, _
                              {0.0, 400.0, 1.0, 1.0}, _
                              {-20.0, 400.0, 1.0, 1.0}, _
                              {0.0, 800.0, 1.0, 1.0}, _
                              {-100.0, 1000.0, 1.0, 0.0}, _
                              {0.0, 400.0, 1.0, 0.0}, _
                              {-20.0, 500.0, 1.0, 1.0}, _
                              {0.0, 800.0, 1.0, 1.0}, _
                              {-200.0, 1300.0, 1.0, 0.0}, _
                              {0.0, 1700.0, 1.0, 0.0}, _
                              {0.0, 1800.0, 1.0, 0.0}, _
                              {0.0, 1700.0, 1.0, 0.0}, _
                              {-199.9, 200.0, 1.0, 1.0}, _
                              {-199.9, 400.0, 1.0, 1.0}, _
                              {0.0, 800.0, 1.0, 1.0}, _
                              {-150.0, 800.0, 1.0, 1.0}, _
                              {-200.0, 800.0, 1.0, 0.0}, _
                              {-100.0, 850.0, 1.0, 0.0}, _
                              {-199.9, 400.0, 1.0, 1.0}, _
                              {-200.0, 400.0, 1.0, 0.0}, _
                              {-200.0, 1300.0, 1.0, 0.0}, _
                              {0.0, 2300.0, 1.0, 0.0}, _
                              {0.0, 1300.0, 1.0, 0.0}, _
                              {0, 5000, 3, 3}, _
                              {1000.0, 5000.0, 3, 3}, _
                              {0.0, 1000.0, 3.0, 2.0}, _
                              {200, 1000, 3, 2}, _
                              {0, 1000, 3, 1}, _
                              {0.0, 2000.0, 3.0, 2.0}, _
                              {400, 2000, 3.0, 2.0}, _
                               {-50, 100, 1, 0}, _
                               {0, 150, 1, 0}}, _
                         {{32.0, 302.0, 1.0, 1.0}, _
                              {32.0, 572.0, 1.0, 1.0}, _
                              {32.0, 932.0, 1.0, 1.0}, _
                              {32.0, 1112.0, 1.0, 0.0}, _
                              {-58.0, 212.0, 1.0, 1.0}, _
                              {-148.0, 392.0, 1.0, 1.0}, _
                              {-328.0, 1112.0, 1.0, 0.0}, _
                              {32.0, 302.0, 1.0, 1.0}, _
                              {32.0, 572.0, 1.0, 1.0}, _
                              {32.0, 932.0, 1.0, 1.0}, _
                              {32.0, 1112.0, 1.0, 0.0}, _
                              {-58.0, 212.0, 1.0, 1.0}, _
                              {-148.0, 392.0, 1.0, 1.0}, _
                              {-328.0, 1112.0, 1.0, 0.0}, _
                              {-328.0, 1562.0, 1.0, 0.0}, _
                              {32.0, 752.0, 1.0, 1.0}, _
                              {-4.0, 752.0, 1.0, 1.0}, _
                              {32.0, 1472.0, 1.0, 0.0}, _
                              {-148.0, 1832.0, 1.0, 0.0}, _
                              {32.0, 752.0, 1.0, 0.0}, _
                              {-4.0, 932.0, 1.0, 1.0}, _
                              {32.0, 1472.0, 1.0, 0.0}, _
                              {-328.0, 2372.0, 1.0, 0.0}, _
                              {32.0, 3092.0, 1.0, 0.0}, _
                              {32.0, 3272.0, 1.0, 0.0}, _
                              {32.0, 3092.0, 1.0, 0.0}, _
                              {-199.9, 392.0, 1.0, 1.0}, _
                              {-199.9, 752.0, 1.0, 1.0}, _
                              {32.0, 1472.0, 1.0, 0.0}, _
                              {-238.0, 1472.0, 1.0, 0.0}, _
                              {-328.0, 1472.0, 1.0, 0.0}, _
                              {-148.0, 1562.0, 1.0, 0.0}, _
                              {-199.9, 752.0, 1.0, 1.0}, _
                              {-328.0, 752.0, 1.0, 0.0}, _
                              {-328.0, 2372.0, 1.0, 0.0}, _
                              {32.0, 4172.0, 1.0, 0.0}, _
                              {32.0, 2372.0, 1.0, 0.0}, _
                              {0, 5000, 3, 3}, _
                              {1000.0, 5000.0, 3, 3}, _
                              {0.0, 1000.0, 3.0, 2.0}, _
                              {200, 1000, 3, 2}, _
                              {0, 1000, 3, 1}, _
                              {0.0, 2000.0, 3.0, 2.0}, _
                              {400, 2000, 3.0, 2.0}, _
                              {-58.0, 212.0, 1.0, 0.0}, _
                              {32.0, 302.0, 1.0, 0.0}}}

    ''' <summary>
    ''' VB runs the field initializers above before this body, so the hashtables, lists and the
    ''' ModBusComm instance already exist here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' InitializeComponent must come first so the designer controls exist before these setup
        ' calls run.
        InitializeSettings()
        ResetControlValues()
    End Sub

End Class
