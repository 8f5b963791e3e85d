Namespace BelmeTia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSelectFaces
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSelectFaces))
        Me.btnOk = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.PicPreview = New System.Windows.Forms.PictureBox
        Me.btnSelectFaces = New System.Windows.Forms.Button
        Me.btnDeselectFaces = New System.Windows.Forms.Button
        Me.btnSelectFacesZ = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.check2DProfileSelection = New System.Windows.Forms.RadioButton
        Me.checkFaceSelection = New System.Windows.Forms.RadioButton
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ComboSep = New System.Windows.Forms.ComboBox
        Me.lblSep2 = New System.Windows.Forms.Label
        Me.lblSep1 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.ComboFaceToDXFFname3 = New System.Windows.Forms.ComboBox
        Me.ComboFaceToDXFFname2 = New System.Windows.Forms.ComboBox
        Me.ComboFaceToDXFFname1 = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.GroupExportFace = New System.Windows.Forms.GroupBox
        Me.ToggleWriteCustom = New System.Windows.Forms.CheckBox
        Me.ToggleExportUnfoldInfo = New System.Windows.Forms.CheckBox
        Me.ToggleExecuteViewer = New System.Windows.Forms.CheckBox
        Me.ComboPDFPage = New System.Windows.Forms.ComboBox
        Me.ToggleExportPDF = New System.Windows.Forms.CheckBox
        Me.ToggleWriteBBox = New System.Windows.Forms.CheckBox
        Me.ToggleThreatedHoles = New System.Windows.Forms.CheckBox
        Me.ToggleExportAreaAndRange = New System.Windows.Forms.CheckBox
        Me.lblBendLabelHeight = New System.Windows.Forms.Label
        Me.txtBendLabelHeight = New System.Windows.Forms.TextBox
        Me.ToggleMaterial = New System.Windows.Forms.CheckBox
        Me.ToggleExportBSplineAsArcs = New System.Windows.Forms.CheckBox
        Me.ToggleWriteOnlyFileName = New System.Windows.Forms.CheckBox
        Me.ToggleWriteSMBOMQty = New System.Windows.Forms.CheckBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtHChar = New System.Windows.Forms.TextBox
        Me.ToggleWriteSMPartName = New System.Windows.Forms.CheckBox
        Me.ToggleUseExportFacePath = New System.Windows.Forms.CheckBox
        Me.btnSetExportFacePath = New System.Windows.Forms.Button
        Me.txtExportFacePath = New System.Windows.Forms.TextBox
        Me.ToggleMaterialSM = New System.Windows.Forms.CheckBox
        Me.ToggleBendLines = New System.Windows.Forms.CheckBox
        Me.ToggleBendLabels = New System.Windows.Forms.CheckBox
        Me.txtStrokeBsplines = New System.Windows.Forms.TextBox
        Me.lblBSplineStrokeFactor = New System.Windows.Forms.Label
        Me.ToggleWiteDescrInDrawing = New System.Windows.Forms.CheckBox
        Me.ToggleWitePNInDrawing = New System.Windows.Forms.CheckBox
        Me.ToggleSMMaterial = New System.Windows.Forms.CheckBox
        Me.ToggleSMCode = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.ToggleSMThickness = New System.Windows.Forms.CheckBox
        Me.ToggleWriteFileNameIntoDrawing = New System.Windows.Forms.CheckBox
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupExportFace.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.PicPreview.Image = My.Resources.Resources.SelectFaces
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
        '
        'btnSelectFaces
        '
        resources.ApplyResources(Me.btnSelectFaces, "btnSelectFaces")
        Me.btnSelectFaces.FlatAppearance.BorderSize = 0
        Me.btnSelectFaces.Image = My.Resources.Resources.IpMech_03
        Me.btnSelectFaces.Name = "btnSelectFaces"
        Me.btnSelectFaces.TabStop = False
        Me.btnSelectFaces.UseVisualStyleBackColor = True
        '
        'btnDeselectFaces
        '
        resources.ApplyResources(Me.btnDeselectFaces, "btnDeselectFaces")
        Me.btnDeselectFaces.FlatAppearance.BorderSize = 0
        Me.btnDeselectFaces.Image = My.Resources.Resources.IpMech_03
        Me.btnDeselectFaces.Name = "btnDeselectFaces"
        Me.btnDeselectFaces.TabStop = False
        Me.btnDeselectFaces.UseVisualStyleBackColor = True
        '
        'btnSelectFacesZ
        '
        resources.ApplyResources(Me.btnSelectFacesZ, "btnSelectFacesZ")
        Me.btnSelectFacesZ.FlatAppearance.BorderSize = 0
        Me.btnSelectFacesZ.Image = My.Resources.Resources.IpMech_03
        Me.btnSelectFacesZ.Name = "btnSelectFacesZ"
        Me.btnSelectFacesZ.TabStop = False
        Me.btnSelectFacesZ.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.btnDeselectFaces)
        Me.GroupBox1.Controls.Add(Me.btnSelectFacesZ)
        Me.GroupBox1.Controls.Add(Me.btnSelectFaces)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.PicPreview)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Name = "TabPage1"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.check2DProfileSelection)
        Me.GroupBox2.Controls.Add(Me.checkFaceSelection)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'check2DProfileSelection
        '
        resources.ApplyResources(Me.check2DProfileSelection, "check2DProfileSelection")
        Me.check2DProfileSelection.Name = "check2DProfileSelection"
        Me.check2DProfileSelection.UseVisualStyleBackColor = True
        '
        'checkFaceSelection
        '
        resources.ApplyResources(Me.checkFaceSelection, "checkFaceSelection")
        Me.checkFaceSelection.Checked = True
        Me.checkFaceSelection.Name = "checkFaceSelection"
        Me.checkFaceSelection.TabStop = True
        Me.checkFaceSelection.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage2.Controls.Add(Me.ComboSep)
        Me.TabPage2.Controls.Add(Me.lblSep2)
        Me.TabPage2.Controls.Add(Me.lblSep1)
        Me.TabPage2.Controls.Add(Me.Label17)
        Me.TabPage2.Controls.Add(Me.ComboFaceToDXFFname3)
        Me.TabPage2.Controls.Add(Me.ComboFaceToDXFFname2)
        Me.TabPage2.Controls.Add(Me.ComboFaceToDXFFname1)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.GroupExportFace)
        Me.TabPage2.Name = "TabPage2"
        '
        'ComboSep
        '
        resources.ApplyResources(Me.ComboSep, "ComboSep")
        Me.ComboSep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSep.FormattingEnabled = True
        Me.ComboSep.Items.AddRange(New Object() {resources.GetString("ComboSep.Items"), resources.GetString("ComboSep.Items1"), resources.GetString("ComboSep.Items2"), resources.GetString("ComboSep.Items3"), resources.GetString("ComboSep.Items4"), resources.GetString("ComboSep.Items5")})
        Me.ComboSep.Name = "ComboSep"
        '
        'lblSep2
        '
        resources.ApplyResources(Me.lblSep2, "lblSep2")
        Me.lblSep2.Name = "lblSep2"
        '
        'lblSep1
        '
        resources.ApplyResources(Me.lblSep1, "lblSep1")
        Me.lblSep1.Name = "lblSep1"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'ComboFaceToDXFFname3
        '
        resources.ApplyResources(Me.ComboFaceToDXFFname3, "ComboFaceToDXFFname3")
        Me.ComboFaceToDXFFname3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFaceToDXFFname3.FormattingEnabled = True
        Me.ComboFaceToDXFFname3.Name = "ComboFaceToDXFFname3"
        '
        'ComboFaceToDXFFname2
        '
        resources.ApplyResources(Me.ComboFaceToDXFFname2, "ComboFaceToDXFFname2")
        Me.ComboFaceToDXFFname2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFaceToDXFFname2.FormattingEnabled = True
        Me.ComboFaceToDXFFname2.Name = "ComboFaceToDXFFname2"
        '
        'ComboFaceToDXFFname1
        '
        resources.ApplyResources(Me.ComboFaceToDXFFname1, "ComboFaceToDXFFname1")
        Me.ComboFaceToDXFFname1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFaceToDXFFname1.FormattingEnabled = True
        Me.ComboFaceToDXFFname1.Name = "ComboFaceToDXFFname1"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'GroupExportFace
        '
        resources.ApplyResources(Me.GroupExportFace, "GroupExportFace")
        Me.GroupExportFace.Controls.Add(Me.ToggleWriteCustom)
        Me.GroupExportFace.Controls.Add(Me.ToggleExportUnfoldInfo)
        Me.GroupExportFace.Controls.Add(Me.ToggleExecuteViewer)
        Me.GroupExportFace.Controls.Add(Me.ComboPDFPage)
        Me.GroupExportFace.Controls.Add(Me.ToggleExportPDF)
        Me.GroupExportFace.Controls.Add(Me.ToggleWriteBBox)
        Me.GroupExportFace.Controls.Add(Me.ToggleThreatedHoles)
        Me.GroupExportFace.Controls.Add(Me.ToggleExportAreaAndRange)
        Me.GroupExportFace.Controls.Add(Me.lblBendLabelHeight)
        Me.GroupExportFace.Controls.Add(Me.txtBendLabelHeight)
        Me.GroupExportFace.Controls.Add(Me.ToggleMaterial)
        Me.GroupExportFace.Controls.Add(Me.ToggleExportBSplineAsArcs)
        Me.GroupExportFace.Controls.Add(Me.ToggleWriteOnlyFileName)
        Me.GroupExportFace.Controls.Add(Me.ToggleWriteSMBOMQty)
        Me.GroupExportFace.Controls.Add(Me.Label28)
        Me.GroupExportFace.Controls.Add(Me.txtHChar)
        Me.GroupExportFace.Controls.Add(Me.ToggleWriteSMPartName)
        Me.GroupExportFace.Controls.Add(Me.ToggleUseExportFacePath)
        Me.GroupExportFace.Controls.Add(Me.btnSetExportFacePath)
        Me.GroupExportFace.Controls.Add(Me.txtExportFacePath)
        Me.GroupExportFace.Controls.Add(Me.ToggleMaterialSM)
        Me.GroupExportFace.Controls.Add(Me.ToggleBendLines)
        Me.GroupExportFace.Controls.Add(Me.ToggleBendLabels)
        Me.GroupExportFace.Controls.Add(Me.txtStrokeBsplines)
        Me.GroupExportFace.Controls.Add(Me.lblBSplineStrokeFactor)
        Me.GroupExportFace.Controls.Add(Me.ToggleWiteDescrInDrawing)
        Me.GroupExportFace.Controls.Add(Me.ToggleWitePNInDrawing)
        Me.GroupExportFace.Controls.Add(Me.ToggleSMMaterial)
        Me.GroupExportFace.Controls.Add(Me.ToggleSMCode)
        Me.GroupExportFace.Controls.Add(Me.Label18)
        Me.GroupExportFace.Controls.Add(Me.ToggleSMThickness)
        Me.GroupExportFace.Controls.Add(Me.ToggleWriteFileNameIntoDrawing)
        Me.GroupExportFace.Name = "GroupExportFace"
        Me.GroupExportFace.TabStop = False
        '
        'ToggleWriteCustom
        '
        resources.ApplyResources(Me.ToggleWriteCustom, "ToggleWriteCustom")
        Me.ToggleWriteCustom.Name = "ToggleWriteCustom"
        Me.ToggleWriteCustom.UseVisualStyleBackColor = True
        '
        'ToggleExportUnfoldInfo
        '
        resources.ApplyResources(Me.ToggleExportUnfoldInfo, "ToggleExportUnfoldInfo")
        Me.ToggleExportUnfoldInfo.Name = "ToggleExportUnfoldInfo"
        Me.ToggleExportUnfoldInfo.UseVisualStyleBackColor = True
        '
        'ToggleExecuteViewer
        '
        resources.ApplyResources(Me.ToggleExecuteViewer, "ToggleExecuteViewer")
        Me.ToggleExecuteViewer.Name = "ToggleExecuteViewer"
        Me.ToggleExecuteViewer.UseVisualStyleBackColor = True
        '
        'ComboPDFPage
        '
        resources.ApplyResources(Me.ComboPDFPage, "ComboPDFPage")
        Me.ComboPDFPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboPDFPage.FormattingEnabled = True
        Me.ComboPDFPage.Items.AddRange(New Object() {resources.GetString("ComboPDFPage.Items"), resources.GetString("ComboPDFPage.Items1"), resources.GetString("ComboPDFPage.Items2"), resources.GetString("ComboPDFPage.Items3")})
        Me.ComboPDFPage.Name = "ComboPDFPage"
        '
        'ToggleExportPDF
        '
        resources.ApplyResources(Me.ToggleExportPDF, "ToggleExportPDF")
        Me.ToggleExportPDF.Name = "ToggleExportPDF"
        Me.ToggleExportPDF.UseVisualStyleBackColor = True
        '
        'ToggleWriteBBox
        '
        resources.ApplyResources(Me.ToggleWriteBBox, "ToggleWriteBBox")
        Me.ToggleWriteBBox.Name = "ToggleWriteBBox"
        Me.ToggleWriteBBox.UseVisualStyleBackColor = True
        '
        'ToggleThreatedHoles
        '
        resources.ApplyResources(Me.ToggleThreatedHoles, "ToggleThreatedHoles")
        Me.ToggleThreatedHoles.Name = "ToggleThreatedHoles"
        Me.ToggleThreatedHoles.UseVisualStyleBackColor = True
        '
        'ToggleExportAreaAndRange
        '
        resources.ApplyResources(Me.ToggleExportAreaAndRange, "ToggleExportAreaAndRange")
        Me.ToggleExportAreaAndRange.Name = "ToggleExportAreaAndRange"
        Me.ToggleExportAreaAndRange.UseVisualStyleBackColor = True
        '
        'lblBendLabelHeight
        '
        resources.ApplyResources(Me.lblBendLabelHeight, "lblBendLabelHeight")
        Me.lblBendLabelHeight.Name = "lblBendLabelHeight"
        '
        'txtBendLabelHeight
        '
        resources.ApplyResources(Me.txtBendLabelHeight, "txtBendLabelHeight")
        Me.txtBendLabelHeight.Name = "txtBendLabelHeight"
        '
        'ToggleMaterial
        '
        resources.ApplyResources(Me.ToggleMaterial, "ToggleMaterial")
        Me.ToggleMaterial.Name = "ToggleMaterial"
        Me.ToggleMaterial.UseVisualStyleBackColor = True
        '
        'ToggleExportBSplineAsArcs
        '
        resources.ApplyResources(Me.ToggleExportBSplineAsArcs, "ToggleExportBSplineAsArcs")
        Me.ToggleExportBSplineAsArcs.Name = "ToggleExportBSplineAsArcs"
        Me.ToggleExportBSplineAsArcs.UseVisualStyleBackColor = True
        '
        'ToggleWriteOnlyFileName
        '
        resources.ApplyResources(Me.ToggleWriteOnlyFileName, "ToggleWriteOnlyFileName")
        Me.ToggleWriteOnlyFileName.Name = "ToggleWriteOnlyFileName"
        Me.ToggleWriteOnlyFileName.UseVisualStyleBackColor = True
        '
        'ToggleWriteSMBOMQty
        '
        resources.ApplyResources(Me.ToggleWriteSMBOMQty, "ToggleWriteSMBOMQty")
        Me.ToggleWriteSMBOMQty.Name = "ToggleWriteSMBOMQty"
        Me.ToggleWriteSMBOMQty.UseVisualStyleBackColor = True
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'txtHChar
        '
        resources.ApplyResources(Me.txtHChar, "txtHChar")
        Me.txtHChar.Name = "txtHChar"
        '
        'ToggleWriteSMPartName
        '
        resources.ApplyResources(Me.ToggleWriteSMPartName, "ToggleWriteSMPartName")
        Me.ToggleWriteSMPartName.Name = "ToggleWriteSMPartName"
        Me.ToggleWriteSMPartName.UseVisualStyleBackColor = True
        '
        'ToggleUseExportFacePath
        '
        resources.ApplyResources(Me.ToggleUseExportFacePath, "ToggleUseExportFacePath")
        Me.ToggleUseExportFacePath.Name = "ToggleUseExportFacePath"
        Me.ToggleUseExportFacePath.UseVisualStyleBackColor = True
        '
        'btnSetExportFacePath
        '
        resources.ApplyResources(Me.btnSetExportFacePath, "btnSetExportFacePath")
        Me.btnSetExportFacePath.Name = "btnSetExportFacePath"
        Me.btnSetExportFacePath.UseVisualStyleBackColor = True
        '
        'txtExportFacePath
        '
        resources.ApplyResources(Me.txtExportFacePath, "txtExportFacePath")
        Me.txtExportFacePath.Name = "txtExportFacePath"
        '
        'ToggleMaterialSM
        '
        resources.ApplyResources(Me.ToggleMaterialSM, "ToggleMaterialSM")
        Me.ToggleMaterialSM.Name = "ToggleMaterialSM"
        Me.ToggleMaterialSM.UseVisualStyleBackColor = True
        '
        'ToggleBendLines
        '
        resources.ApplyResources(Me.ToggleBendLines, "ToggleBendLines")
        Me.ToggleBendLines.Name = "ToggleBendLines"
        Me.ToggleBendLines.UseVisualStyleBackColor = True
        '
        'ToggleBendLabels
        '
        resources.ApplyResources(Me.ToggleBendLabels, "ToggleBendLabels")
        Me.ToggleBendLabels.Name = "ToggleBendLabels"
        Me.ToggleBendLabels.UseVisualStyleBackColor = True
        '
        'txtStrokeBsplines
        '
        resources.ApplyResources(Me.txtStrokeBsplines, "txtStrokeBsplines")
        Me.txtStrokeBsplines.Name = "txtStrokeBsplines"
        '
        'lblBSplineStrokeFactor
        '
        resources.ApplyResources(Me.lblBSplineStrokeFactor, "lblBSplineStrokeFactor")
        Me.lblBSplineStrokeFactor.Name = "lblBSplineStrokeFactor"
        '
        'ToggleWiteDescrInDrawing
        '
        resources.ApplyResources(Me.ToggleWiteDescrInDrawing, "ToggleWiteDescrInDrawing")
        Me.ToggleWiteDescrInDrawing.Name = "ToggleWiteDescrInDrawing"
        Me.ToggleWiteDescrInDrawing.UseVisualStyleBackColor = True
        '
        'ToggleWitePNInDrawing
        '
        resources.ApplyResources(Me.ToggleWitePNInDrawing, "ToggleWitePNInDrawing")
        Me.ToggleWitePNInDrawing.Name = "ToggleWitePNInDrawing"
        Me.ToggleWitePNInDrawing.UseVisualStyleBackColor = True
        '
        'ToggleSMMaterial
        '
        resources.ApplyResources(Me.ToggleSMMaterial, "ToggleSMMaterial")
        Me.ToggleSMMaterial.Name = "ToggleSMMaterial"
        Me.ToggleSMMaterial.UseVisualStyleBackColor = True
        '
        'ToggleSMCode
        '
        resources.ApplyResources(Me.ToggleSMCode, "ToggleSMCode")
        Me.ToggleSMCode.Name = "ToggleSMCode"
        Me.ToggleSMCode.UseVisualStyleBackColor = True
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'ToggleSMThickness
        '
        resources.ApplyResources(Me.ToggleSMThickness, "ToggleSMThickness")
        Me.ToggleSMThickness.Name = "ToggleSMThickness"
        Me.ToggleSMThickness.UseVisualStyleBackColor = True
        '
        'ToggleWriteFileNameIntoDrawing
        '
        resources.ApplyResources(Me.ToggleWriteFileNameIntoDrawing, "ToggleWriteFileNameIntoDrawing")
        Me.ToggleWriteFileNameIntoDrawing.Name = "ToggleWriteFileNameIntoDrawing"
        Me.ToggleWriteFileNameIntoDrawing.UseVisualStyleBackColor = True
        '
        'dlgSelectFaces
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSelectFaces"
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupExportFace.ResumeLayout(False)
        Me.GroupExportFace.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents btnSelectFaces As System.Windows.Forms.Button
    Friend WithEvents btnDeselectFaces As System.Windows.Forms.Button
    Friend WithEvents btnSelectFacesZ As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupExportFace As System.Windows.Forms.GroupBox
    Friend WithEvents ToggleExportBSplineAsArcs As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleWriteOnlyFileName As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleWriteSMBOMQty As System.Windows.Forms.CheckBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtHChar As System.Windows.Forms.TextBox
    Friend WithEvents ToggleWriteSMPartName As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleUseExportFacePath As System.Windows.Forms.CheckBox
    Friend WithEvents btnSetExportFacePath As System.Windows.Forms.Button
    Friend WithEvents txtExportFacePath As System.Windows.Forms.TextBox
    Friend WithEvents ToggleMaterialSM As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleBendLines As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleBendLabels As System.Windows.Forms.CheckBox
    Friend WithEvents txtStrokeBsplines As System.Windows.Forms.TextBox
    Friend WithEvents lblBSplineStrokeFactor As System.Windows.Forms.Label
    Friend WithEvents ToggleWiteDescrInDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleWitePNInDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleSMMaterial As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleSMCode As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ToggleSMThickness As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleWriteFileNameIntoDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents ComboSep As System.Windows.Forms.ComboBox
    Friend WithEvents lblSep2 As System.Windows.Forms.Label
    Friend WithEvents lblSep1 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ComboFaceToDXFFname3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboFaceToDXFFname2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboFaceToDXFFname1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ToggleMaterial As System.Windows.Forms.CheckBox
    Friend WithEvents lblBendLabelHeight As System.Windows.Forms.Label
    Friend WithEvents txtBendLabelHeight As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents check2DProfileSelection As System.Windows.Forms.RadioButton
    Friend WithEvents checkFaceSelection As System.Windows.Forms.RadioButton
    Friend WithEvents ToggleExportAreaAndRange As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleThreatedHoles As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleWriteBBox As System.Windows.Forms.CheckBox
    Friend WithEvents ComboPDFPage As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleExportPDF As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleExecuteViewer As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleExportUnfoldInfo As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleWriteCustom As System.Windows.Forms.CheckBox
End Class
End Namespace
