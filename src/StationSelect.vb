''' <summary>
''' Station > Single Station: sets SelectStationItem, the station number every transfer uses.
''' Cancel, or OK with an empty entry, keeps the station as it is.
''' </summary>
Public Class StationSelect

    ' Modbus RTU slave addresses.
    Private Const STATION_MIN As Integer = 1
    Private Const STATION_MAX As Integer = 247

    Private Sub StationSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Me.Font = m_newFont
        Me.Icon = My.Resources.PXFLoader
        ' The title is the tool tip of the tool bar button ("Select the station ...").
        GetXMLItem("ToolStripButtonStationSingle", StrToolTip)
        Me.Text = StrToolTip
        LabelStation.Text = GetXMLItem("StationSelectLabel", StrToolTip)
        ButtonOK.Text = GetXMLItem("DialogOK", StrToolTip)
        ButtonCancel.Text = GetXMLItem("DialogCancel", StrToolTip)
        For i As Integer = STATION_MIN To STATION_MAX
            cmbStation.Items.Add(i.ToString)
        Next
        cmbStation.Text = SelectStationItem
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim strStation As String = Trim(cmbStation.Text)
        Dim stNo As Integer

        If Not strStation.Equals("") Then
            ' The transfers convert the station with CInt, so only a whole number in range is kept.
            If Integer.TryParse(strStation, stNo) = False OrElse stNo < STATION_MIN OrElse stNo > STATION_MAX Then
                MsgBox(GetXMLMessage("StationSelectError"), MsgBoxStyle.Critical, Me.Text)
                cmbStation.Focus()
                Exit Sub
            End If
            SelectStationItem = stNo.ToString
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
