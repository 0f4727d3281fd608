<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserOptionsForm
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
        Me.LabelLanguage = New System.Windows.Forms.Label
        Me.cmbLanguage = New System.Windows.Forms.ComboBox
        Me.LabelFont = New System.Windows.Forms.Label
        Me.TextBoxFont = New System.Windows.Forms.TextBox
        Me.ButtonFont = New System.Windows.Forms.Button
        Me.LabelPrtFont = New System.Windows.Forms.Label
        Me.TextBoxPrtFont = New System.Windows.Forms.TextBox
        Me.ButtonPrtFont = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.SuspendLayout()
        '
        'LabelLanguage
        '
        Me.LabelLanguage.AutoSize = True
        Me.LabelLanguage.Location = New System.Drawing.Point(16, 22)
        Me.LabelLanguage.Name = "LabelLanguage"
        Me.LabelLanguage.Size = New System.Drawing.Size(60, 12)
        Me.LabelLanguage.TabIndex = 0
        '
        'cmbLanguage
        '
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.Location = New System.Drawing.Point(130, 18)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(200, 20)
        Me.cmbLanguage.TabIndex = 1
        '
        'LabelFont
        '
        Me.LabelFont.AutoSize = True
        Me.LabelFont.Location = New System.Drawing.Point(16, 58)
        Me.LabelFont.Name = "LabelFont"
        Me.LabelFont.Size = New System.Drawing.Size(60, 12)
        Me.LabelFont.TabIndex = 2
        '
        'TextBoxFont
        '
        Me.TextBoxFont.Location = New System.Drawing.Point(130, 54)
        Me.TextBoxFont.Name = "TextBoxFont"
        Me.TextBoxFont.ReadOnly = True
        Me.TextBoxFont.Size = New System.Drawing.Size(200, 19)
        Me.TextBoxFont.TabIndex = 3
        Me.TextBoxFont.TabStop = False
        '
        'ButtonFont
        '
        Me.ButtonFont.Location = New System.Drawing.Point(340, 52)
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.Size = New System.Drawing.Size(36, 24)
        Me.ButtonFont.TabIndex = 4
        Me.ButtonFont.Text = "..."
        '
        'LabelPrtFont
        '
        Me.LabelPrtFont.AutoSize = True
        Me.LabelPrtFont.Location = New System.Drawing.Point(16, 94)
        Me.LabelPrtFont.Name = "LabelPrtFont"
        Me.LabelPrtFont.Size = New System.Drawing.Size(60, 12)
        Me.LabelPrtFont.TabIndex = 5
        '
        'TextBoxPrtFont
        '
        Me.TextBoxPrtFont.Location = New System.Drawing.Point(130, 90)
        Me.TextBoxPrtFont.Name = "TextBoxPrtFont"
        Me.TextBoxPrtFont.ReadOnly = True
        Me.TextBoxPrtFont.Size = New System.Drawing.Size(200, 19)
        Me.TextBoxPrtFont.TabIndex = 6
        Me.TextBoxPrtFont.TabStop = False
        '
        'ButtonPrtFont
        '
        Me.ButtonPrtFont.Location = New System.Drawing.Point(340, 88)
        Me.ButtonPrtFont.Name = "ButtonPrtFont"
        Me.ButtonPrtFont.Size = New System.Drawing.Size(36, 24)
        Me.ButtonPrtFont.TabIndex = 7
        Me.ButtonPrtFont.Text = "..."
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(196, 134)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(85, 28)
        Me.ButtonOK.TabIndex = 8
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(291, 134)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(85, 28)
        Me.ButtonCancel.TabIndex = 9
        '
        'FontDialog1
        '
        Me.FontDialog1.ShowEffects = False
        '
        'UserOptionsForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(392, 178)
        Me.Controls.Add(Me.LabelLanguage)
        Me.Controls.Add(Me.cmbLanguage)
        Me.Controls.Add(Me.LabelFont)
        Me.Controls.Add(Me.TextBoxFont)
        Me.Controls.Add(Me.ButtonFont)
        Me.Controls.Add(Me.LabelPrtFont)
        Me.Controls.Add(Me.TextBoxPrtFont)
        Me.Controls.Add(Me.ButtonPrtFont)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserOptionsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelLanguage As System.Windows.Forms.Label
    Friend WithEvents cmbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents TextBoxFont As System.Windows.Forms.TextBox
    Friend WithEvents ButtonFont As System.Windows.Forms.Button
    Friend WithEvents LabelPrtFont As System.Windows.Forms.Label
    Friend WithEvents TextBoxPrtFont As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPrtFont As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
End Class
