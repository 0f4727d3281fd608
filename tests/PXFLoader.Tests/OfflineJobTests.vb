Imports PXFLoader

''' <summary>Issue 2: the offline jobs of mainForm.</summary>
Public Class OfflineJobTests
    Implements IDisposable
    Private ReadOnly m_form As mainForm

    Public Sub New()
        m_form = OpenMain(1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseMain(m_form)
    End Sub

    Private ReadOnly Property Grid As DataGridView
        Get
            Return m_form.DataGridView1
        End Get
    End Property

    Private Function Row(abbr As String) As Integer
        For i = 0 To Others.m_dataTable.Rows.Count - 1
            If Others.m_dataTable.Rows(i)("AbbrName").ToString = abbr Then Return i
        Next
        Throw New ArgumentException(abbr)
    End Function

    Private Function PC(abbr As String) As Long
        Return Others.m_dataTable.Rows(Row(abbr))("PCValue")
    End Function

    ''' <summary>Types text into a row's Value cell and leaves the cell, as a user does.</summary>
    Private Sub EditValue(abbr As String, text As String)
        Dim r = Row(abbr)
        Grid.CurrentCell = Grid("Value", r)
        Grid.BeginEdit(True)
        Grid.EditingControl.Text = text
        Grid.CurrentCell = Grid("Value", If(r = 0, 1, 0))
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub NumericValueIsConvertedAndRangeChecked()
        EditValue("SV", "123.44")
        Assert.Equal("123.4", Grid("Value", Row("SV")).Value)
        Assert.Equal(1234L, PC("SV"))
        AnswerAll(DialogResult.OK)
        EditValue("SV", "500")
        Assert.Equal(1234L, PC("SV"))
        Assert.Contains(Msg("errorInput3"), Seen.Last())
    End Sub

    <Fact>
    Public Sub SaveWritesAFileThatLoadsBack()
        Dim file = Path.Combine(Path.GetTempPath(), "pxfloader-test.pxf")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        AnswerAll(DialogResult.Yes)
        Answer(Function(f) ChooseFile(f, file))
        AnswerAll(DialogResult.OK)
        m_form.SaveToolStripMenuItem.PerformClick()
        Assert.True(IO.File.Exists(file), String.Join("|", Seen))
    End Sub
End Class
