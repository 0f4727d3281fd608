''' <summary>
''' Options > Mode Switching (behind its password): how a transfer treats a controller whose
''' operating mode (PXF/PXR) differs from the loader's. The choice goes to m_AccessMode and to
''' My.Settings.AccessMode for the next start.
''' </summary>
Public Class ModeOptionForm

    Public Enum AccessType
        ''' <summary>SndData and RcvData switch the PXR flag for the transfer and restore it; VerSerial does not check the mode.</summary>
        NotModeSwitching = 0
        ''' <summary>VerSerial stops with an error when the mode differs.</summary>
        DoError = 1
        ''' <summary>VerSerial asks whether to switch the controller's mode (then resets it).</summary>
        DoAsk = 2
    End Enum

    Private Sub ModeOptionForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Me.Font = m_newFont
        Me.Icon = My.Resources.PXFLoader
        Me.Text = GetXMLItem("ToolStripMenuItemModeOption", StrToolTip)
        GroupBoxAccess.Text = GetXMLItem("ModeOptionGroup", StrToolTip)
        RadioNotModeSwitching.Text = GetXMLItem("ModeOptionNotModeSwitching", StrToolTip)
        RadioDoError.Text = GetXMLItem("ModeOptionDoError", StrToolTip)
        RadioDoAsk.Text = GetXMLItem("ModeOptionDoAsk", StrToolTip)
        ButtonOK.Text = GetXMLItem("DialogOK", StrToolTip)
        ButtonCancel.Text = GetXMLItem("DialogCancel", StrToolTip)
        Select Case m_AccessMode
            Case AccessType.DoError
                RadioDoError.Checked = True
            Case AccessType.DoAsk
                RadioDoAsk.Checked = True
            Case Else
                RadioNotModeSwitching.Checked = True
        End Select
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Dim mode As AccessType = AccessType.NotModeSwitching
        If RadioDoError.Checked Then
            mode = AccessType.DoError
        ElseIf RadioDoAsk.Checked Then
            mode = AccessType.DoAsk
        End If
        m_AccessMode = mode
        My.Settings.AccessMode = CInt(mode)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
