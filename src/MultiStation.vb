''' <summary>
''' Station > Multi Station: downloads the grid to each checked station through the owner's
''' Connect, CheckItem, CheckDo, VerSerial2 and SndData, and shows each station's result. A
''' station that fails does not stop the others.
''' </summary>
Public Class MultiStation

    ' Modbus RTU slave addresses.
    Private Const STATION_MIN As Integer = 1
    Private Const STATION_MAX As Integer = 247

    Private m_owner As mainForm

    Public Sub New(ByVal owner As mainForm)
        InitializeComponent()
        m_owner = owner
    End Sub

    Private Sub MultiStation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Me.Font = m_newFont
        Me.Icon = My.Resources.PXFLoader
        ' The title is the tool tip of the tool bar button ("Select the station ...").
        GetXMLItem("ToolStripButtonStationMulti", StrToolTip)
        Me.Text = StrToolTip
        ColumnHeaderStation.Text = GetXMLItem("MultiStationStation", StrToolTip)
        ColumnHeaderResult.Text = GetXMLItem("MultiStationResult", StrToolTip)
        ButtonDownLoad.Text = GetXMLItem("DownLoad", StrToolTip)
        ButtonClose.Text = GetXMLItem("DialogClose", StrToolTip)
        For i As Integer = STATION_MIN To STATION_MAX
            ListViewStation.Items.Add(i.ToString).SubItems.Add("")
        Next
    End Sub

    Private Sub ButtonDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        Dim items As New List(Of ListViewItem)
        Dim errorText As String
        Dim pass As Boolean
        Dim stNo As Integer
        Dim bkMessageOutNum As Integer = m_owner.MessageOutNum

        For Each item As ListViewItem In ListViewStation.Items
            item.SubItems(1).Text = ""
            If item.Checked Then
                items.Add(item)
            End If
        Next
        If items.Count = 0 Then
            MsgBox(GetXMLMessage("MultiStationNoStation"), MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        If MessageBox.Show(GetXMLMessage("DownLoadConfirmMessage"), Me.Text, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        ' The checks are the same for every station, so they run once, with their messages.
        If Not m_owner.CheckItem(1) Then Exit Sub
        If Not m_owner.CheckDo() Then Exit Sub

        ButtonDownLoad.Enabled = False
        ButtonClose.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Try
            If m_owner.Connect() = False Then Exit Sub

            ' Level 5 logs a communication error and puts it in the owner's status text without a
            ' message box, so one station's failure neither stops nor holds up the others.
            m_owner.MessageOutNum = 5
            For Each item As ListViewItem In items
                stNo = CInt(item.Text)
                errorText = ""
                m_owner.CommunicationResult.Text = ""
                item.SubItems(1).Text = GetXMLMessage("MultiStationBusy")
                item.EnsureVisible()
                ListViewStation.Refresh()

                pass = m_owner.VerSerial2(stNo, errorText)
                If pass Then
                    pass = m_owner.SndData(stNo, False)
                    If Not pass Then
                        errorText = m_owner.CommunicationResult.Text
                    End If
                End If

                If pass Then
                    item.SubItems(1).Text = GetXMLMessage("MultiStationOK")
                Else
                    item.SubItems(1).Text = GetXMLMessage("MultiStationNG") & " " & errorText
                End If
                ListViewStation.Refresh()
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            m_owner.MessageOutNum = bkMessageOutNum
            If m_owner.SerialPort1.IsOpen = True Then
                m_owner.SerialPort1.Close()
            End If
            Me.Cursor = Cursors.Default
            ButtonDownLoad.Enabled = True
            ButtonClose.Enabled = True
        End Try
    End Sub
End Class
