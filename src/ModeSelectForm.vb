''' <summary>
''' The start-up form. It chooses how mainForm starts: m_ModeSelect 1 opens PXF data offline,
''' 0 opens PXR data offline, 2 reads the controller (mainForm finds its mode, then uploads).
''' </summary>
Public Class ModeSelectForm

    Private Sub ModeSelectForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Me.Font = m_newFont
        Me.Icon = My.Resources.PXFLoader
        Me.Text = GetXMLMessage("FormTitle")
        ButtonPXF.Text = GetXMLItem("ModeSelectPXF", StrToolTip)
        ButtonPXR.Text = GetXMLItem("ModeSelectPXR", StrToolTip)
        ButtonRead.Text = GetXMLItem("ModeSelectRead", StrToolTip)
    End Sub

    Private Sub ButtonPXF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPXF.Click
        StartMainForm(1, False)
    End Sub

    Private Sub ButtonPXR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPXR.Click
        StartMainForm(0, True)
    End Sub

    Private Sub ButtonRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRead.Click
        StartMainForm(2, False)
    End Sub

    Private Sub StartMainForm(ByVal modeSelect As Integer, ByVal pxrMode As Boolean)
        m_ModeSelect = modeSelect
        m_PXRMode = pxrMode
        Dim frm As New mainForm
        frm.Show()
        Me.Close()
    End Sub
End Class
