''' <summary>
''' Opened by a "btn,N" Value cell: lists list N of ComboboxGroup.XML (the cell's Tag). The chosen
''' code becomes the row's PCValue in m_dataTable and its text the cell's text.
''' </summary>
Public Class ComboboxSelectForm

    Private m_buttonCell As DataGridViewButtonCell
    Private m_rowIndex As Integer
    ' Codes of the listed items, by list index.
    Private m_codes As New List(Of Long)

    Public Sub New(ByVal buttonCell As DataGridViewButtonCell, ByVal rowIndex As Integer)
        InitializeComponent()
        m_buttonCell = buttonCell
        m_rowIndex = rowIndex
    End Sub

    Private Sub ComboboxSelectForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrToolTip As String = ""
        Dim elem As Xml.XmlElement
        Dim pcValue As Long = ChgDBItemToLong(m_dataTable.Rows(m_rowIndex).Item("PCValue"))

        Me.Font = m_newFont
        Me.Icon = My.Resources.PXFLoader
        Me.Text = ChgDBItemToString(m_dataTable.Rows(m_rowIndex).Item("AbbrName")) & " " & ChgDBItemToString(m_dataTable.Rows(m_rowIndex).Item("Name"))
        ButtonOK.Text = GetXMLItem("DialogOK", StrToolTip)
        ButtonCancel.Text = GetXMLItem("DialogCancel", StrToolTip)

        For Each node As Xml.XmlNode In xmlComboboxDoc.SelectNodes("//group[@no='" & CInt(m_buttonCell.Tag) & "']/item")
            elem = CType(node, Xml.XmlElement)
            m_codes.Add(CLng(elem.GetAttribute("value")))
            ListBoxItem.Items.Add(elem.GetAttribute("text"))
        Next
        ListBoxItem.SelectedIndex = m_codes.IndexOf(pcValue)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click, ListBoxItem.DoubleClick
        If ListBoxItem.SelectedIndex < 0 Then Exit Sub
        m_dataTable.Rows(m_rowIndex).Item("PCValue") = m_codes(ListBoxItem.SelectedIndex)
        m_buttonCell.Value = ListBoxItem.SelectedItem
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
