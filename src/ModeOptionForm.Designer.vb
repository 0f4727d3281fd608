<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModeOptionForm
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
        Me.GroupBoxAccess = New System.Windows.Forms.GroupBox
        Me.RadioNotModeSwitching = New System.Windows.Forms.RadioButton
        Me.RadioDoError = New System.Windows.Forms.RadioButton
        Me.RadioDoAsk = New System.Windows.Forms.RadioButton
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupBoxAccess.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxAccess
        '
        Me.GroupBoxAccess.Controls.Add(Me.RadioNotModeSwitching)
        Me.GroupBoxAccess.Controls.Add(Me.RadioDoError)
        Me.GroupBoxAccess.Controls.Add(Me.RadioDoAsk)
        Me.GroupBoxAccess.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxAccess.Name = "GroupBoxAccess"
        Me.GroupBoxAccess.Size = New System.Drawing.Size(400, 120)
        Me.GroupBoxAccess.TabIndex = 0
        Me.GroupBoxAccess.TabStop = False
        '
        'RadioNotModeSwitching
        '
        Me.RadioNotModeSwitching.Location = New System.Drawing.Point(16, 22)
        Me.RadioNotModeSwitching.Name = "RadioNotModeSwitching"
        Me.RadioNotModeSwitching.Size = New System.Drawing.Size(370, 24)
        Me.RadioNotModeSwitching.TabIndex = 0
        '
        'RadioDoError
        '
        Me.RadioDoError.Location = New System.Drawing.Point(16, 52)
        Me.RadioDoError.Name = "RadioDoError"
        Me.RadioDoError.Size = New System.Drawing.Size(370, 24)
        Me.RadioDoError.TabIndex = 1
        '
        'RadioDoAsk
        '
        Me.RadioDoAsk.Location = New System.Drawing.Point(16, 82)
        Me.RadioDoAsk.Name = "RadioDoAsk"
        Me.RadioDoAsk.Size = New System.Drawing.Size(370, 24)
        Me.RadioDoAsk.TabIndex = 2
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(232, 144)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(85, 28)
        Me.ButtonOK.TabIndex = 1
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(327, 144)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(85, 28)
        Me.ButtonCancel.TabIndex = 2
        '
        'ModeOptionForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(424, 186)
        Me.Controls.Add(Me.GroupBoxAccess)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModeOptionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBoxAccess.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxAccess As System.Windows.Forms.GroupBox
    Friend WithEvents RadioNotModeSwitching As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDoError As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDoAsk As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
