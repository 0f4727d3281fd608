''' <summary>
''' The parameter grid of mainForm. The form sets it up and attaches its handlers itself.
''' </summary>
Public Class DataGridViewEx
    Inherits DataGridView

    ''' <summary>
    ''' New rows take the grid's font into their style: Mono leaves a row's inherited style
    ''' without a font otherwise, and RowPostPaint draws the row numbers with it.
    ''' </summary>
    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        RowTemplate.DefaultCellStyle.Font = Font
    End Sub
End Class
