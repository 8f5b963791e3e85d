<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLevels
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgLevels))
        Me.ToggleColorElms = New System.Windows.Forms.CheckBox()
        Me.ColorPickerElms = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.ColorPickerLevel = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.GridLevels = New System.Windows.Forms.DataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickerLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLevels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToggleColorElms
        '
        resources.ApplyResources(Me.ToggleColorElms, "ToggleColorElms")
        Me.ToggleColorElms.Name = "ToggleColorElms"
        Me.ToggleColorElms.UseVisualStyleBackColor = True
        '
        'ColorPickerElms
        '
        resources.ApplyResources(Me.ColorPickerElms, "ColorPickerElms")
        Me.ColorPickerElms.Name = "ColorPickerElms"
        '
        'ColorPickerLevel
        '
        resources.ApplyResources(Me.ColorPickerLevel, "ColorPickerLevel")
        Me.ColorPickerLevel.Name = "ColorPickerLevel"
        '
        'GridLevels
        '
        Me.GridLevels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.GridLevels, "GridLevels")
        Me.GridLevels.Name = "GridLevels"
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'dlgLevels
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToggleColorElms)
        Me.Controls.Add(Me.ColorPickerElms)
        Me.Controls.Add(Me.ColorPickerLevel)
        Me.Controls.Add(Me.GridLevels)
        Me.Controls.Add(Me.StatusStrip1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgLevels"
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickerLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLevels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToggleColorElms As System.Windows.Forms.CheckBox
    Friend WithEvents ColorPickerElms As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents ColorPickerLevel As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents GridLevels As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
End Class
