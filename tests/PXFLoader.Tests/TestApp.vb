Imports System.Reflection

''' <summary>
''' Starts the program's own start-up code once, opens mainForm as ModeSelectForm does, calls the
''' form's members by name and answers the modal boxes the program shows.
''' </summary>
Public Module TestApp
    Private m_started As Boolean
    Private ReadOnly m_dialogs As New Queue(Of Func(Of Form, Boolean))
    Private WithEvents m_timer As Timer
    Private m_tries As Integer
    ''' <summary>Texts of the boxes answered so far.</summary>
    Public ReadOnly Seen As New List(Of String)

    Public ReadOnly Property Dir As String
        Get
            Return Path.GetDirectoryName(GetType(PXFLoader.mainForm).Assembly.Location)
        End Get
    End Property

    ''' <summary>Runs MyApplication's Startup: language files, message table, version text.</summary>
    Public Sub Start(Optional language As String = "English")
        Environment.CurrentDirectory = Dir
        If m_started Then Return
        m_started = True
        Dim appType = GetType(PXFLoader.mainForm).Assembly.GetType("PXFLoader.My.MyApplication")
        Dim app = Activator.CreateInstance(appType, True)
        appType.GetMethod("MyApplication_Startup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, New Object() {Nothing, Nothing})
        m_timer = New Timer With {.Interval = 100}
        m_timer.Start()
    End Sub

    ''' <summary>Opens mainForm as ModeSelectForm's buttons do (1 PXF offline, 0 PXR offline).</summary>
    Public Function OpenMain(Optional modeSelect As Integer = 1) As PXFLoader.mainForm
        Start()
        Dim modeForm As New PXFLoader.ModeSelectForm
        modeForm.Show()
        Dim button As String = If(modeSelect = 1, "ButtonPXF", If(modeSelect = 0, "ButtonPXR", "ButtonRead"))
        CType(modeForm.Controls(button), Button).PerformClick()
        Dim frm = Application.OpenForms.OfType(Of PXFLoader.mainForm)().Last()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Closes a mainForm without its Exit question.</summary>
    Public Sub CloseMain(frm As Form)
        Answer(Function(f) Press(f, DialogResult.Yes))
        frm.Close()
        frm.Dispose()
        m_dialogs.Clear()
    End Sub

    Public Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Dim m = target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Try
            Return m.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>Queues a handler for the next modal box; it returns True once it has closed it.</summary>
    Public Sub Answer(handler As Func(Of Form, Boolean))
        m_dialogs.Enqueue(handler)
    End Sub

    ''' <summary>Answers the next n boxes with the same button.</summary>
    Public Sub AnswerAll(result As DialogResult, Optional n As Integer = 1)
        For i = 1 To n
            Answer(Function(f) Press(f, result))
        Next
    End Sub

    Public Function Press(f As Form, result As DialogResult) As Boolean
        Seen.Add(BoxText(f))
        f.DialogResult = result
        Return True
    End Function

    ''' <summary>The message of a box: its labels' text, or the text Mono's message box paints.</summary>
    Public Function BoxText(f As Form) As String
        Dim texts As New List(Of String) From {f.Text}
        For Each fi In f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
            If fi.FieldType Is GetType(String) Then texts.Add(CStr(fi.GetValue(f)))
        Next
        For Each c As Control In f.Controls
            texts.Add(c.Text)
        Next
        Return String.Join(vbLf, texts.Where(Function(t) Not String.IsNullOrEmpty(t)))
    End Function

    Private Sub m_timer_Tick(sender As Object, e As EventArgs) Handles m_timer.Tick
        Dim box = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If box Is Nothing Then Return
        ' A box nobody asked for is closed too, so that a test fails instead of hanging.
        If m_dialogs.Count = 0 OrElse m_tries > 50 Then
            ' A handler that cannot answer this box within 5 seconds is dropped.
            If m_dialogs.Count > 0 Then m_dialogs.Dequeue()
            Press(box, DialogResult.Cancel)
            m_tries = 0
        ElseIf m_dialogs.Peek()(box) Then
            m_dialogs.Dequeue()
            m_tries = 0
        Else
            m_tries += 1
        End If
    End Sub

    ''' <summary>The message of the program's text table.</summary>
    Public Function Msg(name As String) As String
        Return PXFLoader.GetXMLMessage(name)
    End Function
End Module

Public Module Dialogs
    Public Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d In AllControls(c)
                Yield d
            Next
        Next
    End Function

    ''' <summary>Answers the next InputBox: types the text and presses OK.</summary>
    Public Sub AnswerInput(text As String)
        Answer(Function(f)
                   Dim box = f.Controls.OfType(Of TextBox)().FirstOrDefault
                   If box Is Nothing Then Return False
                   box.Text = text
                   Return Press(f, DialogResult.OK)
               End Function)
    End Sub

    ''' <summary>Answers a file dialog: types the file name and presses its Open or Save button.</summary>
    Public Function ChooseFile(f As Form, fileName As String) As Boolean
        Dim box = AllControls(f).OfType(Of ComboBox)().LastOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
        Dim ok = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open" OrElse b.Text.Replace("&", "") = "Save")
        If box Is Nothing OrElse ok Is Nothing Then Return False
        box.Text = fileName
        ok.PerformClick()
        Return True
    End Function
End Module

Public Module GridData
    Public Function RowOf(abbr As String) As Integer
        For i = 0 To PXFLoader.Others.m_dataTable.Rows.Count - 1
            If PXFLoader.Others.m_dataTable.Rows(i)("AbbrName").ToString = abbr Then Return i
        Next
        Throw New ArgumentException(abbr)
    End Function

    ''' <summary>
    ''' Types text into a row's Value cell (a combo's item text) and leaves the cell as a user does:
    ''' by a click on the row's Abbr. cell, or on another control (leaveTo).
    ''' </summary>
    Public Sub EditValue(grid As DataGridView, abbr As String, text As String, Optional leaveTo As Control = Nothing)
        Dim r = RowOf(abbr)
        grid.Rows(r).Visible = True
        grid.Focus()
        grid.CurrentCell = grid("Value", r)
        grid.BeginEdit(True)
        If TypeOf grid.EditingControl Is ComboBox Then
            CType(grid.EditingControl, ComboBox).SelectedItem = text
        Else
            grid.EditingControl.Text = text
        End If
        If leaveTo Is Nothing Then ClickCell(grid, "AbbrName", r) Else leaveTo.Focus()
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks a cell through the grid's own mouse handling.</summary>
    Public Sub ClickCell(grid As DataGridView, column As String, row As Integer)
        Dim rect = grid.GetCellDisplayRectangle(grid.Columns(column).Index, row, False)
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, rect.X + rect.Width \ 2, rect.Y + rect.Height \ 2, 0)
        CallPrivate(grid, "OnMouseDown", click)
        CallPrivate(grid, "OnMouseUp", click)
        CallPrivate(grid, "OnMouseClick", click)
    End Sub

    Public Function PC(abbr As String) As Long
        Return PXFLoader.Others.m_dataTable.Rows(RowOf(abbr))("PCValue")
    End Function
End Module
