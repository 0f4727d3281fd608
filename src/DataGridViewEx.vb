Imports System.Reflection

''' <summary>
''' The parameter grid of mainForm. The form sets it up and attaches its handlers itself. Under
''' Mono the grid also keeps what the form's handlers read from the grid of .NET Framework: the
''' row font, and the dirty state of the current cell, which Mono never sets.
''' </summary>
Public Class DataGridViewEx
    Inherits DataGridView

    Private Shared ReadOnly m_Mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    Private Shared ReadOnly m_DirtyField As FieldInfo = GetType(DataGridView).GetField("isCurrentCellDirty", BindingFlags.NonPublic Or BindingFlags.Instance)
    ''' <summary>The current cell was changed since its edit began.</summary>
    Private m_Dirty As Boolean
    ''' <summary>The next CellValidating is the one of a dirty cell.</summary>
    Private m_ValidateDirty As Boolean

    ''' <summary>
    ''' New rows take the grid's font and text colour into their style: Mono leaves a row's
    ''' inherited style without them otherwise, and RowPostPaint draws the row numbers with it.
    ''' </summary>
    Public Sub New()
        RowTemplate.DefaultCellStyle.ForeColor = DefaultCellStyle.ForeColor
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        RowTemplate.DefaultCellStyle.Font = Font
    End Sub

    ''' <summary>Marks the current cell changed and raises CurrentCellDirtyStateChanged.</summary>
    Private Sub MarkDirty()
        If Not m_Mono OrElse m_Dirty Then Return
        m_Dirty = True
        m_DirtyField.SetValue(Me, True)
        OnCurrentCellDirtyStateChanged(EventArgs.Empty)
        m_DirtyField.SetValue(Me, False)
    End Sub

    Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
        MyBase.OnEditingControlShowing(e)
        m_Dirty = False
        RemoveHandler e.Control.TextChanged, AddressOf EditingControl_TextChanged
        AddHandler e.Control.TextChanged, AddressOf EditingControl_TextChanged
        Dim combo As ComboBox = TryCast(e.Control, ComboBox)
        If combo IsNot Nothing Then
            RemoveHandler combo.SelectedIndexChanged, AddressOf EditingControl_TextChanged
            AddHandler combo.SelectedIndexChanged, AddressOf EditingControl_TextChanged
        End If
    End Sub

    Private Sub EditingControl_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If IsCurrentCellInEditMode Then MarkDirty()
    End Sub

    ''' <summary>A check box changes on a click, without an editing control.</summary>
    Protected Overrides Sub OnCellContentClick(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellContentClick(e)
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso TypeOf Rows(e.RowIndex).Cells(e.ColumnIndex) Is DataGridViewCheckBoxCell Then
            MarkDirty()
        End If
    End Sub

    ''' <summary>A committed or ended edit leaves the cell clean.</summary>
    Protected Overrides Sub OnCellValidated(ByVal e As DataGridViewCellEventArgs)
        m_Dirty = False
        MyBase.OnCellValidated(e)
    End Sub

    Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
        m_Dirty = False
        MyBase.OnCellEndEdit(e)
    End Sub

    ''' <summary>
    ''' Handlers see the cell dirty only in the validation of a changed cell; one started inside
    ''' it, by a handler's own EndEdit, sees the cell already clean.
    ''' </summary>
    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        If Not m_Mono Then
            MyBase.OnCellValidating(e)
            Return
        End If
        m_DirtyField.SetValue(Me, m_ValidateDirty)
        m_ValidateDirty = False
        MyBase.OnCellValidating(e)
        m_DirtyField.SetValue(Me, False)
    End Sub

    ''' <summary>
    ''' Mono commits an edited cell before the handlers could refuse it: on Enter and on a mouse
    ''' press, when the current cell moves, and when the grid is left. A changed cell is validated
    ''' here first; a refused one stays current.
    ''' </summary>
    Private Function ValidateDirtyCell() As Boolean
        If Not (m_Mono AndAlso m_Dirty AndAlso IsCurrentCellInEditMode) Then Return True
        Dim e As DataGridViewCellValidatingEventArgs = CType(Activator.CreateInstance(GetType(DataGridViewCellValidatingEventArgs), _
            BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, _
            New Object() {CurrentCellAddress.X, CurrentCellAddress.Y, CurrentCell.EditedFormattedValue}, Nothing), DataGridViewCellValidatingEventArgs)
        m_ValidateDirty = True
        OnCellValidating(e)
        m_Dirty = False
        Return Not e.Cancel
    End Function

    Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
        If (columnIndex <> CurrentCellAddress.X OrElse rowIndex <> CurrentCellAddress.Y) AndAlso Not ValidateDirtyCell() Then Return False
        Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        If ValidateDirtyCell() Then MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        ValidateDirtyCell()
        MyBase.OnLeave(e)
    End Sub
End Class
