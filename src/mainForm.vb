<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mainForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components
            ' must not be touched; components is also Nothing when no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same flag on lets the base Form do its own cleanup under the same rule
            ' for a managed call versus a finalizer call.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field below is declared WithEvents, so any method in this class with a matching
    ''' Handles clause is attached to its events, and assigning a new instance moves those handlers
    ''' to it. Friend access lets other code in the same assembly reach the controls directly.
    ''' </summary>
    Friend WithEvents ToolStripButtonUpdateList As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCommSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' A ToolStripComboBox hosts a ComboBox, so its entries and selection are read and set through
    ''' the same Items and SelectedItem members as a plain ComboBox.
    ''' </summary>
    Friend WithEvents cmbPortName As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents CommuatioPortToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Both of these are plain ToolStripLabel controls, so they show text only and have no Spring
    ''' layout like a status-strip label.
    ''' </summary>
    Friend WithEvents SendToolStripStatusLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ReciveToolStripStatusLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Report As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Unlike the toolbar buttons above, menu items can carry their own DropDownItems, so nested
    ''' entries hang off these items.
    ''' </summary>
    Friend WithEvents ToolStripMenuItemCompare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemComparePXF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonLimt_L As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLimit_H As System.Windows.Forms.ToolStripButton
    Friend WithEvents PXRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PXGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemCommSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMode As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItemMode As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemModeOption As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' This field has no WithEvents, so no Handles clause can bind to its events. It stays Nothing
    ''' until code assigns it, and its handlers must be attached with AddHandler.
    ''' </summary>
    Private m_groupTreeView As GroupTreeView

End Class
