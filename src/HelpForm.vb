''' <summary>
''' Help > Version: the program's name and version.
''' </summary>
Public Class HelpForm

    Private Sub HelpForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Me.Font = m_newFont
        Me.Icon = My.Resources.PXFLoader
        Me.Text = GetXMLItem("HelpToolStripMenuItem2", StrToolTip)
        ' The version is shown as the main window's title shows it: the file version less its
        ' last two characters.
        Dim FVI As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim Ver As String = FVI.FileVersion
        LabelName.Text = GetXMLMessage("FormTitle")
        LabelVersion.Text = "Ver:" & Ver.Substring(0, Ver.Length - 2)
        ButtonOK.Text = GetXMLItem("DialogOK", StrToolTip)
    End Sub
End Class
