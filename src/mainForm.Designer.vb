Partial Class mainForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mainForm))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PXRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PXGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CommunicationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBaudRate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBR9600 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBR19200 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBR38400 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBR115k = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemParity = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemPTNone = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemPTEven = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemPTOdd = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemCommSet = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemMode = New System.Windows.Forms.ToolStripMenuItem
        Me.StationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemStationSingle = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemStationMulti = New System.Windows.Forms.ToolStripMenuItem
        Me.OperationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UpLoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DownLoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemView = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemAllList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemUAndEList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemUpdateList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemErrorList = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemCompare = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemComparePXF = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemCList = New System.Windows.Forms.ToolStripMenuItem
        Me.ReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemReportOut = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemLanguage = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemModeOption = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.CommunicationResult = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.PILCToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SerNoToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStripUpdateLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStripUpdate = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStripErrorLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.StatusStripError = New System.Windows.Forms.ToolStripStatusLabel
        Me.saveCSVFiledlg = New System.Windows.Forms.SaveFileDialog
        Me.openCSVFiledlg = New System.Windows.Forms.OpenFileDialog
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.DataGridView1 = New PXFLoader.DataGridViewEx
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.CSVLoad = New System.Windows.Forms.ToolStripButton
        Me.CSVSave = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.UpLoad = New System.Windows.Forms.ToolStripButton
        Me.DownLoad = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonStationSingle = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonStationMulti = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonUpdateList = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.Report = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.cmbPortName = New System.Windows.Forms.ToolStripComboBox
        Me.CommuatioPortToolStripLabel = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonCommSet = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLimit_H = New System.Windows.Forms.ToolStripButton
        Me.SendToolStripStatusLabel = New System.Windows.Forms.ToolStripLabel
        Me.ReciveToolStripStatusLabel = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripButtonLimt_L = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonMode = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripButton_Print = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton_Priview = New System.Windows.Forms.ToolStripButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.CommunicationToolStripMenuItem, Me.StationToolStripMenuItem, Me.OperationToolStripMenuItem, Me.ToolStripMenuItemView, Me.ToolStripMenuItemCompare, Me.ReportToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(6, 6, 0, 3)
        Me.MenuStrip1.Size = New System.Drawing.Size(1016, 28)
        Me.MenuStrip1.Stretch = False
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.TabStop = True
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadToolStripMenuItem, Me.SaveToolStripMenuItem, Me.PXRToolStripMenuItem, Me.PXGToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(39, 19)
        Me.FileToolStripMenuItem.Text = "&File"
        Me.FileToolStripMenuItem.ToolTipText = "File"
        '
        'LoadToolStripMenuItem
        '
        Me.LoadToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
        Me.LoadToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.LoadToolStripMenuItem.Text = "&Load"
        Me.LoadToolStripMenuItem.ToolTipText = "CSV Load"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        Me.SaveToolStripMenuItem.ToolTipText = "CSV Save"
        '
        'PXRToolStripMenuItem
        '
        Me.PXRToolStripMenuItem.Name = "PXRToolStripMenuItem"
        Me.PXRToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.PXRToolStripMenuItem.Text = "PX&R Import"
        '
        'PXGToolStripMenuItem
        '
        Me.PXGToolStripMenuItem.Name = "PXGToolStripMenuItem"
        Me.PXGToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.PXGToolStripMenuItem.Text = "PX&G Import"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'CommunicationToolStripMenuItem
        '
        Me.CommunicationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemBaudRate, Me.ToolStripMenuItemParity, Me.ToolStripMenuItemCommSet, Me.ToolStripMenuItemMode})
        Me.CommunicationToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.CommunicationToolStripMenuItem.Name = "CommunicationToolStripMenuItem"
        Me.CommunicationToolStripMenuItem.Size = New System.Drawing.Size(107, 19)
        Me.CommunicationToolStripMenuItem.Text = "&Communication"
        '
        'ToolStripMenuItemBaudRate
        '
        Me.ToolStripMenuItemBaudRate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemBR9600, Me.ToolStripMenuItemBR19200, Me.ToolStripMenuItemBR38400, Me.ToolStripMenuItemBR115k})
        Me.ToolStripMenuItemBaudRate.Name = "ToolStripMenuItemBaudRate"
        Me.ToolStripMenuItemBaudRate.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItemBaudRate.Text = "BaudRate"
        '
        'ToolStripMenuItemBR9600
        '
        Me.ToolStripMenuItemBR9600.Name = "ToolStripMenuItemBR9600"
        Me.ToolStripMenuItemBR9600.Size = New System.Drawing.Size(115, 22)
        Me.ToolStripMenuItemBR9600.Text = "9600"
        '
        'ToolStripMenuItemBR19200
        '
        Me.ToolStripMenuItemBR19200.Name = "ToolStripMenuItemBR19200"
        Me.ToolStripMenuItemBR19200.Size = New System.Drawing.Size(115, 22)
        Me.ToolStripMenuItemBR19200.Text = "19200"
        '
        'ToolStripMenuItemBR38400
        '
        Me.ToolStripMenuItemBR38400.Name = "ToolStripMenuItemBR38400"
        Me.ToolStripMenuItemBR38400.Size = New System.Drawing.Size(115, 22)
        Me.ToolStripMenuItemBR38400.Text = "38400"
        '
        'ToolStripMenuItemBR115k
        '
        Me.ToolStripMenuItemBR115k.Name = "ToolStripMenuItemBR115k"
        Me.ToolStripMenuItemBR115k.Size = New System.Drawing.Size(115, 22)
        Me.ToolStripMenuItemBR115k.Text = "115200"
        '
        'ToolStripMenuItemParity
        '
        Me.ToolStripMenuItemParity.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemPTNone, Me.ToolStripMenuItemPTEven, Me.ToolStripMenuItemPTOdd})
        Me.ToolStripMenuItemParity.Name = "ToolStripMenuItemParity"
        Me.ToolStripMenuItemParity.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItemParity.Text = "Parity"
        '
        'ToolStripMenuItemPTNone
        '
        Me.ToolStripMenuItemPTNone.Name = "ToolStripMenuItemPTNone"
        Me.ToolStripMenuItemPTNone.Size = New System.Drawing.Size(104, 22)
        Me.ToolStripMenuItemPTNone.Text = "None"
        '
        'ToolStripMenuItemPTEven
        '
        Me.ToolStripMenuItemPTEven.Name = "ToolStripMenuItemPTEven"
        Me.ToolStripMenuItemPTEven.Size = New System.Drawing.Size(104, 22)
        Me.ToolStripMenuItemPTEven.Text = "Even"
        '
        'ToolStripMenuItemPTOdd
        '
        Me.ToolStripMenuItemPTOdd.Name = "ToolStripMenuItemPTOdd"
        Me.ToolStripMenuItemPTOdd.Size = New System.Drawing.Size(104, 22)
        Me.ToolStripMenuItemPTOdd.Text = "Odd"
        '
        'ToolStripMenuItemCommSet
        '
        Me.ToolStripMenuItemCommSet.Name = "ToolStripMenuItemCommSet"
        Me.ToolStripMenuItemCommSet.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItemCommSet.Text = "Loader Communication"
        '
        'ToolStripMenuItemMode
        '
        Me.ToolStripMenuItemMode.Name = "ToolStripMenuItemMode"
        Me.ToolStripMenuItemMode.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItemMode.Text = "Switch Mode"
        '
        'StationToolStripMenuItem
        '
        Me.StationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemStationSingle, Me.ToolStripMenuItemStationMulti})
        Me.StationToolStripMenuItem.Name = "StationToolStripMenuItem"
        Me.StationToolStripMenuItem.Size = New System.Drawing.Size(57, 19)
        Me.StationToolStripMenuItem.Text = "&Station"
        '
        'ToolStripMenuItemStationSingle
        '
        Me.ToolStripMenuItemStationSingle.Name = "ToolStripMenuItemStationSingle"
        Me.ToolStripMenuItemStationSingle.Size = New System.Drawing.Size(150, 22)
        Me.ToolStripMenuItemStationSingle.Text = "S&ingle Station"
        '
        'ToolStripMenuItemStationMulti
        '
        Me.ToolStripMenuItemStationMulti.Name = "ToolStripMenuItemStationMulti"
        Me.ToolStripMenuItemStationMulti.Size = New System.Drawing.Size(150, 22)
        Me.ToolStripMenuItemStationMulti.Text = "&Multi Station "
        '
        'OperationToolStripMenuItem
        '
        Me.OperationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpLoadToolStripMenuItem, Me.DownLoadToolStripMenuItem})
        Me.OperationToolStripMenuItem.Name = "OperationToolStripMenuItem"
        Me.OperationToolStripMenuItem.Size = New System.Drawing.Size(73, 19)
        Me.OperationToolStripMenuItem.Text = "O&peration"
        '
        'UpLoadToolStripMenuItem
        '
        Me.UpLoadToolStripMenuItem.Name = "UpLoadToolStripMenuItem"
        Me.UpLoadToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.UpLoadToolStripMenuItem.Text = "&UpLoad"
        '
        'DownLoadToolStripMenuItem
        '
        Me.DownLoadToolStripMenuItem.Name = "DownLoadToolStripMenuItem"
        Me.DownLoadToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DownLoadToolStripMenuItem.Text = "&DownLoad"
        '
        'ToolStripMenuItemView
        '
        Me.ToolStripMenuItemView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAllList, Me.ToolStripMenuItemUAndEList, Me.ToolStripMenuItemUpdateList, Me.ToolStripMenuItemErrorList})
        Me.ToolStripMenuItemView.Name = "ToolStripMenuItemView"
        Me.ToolStripMenuItemView.Size = New System.Drawing.Size(45, 19)
        Me.ToolStripMenuItemView.Text = "&View"
        '
        'ToolStripMenuItemAllList
        '
        Me.ToolStripMenuItemAllList.Name = "ToolStripMenuItemAllList"
        Me.ToolStripMenuItemAllList.Size = New System.Drawing.Size(191, 22)
        Me.ToolStripMenuItemAllList.Text = "All Parameter List"
        '
        'ToolStripMenuItemUAndEList
        '
        Me.ToolStripMenuItemUAndEList.Name = "ToolStripMenuItemUAndEList"
        Me.ToolStripMenuItemUAndEList.Size = New System.Drawing.Size(191, 22)
        Me.ToolStripMenuItemUAndEList.Text = "Update and Error List"
        '
        'ToolStripMenuItemUpdateList
        '
        Me.ToolStripMenuItemUpdateList.Name = "ToolStripMenuItemUpdateList"
        Me.ToolStripMenuItemUpdateList.Size = New System.Drawing.Size(191, 22)
        Me.ToolStripMenuItemUpdateList.Text = "Update List"
        '
        'ToolStripMenuItemErrorList
        '
        Me.ToolStripMenuItemErrorList.Name = "ToolStripMenuItemErrorList"
        Me.ToolStripMenuItemErrorList.Size = New System.Drawing.Size(191, 22)
        Me.ToolStripMenuItemErrorList.Text = "Input Error List"
        '
        'ToolStripMenuItemCompare
        '
        Me.ToolStripMenuItemCompare.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemComparePXF, Me.ToolStripMenuItemCList})
        Me.ToolStripMenuItemCompare.Name = "ToolStripMenuItemCompare"
        Me.ToolStripMenuItemCompare.Size = New System.Drawing.Size(71, 19)
        Me.ToolStripMenuItemCompare.Text = "Co&mpare"
        '
        'ToolStripMenuItemComparePXF
        '
        Me.ToolStripMenuItemComparePXF.Name = "ToolStripMenuItemComparePXF"
        Me.ToolStripMenuItemComparePXF.Size = New System.Drawing.Size(164, 22)
        Me.ToolStripMenuItemComparePXF.Text = "Compare &to PXF"
        '
        'ToolStripMenuItemCList
        '
        Me.ToolStripMenuItemCList.Name = "ToolStripMenuItemCList"
        Me.ToolStripMenuItemCList.Size = New System.Drawing.Size(164, 22)
        Me.ToolStripMenuItemCList.Text = "Compare &List"
        '
        'ReportToolStripMenuItem
        '
        Me.ReportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemReportOut})
        Me.ReportToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ReportToolStripMenuItem.Name = "ReportToolStripMenuItem"
        Me.ReportToolStripMenuItem.Size = New System.Drawing.Size(56, 19)
        Me.ReportToolStripMenuItem.Text = "&Report"
        '
        'ToolStripMenuItemReportOut
        '
        Me.ToolStripMenuItemReportOut.Name = "ToolStripMenuItemReportOut"
        Me.ToolStripMenuItemReportOut.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemReportOut.Text = "ReportOut"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemLanguage, Me.ToolStripMenuItemModeOption})
        Me.OptionsToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(62, 19)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'ToolStripMenuItemLanguage
        '
        Me.ToolStripMenuItemLanguage.Name = "ToolStripMenuItemLanguage"
        Me.ToolStripMenuItemLanguage.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItemLanguage.Text = "Language And Font"
        '
        'ToolStripMenuItemModeOption
        '
        Me.ToolStripMenuItemModeOption.Name = "ToolStripMenuItemModeOption"
        Me.ToolStripMenuItemModeOption.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItemModeOption.Text = "Mode Switching"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.HelpToolStripMenuItem2})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(45, 19)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(143, 22)
        Me.HelpToolStripMenuItem1.Text = "ヘルプの表示"
        '
        'HelpToolStripMenuItem2
        '
        Me.HelpToolStripMenuItem2.Name = "HelpToolStripMenuItem2"
        Me.HelpToolStripMenuItem2.Size = New System.Drawing.Size(143, 22)
        Me.HelpToolStripMenuItem2.Text = "バージョン情報"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommunicationResult, Me.ToolStripProgressBar1, Me.ToolStripStatusLabel1, Me.PILCToolStripStatusLabel, Me.ToolStripStatusLabel2, Me.SerNoToolStripStatusLabel, Me.StatusStripUpdateLabel, Me.StatusStripUpdate, Me.StatusStripErrorLabel, Me.StatusStripError})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 673)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1016, 28)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'CommunicationResult
        '
        Me.CommunicationResult.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.CommunicationResult.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.CommunicationResult.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.CommunicationResult.Name = "CommunicationResult"
        Me.CommunicationResult.Size = New System.Drawing.Size(326, 23)
        Me.CommunicationResult.Spring = True
        Me.CommunicationResult.Text = "データを更新しました。"
        Me.CommunicationResult.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.MarqueeAnimationSpeed = 1
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(320, 22)
        Me.ToolStripProgressBar1.Step = 1
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(37, 23)
        Me.ToolStripStatusLabel1.Text = "PILC:"
        '
        'PILCToolStripStatusLabel
        '
        Me.PILCToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.PILCToolStripStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.PILCToolStripStatusLabel.Name = "PILCToolStripStatusLabel"
        Me.PILCToolStripStatusLabel.Size = New System.Drawing.Size(71, 23)
        Me.PILCToolStripStatusLabel.Text = "                    "
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(45, 23)
        Me.ToolStripStatusLabel2.Text = "SerNo:"
        '
        'SerNoToolStripStatusLabel
        '
        Me.SerNoToolStripStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SerNoToolStripStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenInner
        Me.SerNoToolStripStatusLabel.Name = "SerNoToolStripStatusLabel"
        Me.SerNoToolStripStatusLabel.Size = New System.Drawing.Size(71, 23)
        Me.SerNoToolStripStatusLabel.Text = "                    "
        '
        'StatusStripUpdateLabel
        '
        Me.StatusStripUpdateLabel.Name = "StatusStripUpdateLabel"
        Me.StatusStripUpdateLabel.Size = New System.Drawing.Size(50, 23)
        Me.StatusStripUpdateLabel.Text = "Update:"
        '
        'StatusStripUpdate
        '
        Me.StatusStripUpdate.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusStripUpdate.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusStripUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusStripUpdate.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.StatusStripUpdate.Name = "StatusStripUpdate"
        Me.StatusStripUpdate.Size = New System.Drawing.Size(20, 23)
        Me.StatusStripUpdate.Text = "   "
        '
        'StatusStripErrorLabel
        '
        Me.StatusStripErrorLabel.Name = "StatusStripErrorLabel"
        Me.StatusStripErrorLabel.Size = New System.Drawing.Size(37, 23)
        Me.StatusStripErrorLabel.Text = "Error:"
        '
        'StatusStripError
        '
        Me.StatusStripError.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.StatusStripError.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.StatusStripError.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusStripError.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.StatusStripError.Name = "StatusStripError"
        Me.StatusStripError.Size = New System.Drawing.Size(20, 23)
        Me.StatusStripError.Text = "   "
        '
        'SerialPort1
        '
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.ToolStrip1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(1016, 620)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 28)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(1016, 645)
        Me.ToolStripContainer1.TabIndex = 7
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 47)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Margin = New System.Windows.Forms.Padding(1)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.RichTextBox1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1016, 573)
        Me.SplitContainer1.SplitterDistance = 199
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 3
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.Color.White
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 489)
        Me.RichTextBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(812, 82)
        Me.RichTextBox1.TabIndex = 0
        Me.RichTextBox1.TabStop = False
        Me.RichTextBox1.Text = ""
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DataGridView1.EnableHeadersVisualStyles = False
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Wheat
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Blue
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.RowHeadersWidth = 42
        Me.DataGridView1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Wheat
        Me.DataGridView1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Blue
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(812, 568)
        Me.DataGridView1.StandardTab = True
        Me.DataGridView1.TabIndex = 5
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AllowDrop = True
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.GripMargin = New System.Windows.Forms.Padding(2, 2, 0, 0)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVLoad, Me.CSVSave, Me.ToolStripSeparator1, Me.UpLoad, Me.DownLoad, Me.ToolStripSeparator2, Me.ToolStripButtonStationSingle, Me.ToolStripButtonStationMulti, Me.ToolStripSeparator6, Me.ToolStripButtonUpdateList, Me.ToolStripSeparator10, Me.Report, Me.ToolStripSeparator3, Me.ToolStripLabel2, Me.cmbPortName, Me.CommuatioPortToolStripLabel, Me.ToolStripSeparator5, Me.ToolStripButtonCommSet, Me.ToolStripButtonLimit_H, Me.SendToolStripStatusLabel, Me.ReciveToolStripStatusLabel, Me.ToolStripButtonLimt_L, Me.ToolStripButtonMode})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 8)
        Me.ToolStrip1.Size = New System.Drawing.Size(1016, 47)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'CSVLoad
        '
        Me.CSVLoad.Image = CType(resources.GetObject("CSVLoad.Image"), System.Drawing.Image)
        Me.CSVLoad.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CSVLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CSVLoad.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.CSVLoad.Name = "CSVLoad"
        Me.CSVLoad.Size = New System.Drawing.Size(39, 35)
        Me.CSVLoad.Text = "Load"
        Me.CSVLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CSVLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'CSVSave
        '
        Me.CSVSave.Image = CType(resources.GetObject("CSVSave.Image"), System.Drawing.Image)
        Me.CSVSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.CSVSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CSVSave.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.CSVSave.Name = "CSVSave"
        Me.CSVSave.Size = New System.Drawing.Size(38, 35)
        Me.CSVSave.Text = "Save"
        Me.CSVSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CSVSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 35)
        '
        'UpLoad
        '
        Me.UpLoad.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.UpLoad.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.UpLoad.Image = Global.PXFLoader.My.Resources.Resources.DownLoad
        Me.UpLoad.ImageTransparentColor = System.Drawing.Color.White
        Me.UpLoad.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.UpLoad.Name = "UpLoad"
        Me.UpLoad.Size = New System.Drawing.Size(61, 35)
        Me.UpLoad.Text = "PXF->PC"
        Me.UpLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.UpLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'DownLoad
        '
        Me.DownLoad.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.DownLoad.Image = Global.PXFLoader.My.Resources.Resources.UpLoad
        Me.DownLoad.ImageTransparentColor = System.Drawing.Color.White
        Me.DownLoad.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.DownLoad.Name = "DownLoad"
        Me.DownLoad.Size = New System.Drawing.Size(61, 35)
        Me.DownLoad.Text = "PC->PXF"
        Me.DownLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DownLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 35)
        '
        'ToolStripButtonStationSingle
        '
        Me.ToolStripButtonStationSingle.Image = CType(resources.GetObject("ToolStripButtonStationSingle.Image"), System.Drawing.Image)
        Me.ToolStripButtonStationSingle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStationSingle.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripButtonStationSingle.Name = "ToolStripButtonStationSingle"
        Me.ToolStripButtonStationSingle.Size = New System.Drawing.Size(46, 35)
        Me.ToolStripButtonStationSingle.Text = "Single"
        Me.ToolStripButtonStationSingle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButtonStationSingle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonStationMulti
        '
        Me.ToolStripButtonStationMulti.Image = CType(resources.GetObject("ToolStripButtonStationMulti.Image"), System.Drawing.Image)
        Me.ToolStripButtonStationMulti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStationMulti.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripButtonStationMulti.Name = "ToolStripButtonStationMulti"
        Me.ToolStripButtonStationMulti.Size = New System.Drawing.Size(36, 35)
        Me.ToolStripButtonStationMulti.Text = "Multi"
        Me.ToolStripButtonStationMulti.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButtonStationMulti.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 35)
        '
        'ToolStripButtonUpdateList
        '
        Me.ToolStripButtonUpdateList.Image = CType(resources.GetObject("ToolStripButtonUpdateList.Image"), System.Drawing.Image)
        Me.ToolStripButtonUpdateList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUpdateList.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripButtonUpdateList.Name = "ToolStripButtonUpdateList"
        Me.ToolStripButtonUpdateList.Size = New System.Drawing.Size(74, 35)
        Me.ToolStripButtonUpdateList.Text = "Update List"
        Me.ToolStripButtonUpdateList.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButtonUpdateList.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 35)
        '
        'Report
        '
        Me.Report.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Report.Image = CType(resources.GetObject("Report.Image"), System.Drawing.Image)
        Me.Report.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Report.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Report.Name = "Report"
        Me.Report.Size = New System.Drawing.Size(48, 35)
        Me.Report.Text = "Report"
        Me.Report.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Report.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 35)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(10, 32)
        Me.ToolStripLabel2.Text = " "
        '
        'cmbPortName
        '
        Me.cmbPortName.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.cmbPortName.AutoSize = False
        Me.cmbPortName.AutoToolTip = True
        Me.cmbPortName.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.cmbPortName.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.cmbPortName.Name = "cmbPortName"
        Me.cmbPortName.Size = New System.Drawing.Size(100, 23)
        '
        'CommuatioPortToolStripLabel
        '
        Me.CommuatioPortToolStripLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.CommuatioPortToolStripLabel.Name = "CommuatioPortToolStripLabel"
        Me.CommuatioPortToolStripLabel.Size = New System.Drawing.Size(65, 32)
        Me.CommuatioPortToolStripLabel.Text = " 通信ポート:"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 35)
        '
        'ToolStripButtonCommSet
        '
        Me.ToolStripButtonCommSet.Image = Global.PXFLoader.My.Resources.Resources.comm
        Me.ToolStripButtonCommSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCommSet.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripButtonCommSet.Name = "ToolStripButtonCommSet"
        Me.ToolStripButtonCommSet.Size = New System.Drawing.Size(90, 35)
        Me.ToolStripButtonCommSet.Text = "Comm Setting"
        Me.ToolStripButtonCommSet.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButtonCommSet.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButtonLimit_H
        '
        Me.ToolStripButtonLimit_H.Image = CType(resources.GetObject("ToolStripButtonLimit_H.Image"), System.Drawing.Image)
        Me.ToolStripButtonLimit_H.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLimit_H.Name = "ToolStripButtonLimit_H"
        Me.ToolStripButtonLimit_H.Size = New System.Drawing.Size(54, 35)
        Me.ToolStripButtonLimit_H.Text = "Limit_H"
        Me.ToolStripButtonLimit_H.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonLimit_H.Visible = False
        '
        'SendToolStripStatusLabel
        '
        Me.SendToolStripStatusLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SendToolStripStatusLabel.Image = Global.PXFLoader.My.Resources.Resources.StateOff
        Me.SendToolStripStatusLabel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.SendToolStripStatusLabel.Name = "SendToolStripStatusLabel"
        Me.SendToolStripStatusLabel.Size = New System.Drawing.Size(74, 32)
        Me.SendToolStripStatusLabel.Text = "送信状態:"
        Me.SendToolStripStatusLabel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ReciveToolStripStatusLabel
        '
        Me.ReciveToolStripStatusLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ReciveToolStripStatusLabel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ReciveToolStripStatusLabel.Image = Global.PXFLoader.My.Resources.Resources.StateOff
        Me.ReciveToolStripStatusLabel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ReciveToolStripStatusLabel.Name = "ReciveToolStripStatusLabel"
        Me.ReciveToolStripStatusLabel.Size = New System.Drawing.Size(74, 32)
        Me.ReciveToolStripStatusLabel.Text = "受信状態:"
        Me.ReciveToolStripStatusLabel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolStripButtonLimt_L
        '
        Me.ToolStripButtonLimt_L.Image = CType(resources.GetObject("ToolStripButtonLimt_L.Image"), System.Drawing.Image)
        Me.ToolStripButtonLimt_L.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLimt_L.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripButtonLimt_L.Name = "ToolStripButtonLimt_L"
        Me.ToolStripButtonLimt_L.Size = New System.Drawing.Size(52, 35)
        Me.ToolStripButtonLimt_L.Text = "Limit_L"
        Me.ToolStripButtonLimt_L.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButtonLimt_L.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButtonLimt_L.Visible = False
        '
        'ToolStripButtonMode
        '
        Me.ToolStripButtonMode.Image = Global.PXFLoader.My.Resources.Resources.rmode
        Me.ToolStripButtonMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMode.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripButtonMode.Name = "ToolStripButtonMode"
        Me.ToolStripButtonMode.Size = New System.Drawing.Size(41, 35)
        Me.ToolStripButtonMode.Text = "Mode"
        Me.ToolStripButtonMode.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButtonMode.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(0, 22)
        '
        'ToolStripButton_Print
        '
        Me.ToolStripButton_Print.Image = CType(resources.GetObject("ToolStripButton_Print.Image"), System.Drawing.Image)
        Me.ToolStripButton_Print.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Print.Name = "ToolStripButton_Print"
        Me.ToolStripButton_Print.Size = New System.Drawing.Size(36, 35)
        Me.ToolStripButton_Print.Text = "Print"
        Me.ToolStripButton_Print.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButton_Print.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButton_Priview
        '
        Me.ToolStripButton_Priview.Image = CType(resources.GetObject("ToolStripButton_Priview.Image"), System.Drawing.Image)
        Me.ToolStripButton_Priview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton_Priview.Name = "ToolStripButton_Priview"
        Me.ToolStripButton_Priview.Size = New System.Drawing.Size(54, 35)
        Me.ToolStripButton_Priview.Text = "Preview"
        Me.ToolStripButton_Priview.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButton_Priview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'mainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(1016, 701)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "mainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "温度調節計パラメータ設定"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
