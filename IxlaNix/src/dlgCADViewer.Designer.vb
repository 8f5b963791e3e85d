<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCADViewer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCADViewer))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolMain = New System.Windows.Forms.ToolStrip()
        Me.tsBtnFileOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnInfo = New System.Windows.Forms.ToolStripButton()
        Me.tsZoomWin = New System.Windows.Forms.ToolStripButton()
        Me.tsFitView = New System.Windows.Forms.ToolStripButton()
        Me.tsZoomDown = New System.Windows.Forms.ToolStripButton()
        Me.tsZoomUp = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnLevels = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnSettings = New System.Windows.Forms.ToolStripButton()
        Me.tsComboLayout = New System.Windows.Forms.ToolStripComboBox()
        Me.tsBtrRunAssociatedApp = New System.Windows.Forms.ToolStripButton()
        Me.tsShowOrigin = New System.Windows.Forms.ToolStripButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.IproCtrlCADViewer = New GARSAVIKCtrlCADViewer()
        Me.StatusStrip.SuspendLayout()
        Me.ToolMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabel})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tsLabel
        '
        Me.tsLabel.Name = "tsLabel"
        resources.ApplyResources(Me.tsLabel, "tsLabel")
        Me.tsLabel.Spring = True
        '
        'ToolMain
        '
        Me.ToolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnFileOpen, Me.tsBtnInfo, Me.tsZoomWin, Me.tsFitView, Me.tsZoomDown, Me.tsZoomUp, Me.tsBtnLevels, Me.tsBtnSettings, Me.tsComboLayout, Me.tsBtrRunAssociatedApp, Me.tsShowOrigin})
        resources.ApplyResources(Me.ToolMain, "ToolMain")
        Me.ToolMain.Name = "ToolMain"
        '
        'tsBtnFileOpen
        '
        resources.ApplyResources(Me.tsBtnFileOpen, "tsBtnFileOpen")
        Me.tsBtnFileOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnFileOpen.Image = My.Resources.Resources.Open
        Me.tsBtnFileOpen.Name = "tsBtnFileOpen"
        '
        'tsBtnInfo
        '
        Me.tsBtnInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsBtnInfo, "tsBtnInfo")
        Me.tsBtnInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnInfo.Image = My.Resources.Resources.Info
        Me.tsBtnInfo.Name = "tsBtnInfo"
        '
        'tsZoomWin
        '
        Me.tsZoomWin.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsZoomWin, "tsZoomWin")
        Me.tsZoomWin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsZoomWin.Image = My.Resources.Resources.ZoomWin
        Me.tsZoomWin.Name = "tsZoomWin"
        '
        'tsFitView
        '
        Me.tsFitView.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsFitView, "tsFitView")
        Me.tsFitView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsFitView.Image = My.Resources.Resources.ZoomFit
        Me.tsFitView.Name = "tsFitView"
        '
        'tsZoomDown
        '
        Me.tsZoomDown.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsZoomDown, "tsZoomDown")
        Me.tsZoomDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsZoomDown.Image = My.Resources.Resources.ZoomDown
        Me.tsZoomDown.Name = "tsZoomDown"
        '
        'tsZoomUp
        '
        Me.tsZoomUp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsZoomUp, "tsZoomUp")
        Me.tsZoomUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsZoomUp.Image = My.Resources.Resources.ZoomUp
        Me.tsZoomUp.Name = "tsZoomUp"
        '
        'tsBtnLevels
        '
        Me.tsBtnLevels.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsBtnLevels, "tsBtnLevels")
        Me.tsBtnLevels.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnLevels.Image = My.Resources.Resources.Levels
        Me.tsBtnLevels.Margin = New System.Windows.Forms.Padding(2, 1, 20, 0)
        Me.tsBtnLevels.Name = "tsBtnLevels"
        '
        'tsBtnSettings
        '
        Me.tsBtnSettings.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        resources.ApplyResources(Me.tsBtnSettings, "tsBtnSettings")
        Me.tsBtnSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSettings.Image = My.Resources.Resources.Settings
        Me.tsBtnSettings.Margin = New System.Windows.Forms.Padding(2, 1, 2, 0)
        Me.tsBtnSettings.Name = "tsBtnSettings"
        '
        'tsComboLayout
        '
        Me.tsComboLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tsComboLayout.Margin = New System.Windows.Forms.Padding(20, 0, 1, 0)
        Me.tsComboLayout.Name = "tsComboLayout"
        resources.ApplyResources(Me.tsComboLayout, "tsComboLayout")
        '
        'tsBtrRunAssociatedApp
        '
        resources.ApplyResources(Me.tsBtrRunAssociatedApp, "tsBtrRunAssociatedApp")
        Me.tsBtrRunAssociatedApp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtrRunAssociatedApp.Margin = New System.Windows.Forms.Padding(10, 10, 0, 2)
        Me.tsBtrRunAssociatedApp.Name = "tsBtrRunAssociatedApp"
        '
        'tsShowOrigin
        '
        Me.tsShowOrigin.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsShowOrigin.CheckOnClick = True
        Me.tsShowOrigin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsShowOrigin.Image = My.Resources.Resources.ShowOrigin
        resources.ApplyResources(Me.tsShowOrigin, "tsShowOrigin")
        Me.tsShowOrigin.Name = "tsShowOrigin"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.IproCtrlCADViewer)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'IproCtrlCADViewer
        '
        Me.IproCtrlCADViewer.BackColor = System.Drawing.SystemColors.Control
        Me.IproCtrlCADViewer.CADFile = Nothing
        resources.ApplyResources(Me.IproCtrlCADViewer, "IproCtrlCADViewer")
        Me.IproCtrlCADViewer.Name = "IproCtrlCADViewer"
        Me.IproCtrlCADViewer.ShowOrigin = False
        '
        'dlgCADViewer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolMain)
        Me.Controls.Add(Me.StatusStrip)
        Me.Name = "dlgCADViewer"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ToolMain.ResumeLayout(False)
        Me.ToolMain.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents IproCtrlCADViewer As GARSAVIKCtrlCADViewer
    Friend WithEvents StatusStrip As StatusStrip
    Friend WithEvents tsLabel As ToolStripStatusLabel
    Friend WithEvents ToolMain As ToolStrip
    Friend WithEvents tsBtnFileOpen As ToolStripButton
    Friend WithEvents tsBtnInfo As ToolStripButton
    Friend WithEvents tsZoomWin As ToolStripButton
    Friend WithEvents tsFitView As ToolStripButton
    Friend WithEvents tsZoomDown As ToolStripButton
    Friend WithEvents tsZoomUp As ToolStripButton
    Friend WithEvents tsBtrRunAssociatedApp As ToolStripButton
    Friend WithEvents tsBtnSettings As ToolStripButton
    Friend WithEvents tsComboLayout As ToolStripComboBox
    Friend WithEvents tsBtnLevels As ToolStripButton
    Friend WithEvents Panel1 As Panel
    Friend WithEvents tsShowOrigin As ToolStripButton
End Class
