<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultiStation
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListViewStation = New System.Windows.Forms.ListView
        Me.ColumnHeaderStation = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeaderResult = New System.Windows.Forms.ColumnHeader
        Me.ButtonDownLoad = New System.Windows.Forms.Button
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ListViewStation
        '
        Me.ListViewStation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewStation.CheckBoxes = True
        Me.ListViewStation.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderStation, Me.ColumnHeaderResult})
        Me.ListViewStation.FullRowSelect = True
        Me.ListViewStation.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewStation.HideSelection = False
        Me.ListViewStation.Location = New System.Drawing.Point(12, 12)
        Me.ListViewStation.MultiSelect = False
        Me.ListViewStation.Name = "ListViewStation"
        Me.ListViewStation.Size = New System.Drawing.Size(440, 330)
        Me.ListViewStation.TabIndex = 0
        Me.ListViewStation.UseCompatibleStateImageBehavior = False
        Me.ListViewStation.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderStation
        '
        Me.ColumnHeaderStation.Width = 100
        '
        'ColumnHeaderResult
        '
        Me.ColumnHeaderResult.Width = 316
        '
        'ButtonDownLoad
        '
        Me.ButtonDownLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDownLoad.Location = New System.Drawing.Point(252, 352)
        Me.ButtonDownLoad.Name = "ButtonDownLoad"
        Me.ButtonDownLoad.Size = New System.Drawing.Size(95, 28)
        Me.ButtonDownLoad.TabIndex = 1
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Location = New System.Drawing.Point(357, 352)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(95, 28)
        Me.ButtonClose.TabIndex = 2
        '
        'MultiStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(464, 392)
        Me.Controls.Add(Me.ListViewStation)
        Me.Controls.Add(Me.ButtonDownLoad)
        Me.Controls.Add(Me.ButtonClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(320, 240)
        Me.Name = "MultiStation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewStation As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderStation As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButtonDownLoad As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
