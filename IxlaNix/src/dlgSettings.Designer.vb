<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSettings))
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ToggleColorElms = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ColorPickerElms = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        Me.ColorPickerBackground = New Infragistics.Win.UltraWinEditors.UltraColorPicker()
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColorPickerBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.BackColor = System.Drawing.Color.Transparent
        Me.btnApply.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ToggleColorElms
        '
        resources.ApplyResources(Me.ToggleColorElms, "ToggleColorElms")
        Me.ToggleColorElms.Name = "ToggleColorElms"
        Me.ToggleColorElms.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ColorPickerElms
        '
        Me.ColorPickerElms.Color = System.Drawing.Color.DarkBlue
        resources.ApplyResources(Me.ColorPickerElms, "ColorPickerElms")
        Me.ColorPickerElms.Name = "ColorPickerElms"
        '
        'ColorPickerBackground
        '
        Me.ColorPickerBackground.Color = System.Drawing.Color.Gainsboro
        resources.ApplyResources(Me.ColorPickerBackground, "ColorPickerBackground")
        Me.ColorPickerBackground.Name = "ColorPickerBackground"
        '
        'dlgSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ColorPickerElms)
        Me.Controls.Add(Me.ColorPickerBackground)
        Me.Controls.Add(Me.ToggleColorElms)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSettings"
        CType(Me.ColorPickerElms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColorPickerBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ToggleColorElms As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ColorPickerElms As Infragistics.Win.UltraWinEditors.UltraColorPicker
    Friend WithEvents ColorPickerBackground As Infragistics.Win.UltraWinEditors.UltraColorPicker
End Class
