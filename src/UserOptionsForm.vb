''' <summary>
''' Options > Language And Font: the language folder, the display font and the print font. They
''' are saved in My.Settings (Language, Font, prtFont) and take effect at the next start.
''' </summary>
Public Class UserOptionsForm

    Private m_selFont As Font
    Private m_selPrtFont As Font

    Private Sub UserOptionsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Me.Font = m_newFont
        Me.Icon = My.Resources.PXFLoader
        Me.Text = GetXMLItem("ToolStripMenuItemLanguage", StrToolTip)
        LabelLanguage.Text = GetXMLItem("UserOptionsLanguage", StrToolTip)
        LabelFont.Text = GetXMLItem("UserOptionsFont", StrToolTip)
        LabelPrtFont.Text = GetXMLItem("UserOptionsPrtFont", StrToolTip)
        ButtonOK.Text = GetXMLItem("DialogOK", StrToolTip)
        ButtonCancel.Text = GetXMLItem("DialogCancel", StrToolTip)

        ' A language is a folder in the current directory that holds Messages.XML, the way the
        ' start-up finds it.
        For Each strDir As String In System.IO.Directory.GetDirectories(System.IO.Directory.GetCurrentDirectory)
            If System.IO.File.Exists(System.IO.Path.Combine(strDir, "Messages.XML")) Then
                cmbLanguage.Items.Add(System.IO.Path.GetFileName(strDir))
            End If
        Next
        cmbLanguage.SelectedItem = My.Settings.Language
        ' When the saved language is not one of the folders found, setting SelectedItem leaves
        ' SelectedIndex at -1, so the language in use is tried next. If neither is listed, nothing
        ' is selected and OK keeps the saved language.
        If cmbLanguage.SelectedIndex < 0 Then
            cmbLanguage.SelectedItem = m_Language
        End If

        ' The chosen fonts are held here until OK writes them to My.Settings, so Cancel leaves the
        ' settings unchanged.
        m_selFont = My.Settings.Font
        m_selPrtFont = My.Settings.prtFont
        TextBoxFont.Text = FontText(m_selFont)
        TextBoxPrtFont.Text = FontText(m_selPrtFont)
    End Sub

    Private Function FontText(ByVal f As Font) As String
        ' Produces the name and point size, so a 9-point Arial shows as "Arial, 9pt".
        Return f.Name & ", " & f.SizeInPoints.ToString & "pt"
    End Function

    Private Sub ButtonFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFont.Click
        ' FontDialog1 is shared by both font buttons, so it is loaded with this field's font
        ' first. Otherwise it would open on whichever font was picked last.
        FontDialog1.Font = m_selFont
        If FontDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            m_selFont = FontDialog1.Font
            TextBoxFont.Text = FontText(m_selFont)
        End If
    End Sub

    Private Sub ButtonPrtFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPrtFont.Click
        FontDialog1.Font = m_selPrtFont
        If FontDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            m_selPrtFont = FontDialog1.Font
            TextBoxPrtFont.Text = FontText(m_selPrtFont)
        End If
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Only the language depends on a selection. Both fonts are always written, even if they
        ' were not changed.
        If cmbLanguage.SelectedIndex >= 0 Then
            My.Settings.Language = CStr(cmbLanguage.SelectedItem)
        End If
        My.Settings.Font = m_selFont
        My.Settings.prtFont = m_selPrtFont
        MsgBox(GetXMLMessage("UserOptionsNextStart"), MsgBoxStyle.Information, Me.Text)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
