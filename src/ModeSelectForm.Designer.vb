<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModeSelectForm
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
        Me.ButtonPXF = New System.Windows.Forms.Button
        Me.ButtonPXR = New System.Windows.Forms.Button
        Me.ButtonRead = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ButtonPXF
        '
        Me.ButtonPXF.Location = New System.Drawing.Point(24, 20)
        Me.ButtonPXF.Name = "ButtonPXF"
        Me.ButtonPXF.Size = New System.Drawing.Size(280, 36)
        Me.ButtonPXF.TabIndex = 0
        '
        'ButtonPXR
        '
        Me.ButtonPXR.Location = New System.Drawing.Point(24, 66)
        Me.ButtonPXR.Name = "ButtonPXR"
        Me.ButtonPXR.Size = New System.Drawing.Size(280, 36)
        Me.ButtonPXR.TabIndex = 1
        '
        'ButtonRead
        '
        Me.ButtonRead.Location = New System.Drawing.Point(24, 112)
        Me.ButtonRead.Name = "ButtonRead"
        Me.ButtonRead.Size = New System.Drawing.Size(280, 36)
        Me.ButtonRead.TabIndex = 2
        '
        'ModeSelectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 170)
        Me.Controls.Add(Me.ButtonPXF)
        Me.Controls.Add(Me.ButtonPXR)
        Me.Controls.Add(Me.ButtonRead)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ModeSelectForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPXF As System.Windows.Forms.Button
    Friend WithEvents ButtonPXR As System.Windows.Forms.Button
    Friend WithEvents ButtonRead As System.Windows.Forms.Button
End Class
