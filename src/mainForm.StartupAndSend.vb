' Sets up the main form when it loads: fonts, stored settings, the serial port list, and the group
' tree whose selection fills the grid. It writes the settings back after the user confirms
' closing. Connect opens SerialPort1 using the port combo and the checked baud-rate and parity
' menu items. InitializeSettings checks those same items from My.Settings, and mainForm_FormClosed
' reads them back. SndData uploads the grid to one station: it marks address 40908 busy, may align
' the station's PXR flag, and clears the LED DP word at 40900. It then sends grid values in runs
' and finally restores 40908 and 40900. Every request resets m_sendMBC with Init, builds one
' frame, and hands it to RcvSendRetry.
Imports System.IO.Ports
Imports System.Xml
Imports System.IO

Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigns m_newFont to the form and to each menu, tool-strip and status-strip item by name,
    ''' then sets the window icon. A control not listed here keeps its own font. Any exception is
    ''' reported through MessageOutPut as fatal instead of propagating.
    ''' </summary>
    Private Sub ResetControlValues()
        Try
            Me.Font = m_newFont
            Me.MenuStrip1.Font = m_newFont
            Me.FileToolStripMenuItem.Font = m_newFont
            Me.LoadToolStripMenuItem.Font = m_newFont
            Me.SaveToolStripMenuItem.Font = m_newFont
            Me.PXRToolStripMenuItem.Font = m_newFont
            Me.PXGToolStripMenuItem.Font = m_newFont
            Me.ExitToolStripMenuItem.Font = m_newFont
            Me.CommunicationToolStripMenuItem.Font = m_newFont
            Me.ToolStripMenuItemBaudRate.Font = m_newFont
            Me.ToolStripMenuItemParity.Font = m_newFont
            Me.ToolStripMenuItemMode.Font = m_newFont
            Me.StationToolStripMenuItem.Font = m_newFont
            Me.ToolStripMenuItemStationSingle.Font = m_newFont
            Me.ToolStripMenuItemStationMulti.Font = m_newFont
            Me.OptionsToolStripMenuItem.Font = m_newFont
            Me.UpLoadToolStripMenuItem.Font = m_newFont
            Me.DownLoadToolStripMenuItem.Font = m_newFont
            Me.ToolStripMenuItemView.Font = m_newFont
            Me.ToolStripMenuItemAllList.Font = m_newFont
            Me.ToolStripMenuItemUAndEList.Font = m_newFont
            Me.ToolStripMenuItemUpdateList.Font = m_newFont
            Me.ToolStripMenuItemErrorList.Font = m_newFont
            Me.ToolStripMenuItemCompare.Font = m_newFont
            Me.ToolStripMenuItemComparePXF.Font = m_newFont
            Me.ToolStripMenuItemCList.Font = m_newFont
            Me.ReportToolStripMenuItem.Font = m_newFont
            Me.ToolStripMenuItemReportOut.Font = m_newFont
            Me.ToolStripMenuItemLanguage.Font = m_newFont
            Me.ToolStripMenuItemModeOption.Font = m_newFont
            Me.HelpToolStripMenuItem.Font = m_newFont
            Me.HelpToolStripMenuItem1.Font = m_newFont
            Me.HelpToolStripMenuItem2.Font = m_newFont
            Me.ToolStrip1.Font = m_newFont
            Me.CSVLoad.Font = m_newFont
            Me.CSVSave.Font = m_newFont
            Me.UpLoad.Font = m_newFont
            Me.DownLoad.Font = m_newFont
            Me.ToolStripButtonStationSingle.Font = m_newFont
            Me.ToolStripButtonStationMulti.Font = m_newFont
            Me.ToolStripButtonUpdateList.Font = m_newFont
            Me.ToolStripButtonCommSet.Font = m_newFont
            Me.Report.Font = m_newFont
            Me.ToolStripButtonMode.Font = m_newFont
            Me.CommuatioPortToolStripLabel.Font = m_newFont
            Me.cmbPortName.Font = m_newFont
            Me.StatusStrip1.Font = m_newFont
            Me.CommunicationResult.Font = m_newFont
            Me.StatusStripUpdate.Font = m_newFont
            Me.StatusStripError.Font = m_newFont
            Me.ReciveToolStripStatusLabel.Font = m_newFont
            Me.SendToolStripStatusLabel.Font = m_newFont
            Me.StatusStripErrorLabel.Font = m_newFont
            Me.StatusStripUpdateLabel.Font = m_newFont
            Me.Icon = My.Resources.PXFLoader
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Copies My.Settings into the file names, grid widths, menu checks, window size, word limit
    ''' and access mode. Zero values in the size and width settings mean "nothing saved", so the
    ''' designer defaults stay.
    ''' </summary>
    Private Sub InitializeSettings()
        Try
            m_CSVFileName = My.Settings.CSVFileName
            m_ReportFileName = My.Settings.ReportFileName
            ' Only gridC0 is tested; a positive value is taken to mean all six widths were saved
            ' together by mainForm_FormClosed.
            If My.Settings.gridC0 > 0 Then
                gridColumnWidth(0) = My.Settings.gridC0
                gridColumnWidth(1) = My.Settings.gridC1
                gridColumnWidth(2) = My.Settings.gridC2
                gridColumnWidth(3) = My.Settings.gridC3
                gridColumnWidth(4) = My.Settings.gridC4
                gridColumnWidth(5) = My.Settings.gridC5
            End If
            ' Exactly one baud item ends up checked, and any value not listed falls to 38400; for
            ' example, a stored 4800 checks the 38400 item.
            Select Case My.Settings.Baudrate
                Case 9600
                    ToolStripMenuItemBR9600.Checked = True
                    ToolStripMenuItemBR19200.Checked = False
                    ToolStripMenuItemBR38400.Checked = False
                    ToolStripMenuItemBR115k.Checked = False
                Case 19200
                    ToolStripMenuItemBR9600.Checked = False
                    ToolStripMenuItemBR19200.Checked = True
                    ToolStripMenuItemBR38400.Checked = False
                    ToolStripMenuItemBR115k.Checked = False
                Case 115200
                    ToolStripMenuItemBR9600.Checked = False
                    ToolStripMenuItemBR19200.Checked = False
                    ToolStripMenuItemBR38400.Checked = False
                    ToolStripMenuItemBR115k.Checked = True
                Case Else
                    ToolStripMenuItemBR9600.Checked = False
                    ToolStripMenuItemBR19200.Checked = False
                    ToolStripMenuItemBR38400.Checked = True
                    ToolStripMenuItemBR115k.Checked = False
            End Select
            ' Parity codes 0 none, 1 odd and 2 even match what mainForm_FormClosed writes.
            Select Case My.Settings.Parity
                Case 2
                    ToolStripMenuItemPTNone.Checked = False
                    ToolStripMenuItemPTOdd.Checked = False
                    ToolStripMenuItemPTEven.Checked = True
                Case 1
                    ToolStripMenuItemPTNone.Checked = False
                    ToolStripMenuItemPTOdd.Checked = True
                    ToolStripMenuItemPTEven.Checked = False
                Case Else
                    ToolStripMenuItemPTNone.Checked = True
                    ToolStripMenuItemPTOdd.Checked = False
                    ToolStripMenuItemPTEven.Checked = False
            End Select
            ' Only the width is tested; the height is taken as saved alongside it.
            If My.Settings.formW > 0 Then
                Me.Width = My.Settings.formW
                Me.Height = My.Settings.formH
            End If
            ' RECVSENDWORD_MAX caps how many words SndData packs into one write frame.
            RECVSENDWORD_MAX = My.Settings.WDMax
            ERROR_ADRESS = My.Settings.Adress
            ' Values outside 1 to 60 become 60, so 0 or 100 gives 60 while 45 stays 45. This keeps
            ' every frame well inside the 129-element sendWord buffer.
            If RECVSENDWORD_MAX <= 0 Or RECVSENDWORD_MAX > 60 Then
                RECVSENDWORD_MAX = 60
            End If
            ' m_AccessMode decides in SndData whether the station's PXR flag is compared and
            ' temporarily switched.
            m_AccessMode = My.Settings.AccessMode
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Only a Yes answer lets the close go ahead, and with it the settings save in
    ''' mainForm_FormClosed; any other answer cancels the close.
    ''' </summary>
    Private Sub mainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If MessageBox.Show(GetXMLMessage("CloseConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
        Else
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' m_LoadEventFlag is raised for the duration of the setup steps and lowered after focus moves
    ''' to the grid. SetEnvironment runs before anything here reads m_ModeSelect, m_PXRMode or
    ''' m_Language.
    ''' </summary>
    Private Sub mainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_LoadEventFlag = True
            Call SetEnvironment()

            Call SetSerialPortName(1)
            CommunicationResult.Text = ""
            ' In mode 2, a False result from SetAutoPXRMode ends the process at once with exit
            ' code 0, before any grid or tree is built.
            If (m_ModeSelect = 2) Then
                Dim Res As Boolean = SetAutoPXRMode()
                If (Res = False) Then
                    System.Environment.Exit(0)
                End If
            End If
            ' In PXR mode the PXG menu entry is disabled.
            If m_PXRMode = True Then
                Me.PXGToolStripMenuItem.Enabled = False
            End If
            ' The grid table and data are prepared before the tree. Building the tree selects a
            ' node, which raises AfterSelect and calls SelectGridData on this grid.
            InitdataGridTable(m_Language)
            InitGridData()
            InitGroupTreeView(m_Language)
            If (m_ModeSelect = 1) Then
                ' The label is fixed at 20 characters: "PXF*" plus 20 spaces, cut to 20, gives
                ' "PXF*" followed by 16 spaces. The serial-number label gets 10 spaces.
                PILCToolStripStatusLabel.Text = (("PXF*" & Space(20)).Substring(0, 20))
                SerNoToolStripStatusLabel.Text = Space(10)
            End If
            Me.ActiveControl = DataGridView1
            m_LoadEventFlag = False
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Refills the combo from SerialPort.GetPortNames on every call, so ports that have disappeared
    ''' drop out. Only mFlag 1 restores the port name saved in My.Settings.
    ''' </summary>
    Private Sub SetSerialPortName(ByVal mFlag As Integer)
        Try
            Dim PortName() As String = Nothing
            Dim PortNameData As String = Nothing
            PortName = System.IO.Ports.SerialPort.GetPortNames()

            Call cmbPortName.Items.Clear()
            For Each PortNameData In PortName
                Call cmbPortName.Items.Add(PortNameData)
            Next
            If (mFlag = 1) Then
                cmbPortName.Text = My.Settings.SerialPort
                ' A saved name that is empty falls back to the first listed port; for example,
                ' with COM1 and COM3 present, COM1 is chosen. With no ports, the text stays empty.
                If (cmbPortName.Text = "" AndAlso cmbPortName.Items.Count > 0) Then
                    cmbPortName.SelectedIndex = 0
                End If
            End If

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the group tree from Group.XML, or Group_PXR.XML in PXR mode. The file is read from
    ''' the language-named folder under the current directory. The tree is docked into the left
    ''' panel with its top-level nodes expanded.
    ''' </summary>
    Private Sub InitGroupTreeView(ByVal mLanguage As String)
        Try
            Dim mFileName As String = ""
            If (m_PXRMode = False) Then
                mFileName = System.IO.Directory.GetCurrentDirectory() & "\" & mLanguage & "\\Group.XML"
            Else
                mFileName = System.IO.Directory.GetCurrentDirectory() & "\" & mLanguage & "\\Group_PXR.XML"
            End If

            Dim mXmlDocument As New XmlDocument()
            ' When the file is absent, the tree is built from an empty XmlDocument rather than
            ' failing.
            If File.Exists(mFileName) Then
                Call mXmlDocument.Load(mFileName)
            End If
            m_groupTreeView = New GroupTreeView(mXmlDocument)
            With m_groupTreeView
                .Parent = Me
                .Font = m_newFont
                .TabStop = True
                .TabIndex = 4
                .ItemHeight = 24
                .ShowPlusMinus = True
                .ShowRootLines = True
                .HideSelection = False
            End With
            ' The tree is added to Panel1 before Dock is set, so Fill applies within that panel.
            Call SplitContainer1.Panel1.Controls.Add(m_groupTreeView)
            With m_groupTreeView
                .Dock = DockStyle.Fill
            End With
            Dim i As Integer
            ' Only top-level nodes are expanded; deeper levels keep their own state.
            For i = 0 To m_groupTreeView.Nodes.Count - 1
                Call m_groupTreeView.Nodes(i).Expand()
            Next i

            ' The handler is attached before the initial selection below. Setting SelectedNode
            ' then raises AfterSelect and loads the matching grid rows.
            AddHandler m_groupTreeView.AfterSelect, AddressOf GroupTreeViewOnAfterSelect
            With m_groupTreeView
                ' TopNode is Nothing for an empty tree; if the top node has no children, FirstNode
                ' is Nothing and nothing is selected.
                If (Not IsNothing(.TopNode)) Then
                    .SelectedNode = .TopNode.FirstNode
                End If
            End With
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Passes the selected node's Tag unchanged to SelectGridData, so the Tag GroupTreeView stores
    ''' is what filters the grid.
    ''' </summary>
    Public Sub GroupTreeViewOnAfterSelect(ByVal sender As [Object], ByVal tvea As TreeViewEventArgs)
        Try
            SelectGridData(tvea.Node.Tag)
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Saves settings only when the grid has its AbbrName column, which means the grid was built
    ''' during load. SerialPort1 is closed whether or not anything was saved.
    ''' </summary>
    Private Sub mainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            With My.Settings
                ' This check also guards the Columns("Mask") to Columns("Range") width lookups
                ' below.
                If (Not IsNothing(DataGridView1.Columns("AbbrName")) = True) Then
                    .SerialPort = cmbPortName.Text
                    .CSVFileName = m_CSVFileName
                    .ReportFileName = m_ReportFileName
                    ' Sizes are skipped while minimized so the small minimized size is not stored
                    ' and restored at the next start.
                    If (Me.WindowState <> FormWindowState.Minimized) Then
                        .gridC0 = DataGridView1.Columns("Mask").Width
                        .gridC1 = DataGridView1.Columns("AbbrName").Width
                        .gridC2 = DataGridView1.Columns("Name").Width
                        .gridC3 = DataGridView1.Columns("Value").Width
                        .gridC4 = DataGridView1.Columns("Unit").Width
                        .gridC5 = DataGridView1.Columns("Range").Width
                        .formW = Me.Width
                        .formH = Me.Height
                    End If

                    ' The baud value uses the same priority as Connect: 115200, then 38400, then
                    ' 19200, else 9600. bsp is then reused for the parity code.
                    Dim bsp As Long = 0
                    If (ToolStripMenuItemBR115k.Checked = True) Then
                        bsp = 115200
                    ElseIf (ToolStripMenuItemBR38400.Checked = True) Then
                        bsp = 38400
                    ElseIf (ToolStripMenuItemBR19200.Checked = True) Then
                        bsp = 19200
                    Else
                        bsp = 9600
                    End If
                    .Baudrate = bsp
                    ' Odd is stored as 1, even as 2 and anything else as 0, the codes
                    ' InitializeSettings maps back to menu checks.
                    If (ToolStripMenuItemPTOdd.Checked = True) Then
                        bsp = 1
                    ElseIf (ToolStripMenuItemPTEven.Checked = True) Then
                        bsp = 2
                    Else
                        bsp = 0
                    End If
                    .Parity = bsp
                    .PILCToolStripStatusLabel = PILCToolStripStatusLabel.Text
                    .SerNoToolStripStatusLabel = SerNoToolStripStatusLabel.Text

                    ' The stored word limit is the clamped value, so a bad WDMax is saved back as
                    ' 60.
                    .WDMax = RECVSENDWORD_MAX
                    .Save()
                End If
            End With

            ' Closing happens after saving, so a port left open by an upload is released on exit.
            If (SerialPort1.IsOpen = True) Then
                SerialPort1.Close()
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Sub
    ''' <summary>
    ''' Closes any open port first, because SerialPort refuses changes to PortName while open. It
    ''' then reopens with the current menu settings: 8 data bits, one stop bit, and baud and parity
    ''' by the same priority as mainForm_FormClosed. It returns False on an empty port name or any
    ''' exception from Open, such as a port in use.
    ''' </summary>
    Public Function Connect() As Boolean
        Connect = True
        Try
            If (SerialPort1.IsOpen = True) Then
                Call SerialPort1.Close()
            End If
            ' A blank or whitespace-only name stops here with a message, before any port property
            ' is set.
            If (IsNothing(cmbPortName.Text) Or Trim(cmbPortName.Text).Equals("") = True) Then
                Call MessageOutPut(GetXMLMessage("SerialPortMessage"), MsgLvl.err_fatal)
                Connect = False
                Exit Function
            End If
            SerialPort1.PortName = cmbPortName.Text
            If (ToolStripMenuItemBR115k.Checked = True) Then
                SerialPort1.BaudRate = 115200
            ElseIf (ToolStripMenuItemBR38400.Checked = True) Then
                SerialPort1.BaudRate = 38400
            ElseIf (ToolStripMenuItemBR19200.Checked = True) Then
                SerialPort1.BaudRate = 19200
            Else
                SerialPort1.BaudRate = 9600
            End If
            SerialPort1.DataBits = 8
            SerialPort1.StopBits = StopBits.One
            If (ToolStripMenuItemPTOdd.Checked = True) Then
                SerialPort1.Parity = Parity.Odd
            ElseIf (ToolStripMenuItemPTEven.Checked = True) Then
                SerialPort1.Parity = Parity.Even
            Else
                SerialPort1.Parity = Parity.None
            End If
            ' -1 is SerialPort.InfiniteTimeout, so writes never time out on their own. SndWait
            ' bounds the wait by polling instead.
            SerialPort1.WriteTimeout = -1
            SerialPort1.Open()

        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            Connect = False
        End Try
    End Function
    ''' <summary>
    ''' Uploads the grid to station stNo and returns True only when every data frame and the closing
    ''' 40908 and LED DP writes succeed. A station flag switched for the upload is put back in
    ''' Finally, even after a failure.
    ''' </summary>
    Public Function SndData(ByVal stNo As Integer, ByVal pBool As Boolean) As Boolean
        ' One buffer serves every write here. Each request fills it from index 0, and the main
        ' loop uses at most RECVSENDWORD_MAX (at most 60) elements.
        Dim sendWord(128) As UShort  'upload write max 60 words sending data

        SndData = False
        Dim mGridValue As Long
        ' Holds a value only when the station's PXR flag was actually changed, which is the signal
        ' Finally uses to restore it.
        Dim bkPXRFlag As Nullable(Of Boolean)
        Try
            ' A closed port or an empty grid returns False without touching the station.
            If (SerialPort1.IsOpen = False) Then
                Return SndData
            End If

            If (DataGridView1.RowCount <= 0) Then
                Return SndData
            End If

            ' Reads one word at 40908 and keeps only the byte at index 4 of the receive buffer.
            ' PXR mode writes this value back at the end.
            Dim mRet As Boolean = RcvCommand(3, CUShort(stNo), 40908, 1)
            Dim CtrlState As UShort
            If (mRet = True) Then
                CtrlState = m_sendMBC.recvBufferByte(4)
            Else
                Return SndData
            End If
            ' The busy value 1 is written before any data is changed, and a failure here aborts
            ' with nothing else altered.
            sendWord(0) = 1   'upload busy
            mRet = SndCommand(stNo, 40908, 1, sendWord)
            If (mRet = False) Then
                Return SndData
            End If
            'Change PXG/PXR mode
            If (m_AccessMode = ModeOptionForm.AccessType.NotModeSwitching) Then
                ' The flag is only switched when the station's flag differs from m_PXRMode, so a
                ' matching station needs no restore.
                Dim bufPXRFlag As Boolean = GetPXRFlag(stNo)
                If (bufPXRFlag <> m_PXRMode) Then
                    mRet = SetPXRFlag(stNo, m_PXRMode)
                    If (mRet = False) Then
                        Return SndData
                    Else
                        ' Set only when the station's flag was switched. The Finally block then
                        ' puts the station's own flag back with this value.
                        bkPXRFlag = bufPXRFlag
                    End If
                End If
            End If

            ' A nonzero LED DP word is cleared to 0 for the upload and the original value is
            ' written back after the data.
            mRet = RcvCommand(3, CUShort(stNo), 40900, 1)
            Dim LedDpState As UShort 'LED DP
            If (mRet = True) Then
                LedDpState = m_sendMBC.recvBufferByte(4) 'led dp state
            Else
                Return SndData
            End If
            If (LedDpState <> 0) Then
                sendWord(0) = 0   'LEDDP Error
                mRet = SndCommand(stNo, 40900, 1, sendWord)
                If (mRet = False) Then
                    Return SndData
                End If
            End If

            ' Fixed blocks go out before the main loop, with element index equal to address minus
            ' block start. PXG mode sends 40341 to 40351 as 11 words, so 40345 lands in
            ' sendWord(4). PXR mode sends 40016 to 40020 as 5 words, then 40031 to 40032 as 2.
            Dim ChksndWord As Long
            If (Not m_PXRMode) Then
                For ChksndWord = 40341 To 40351
                    GetGridValueByAdress(ChksndWord, sendWord(ChksndWord - 40341))
                Next
                mRet = SndCommand(stNo, 40341, 11, sendWord)
                If (mRet = False) Then
                    Return SndData
                End If

            Else
                For ChksndWord = 40016 To 40020
                    GetGridValueByAdress(ChksndWord, sendWord(ChksndWord - 40016))
                Next
                mRet = SndCommand(stNo, 40016, 5, sendWord)
                If (mRet = False) Then
                    Return SndData
                End If

                For ChksndWord = 40031 To 40032
                    GetGridValueByAdress(ChksndWord, sendWord(ChksndWord - 40031))
                Next
                mRet = SndCommand(stNo, 40031, 2, sendWord)
                If (mRet = False) Then
                    Return SndData
                End If
            End If

            ' Walks m_sendminAdress to m_maxAdress and packs consecutive addresses found in
            ' m_AdressHashtable into one frame starting at mWordAdress. A frame is sent when a
            ' gap, an F13 address, 40908 or the count limit is reached, or the range ends. For
            ' entries at 40001 to 40003 and 40005, that gives one 3-word frame at 40001 and one
            ' 1-word frame at 40005.
            Dim mSendCount As Long
            Dim mSendAdress As Long
            Dim mWordAdress As UShort
            Dim Res As Boolean = True
            mSendCount = 0
            mSendAdress = m_sendminAdress
            Do While mSendAdress <= m_maxAdress
                ' An F13 address is skipped once the frame before it is sent, so that the
                ' addresses after it start a frame of their own.
                If (IsF13Address(mSendAdress) = True And mSendCount = 0) Then
                    mSendAdress = mSendAdress + 1
                    Continue Do
                End If
                ' 40908 and F13 addresses never join a frame; 40908 is written on its own after
                ' the loop.
                If (Not (m_AdressHashtable.Item(mSendAdress) Is Nothing) And mSendCount < RECVSENDWORD_MAX And mSendAdress <> 40908 And Not IsF13Address(mSendAdress)) Then
                    If (mSendCount = 0) Then
                        mSendCount = 1
                        mWordAdress = mSendAdress
                    Else
                        mSendCount = mSendCount + 1
                    End If
                    ' A grid value outside the UShort range throws on the assignment below. The
                    ' Catch then leaves the result False.
                    Call GetGridValueByAdress(mSendAdress, mGridValue)
                    sendWord(mSendCount - 1) = mGridValue
                    mSendAdress = mSendAdress + 1
                    ' Reaching the last address falls through so the final frame is sent without
                    ' another pass.
                    If mSendAdress <= m_maxAdress Then
                        Continue Do
                    End If
                End If
                ' When a run ends on a gap, mSendAdress is not advanced before sending, so that
                ' address is examined again with a fresh count.
                If (mSendCount <= 0) Then
                    mSendAdress = mSendAdress + 1
                    Continue Do
                End If
                ' The progress bar receives the address just past the frame being sent.
                If (pBool = True) Then
                    Call SetProgressBar(mSendAdress, 1)
                End If

                ' Init clears the previous frame before the write-multiple frame is built from the
                ' station, start address, count and buffer.
                Call m_sendMBC.Init()
                Call m_sendMBC.createFunctionCode10(CUShort(stNo), mWordAdress, CUShort(mSendCount), sendWord)
                mRet = RcvSendRetry(2)

                ' A failed frame ends the loop, but the 40908 and LED DP restores below still run,
                ' and Res keeps the result False.
                If (mRet = False) Then
                    Res = False
                    Exit Do
                End If
                mSendCount = 0
            Loop

            'Change PXG/PXR mode
            If (Not m_PXRMode) Then
                ' PXG mode writes the grid's own 40908 value; PXR mode writes back the state read
                ' at the start. A value of 1 is skipped because the busy value written earlier
                ' already stands.
                Call GetGridValueByAdress(40908, sendWord(0))
            Else
                sendWord(0) = CtrlState
            End If
            If (sendWord(0) <> 1) Then
                mRet = SndCommand(stNo, 40908, 1, sendWord)
                If (mRet = False) Then
                    Return SndData
                End If
            End If
            ' The original LED DP value is written back. A failure here only marks the result
            ' False, so Finally still runs normally.
            If (LedDpState <> 0) Then
                sendWord(0) = LedDpState
                mRet = SndCommand(stNo, 40900, 1, sendWord)
                If (mRet = False) Then
                    Res = False
                End If
            End If
            SndData = Res
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        Finally
            If (m_AccessMode = ModeOptionForm.AccessType.NotModeSwitching) Then
                If (bkPXRFlag.HasValue = True) Then
                    ' Runs even after an exception; a failed restore makes the result False.
                    SndData = SetPXRFlag(stNo, bkPXRFlag) AndAlso SndData
                End If
            End If

        End Try
    End Function
    ''' <summary>
    ''' Sends one write-multiple frame of modCount words from sendWordData to address mAdress. It
    ''' returns True only when the port is open and RcvSendRetry succeeds, and a closed port also
    ''' shows a message.
    ''' </summary>
    Private Function SndCommand(ByVal stNo As Integer, ByVal mAdress As Long, ByVal modCount As Integer, ByVal sendWordData() As UShort) As Boolean
        SndCommand = False
        Try
            If (SerialPort1.IsOpen = False) Then
                Call MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), MsgLvl.err_fatal)
                Return SndCommand
            End If
            Call m_sendMBC.Init()
            Call m_sendMBC.createFunctionCode10(CUShort(stNo), CUShort(mAdress), CUShort(modCount), sendWordData)
            If (RcvSendRetry(2) = False) Then
                Return SndCommand
            End If
            SndCommand = True
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function
    ''' <summary>
    ''' Reads the word at 40114 from station 1 with function 3 and returns it through CtrlFROMState.
    ''' &amp;HFFFF stays in place when the exchange does not succeed, so callers can tell it was not
    ''' read. False comes back only for a closed port, a request not 8 bytes long, or an exception.
    ''' </summary>
    Private Function ReadFROMCtrlState(ByRef CtrlFROMState As UShort) As Boolean
        CtrlFROMState = &HFFFF
        ReadFROMCtrlState = True
        Try
            If (SerialPort1.IsOpen = False) Then
                Call MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), MsgLvl.err_fatal)
                ReadFROMCtrlState = False
                Return ReadFROMCtrlState
            End If
            Call m_sendMBC.Init()
            Call m_sendMBC.createFunctionCode03_04(3, 1, 40114, 1)
            If (m_sendMBC.sendBufferByte.Length <> 8) Then
                ReadFROMCtrlState = False
                Return ReadFROMCtrlState
            End If
            If (RcvSendRetry(1) = True) Then
                ' ChangeAdress maps the register address to the position ReadWordData reads from
                ' in the response.
                CtrlFROMState = m_sendMBC.ReadWordData(ChangeAdress(40114))
            End If
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            ReadFROMCtrlState = False
        End Try
    End Function
    ''' <summary>
    ''' Writes ctrlValue as a single word to 40114 on station 1. False is returned only when the
    ''' port is closed or an exception is raised.
    ''' </summary>
    Private Function SendFROMCtrlState(ByVal ctrlValue As UShort) As Boolean
        Dim sendWordData(0) As UShort
        SendFROMCtrlState = True
        Try
            If (SerialPort1.IsOpen = False) Then
                Call MessageOutPut(GetXMLMessage("SerialPortConnectMessage"), MsgLvl.err_fatal)
                SendFROMCtrlState = False
                Return SendFROMCtrlState
            End If
            Call m_sendMBC.Init()
            sendWordData(0) = ctrlValue
            Call m_sendMBC.createFunctionCode10(1, 40114, 1, sendWordData)
            Call RcvSendRetry(2)
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
            SendFROMCtrlState = False
        End Try
    End Function
    ''' <summary>
    ''' Raises SendFlag while polling until the output buffer drains, for at most 400 Sleep(1)
    ''' rounds. It returns False when bytes are still pending after the last round, and an exception
    ''' also yields the default False.
    ''' </summary>
    Private Function SndWait() As Boolean
        Try
            Dim Count As Integer = 0
            SendFlag = True
            ' With more than one message pending, Timer1_Tick is run directly so messages are
            ' handled while this method is waiting.
            If MessageOutNum > 1 Then
                Call Timer1_Tick(Nothing, Nothing)
            End If
            Do While (Count < 400 And SerialPort1.BytesToWrite > 0)
                Call Sleep(1)
                Count += 1
            Loop
            SendFlag = False
            If (Count = 400) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function
    ''' <summary>
    ''' Raises RecvFlag while polling for incoming data, for at most 400 Sleep(1) rounds. It returns
    ''' True as soon as any byte is available, not when a whole response has arrived.
    ''' </summary>
    Private Function RcvWait() As Boolean
        Dim Count As Integer = 0
        Try
            RecvFlag = True
            If MessageOutNum > 1 Then
                Call Timer1_Tick(Nothing, Nothing)
            End If
            Do While (Count < 400 And SerialPort1.BytesToRead <= 0)
                Call Sleep(1)
                Count += 1
            Loop
            RecvFlag = False
            If (Count >= 400) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageOutPut(ex.Message, MsgLvl.err_fatal)
        End Try
    End Function
End Class
