' Hosts a CAD viewer control in a dialog that restores its saved size and position, loads the
' DXF/DWG file passed in before it is shown, and maps toolbar buttons to the control's zoom,
' layout, level and origin features. Load, the settings button and the file-open button all end by
' reading stored colour settings and either recolouring every element or reloading the drawing.
' Settings live in the per-user store reached through GetSetting/SaveSetting. The license-info and
' external-launch buttons read install and program folders from the current user's registry.
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing.Imaging

Public Class dlgCADViewer

    ''' <summary>
    ''' Path handed in through CADFile before Load; later opens go straight to the control and leave
    ''' this field unchanged.
    ''' </summary>
    Private strCadFile As String
    ''' <summary>
    ''' True only while Load fills the layout combo, so tsComboLayout_SelectedIndexChanged skips
    ''' UpdateLayout during that fill.
    ''' </summary>
    Private bOnInit As Boolean

    Public Sub New()
        ' Chiamata richiesta da Progettazione.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
    End Sub

    ''' <summary>
    ''' Must be set before the form loads, because only Load copies it into the viewer control.
    ''' </summary>
    Public WriteOnly Property CADFile() As String
        Set(value As String)
            strCadFile = value
        End Set
    End Property

    Private Sub dlgCADViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A failed DPI adjustment is ignored so the dialog still opens.
        Try : HighDpiHelper.AdjustControlImagesDpiScale(Me) : Catch ex As Exception : End Try

        Application.EnableVisualStyles()

        ' Each default is the current designer value, so the first run keeps the layout from the
        ' designer.
        Me.Top = Val(GetSetting("IxlaNix", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IxlaNix", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IxlaNix", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IxlaNix", "Dialog", "Height", Me.Height))

        Dim nTotWidth As Integer = 0
        Dim nTotHeight As Integer = 0
        ' Sums every screen's width and height as a rough bound, e.g. two 1920x1080 screens side
        ' by side give 3840 by 2160.
        For n As Integer = 0 To Screen.AllScreens.Length - 1
            nTotWidth = nTotWidth + Screen.AllScreens(n).Bounds.Width
            nTotHeight = nTotHeight + Screen.AllScreens(n).Bounds.Height
        Next
        ' With that 3840 bound, a saved Left of 4000 becomes half the primary screen width, 960.
        If (Me.Left > nTotWidth) Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If (Me.Top > nTotHeight) Then Me.Top = My.Computer.Screen.Bounds.Height / 2

        ' Clamps to the primary screen origin, so a window saved on a monitor left of or above the
        ' primary is moved back onto it.
        If (Me.Left < My.Computer.Screen.Bounds.X) Then Me.Left = My.Computer.Screen.Bounds.X
        If (Me.Top < My.Computer.Screen.Bounds.Y) Then Me.Top = My.Computer.Screen.Bounds.Y

        Me.IproCtrlCADViewer.CADFile = Me.strCadFile
        ' The label is set only here; files opened later from the toolbar do not change it.
        Me.tsLabel.Text = Me.strCadFile

        Me.bOnInit = True
        Me.IproCtrlCADViewer.PopulateComboLayout(Me.tsComboLayout)
        Me.bOnInit = False

        Dim strColor As String = GetSetting("IxlaNix", "Settings", "BackgroundColor", "")
        If (strColor <> "") Then
            ' The setting must hold at least four fields, "A;R;G;B", or indexing throws. Each value
            ' must be 0–255.
            Dim strV() As String = Split(strColor, ";")
            Dim A As Integer = Val(strV(0))
            Dim R As Integer = Val(strV(1))
            Dim G As Integer = Val(strV(2))
            Dim B As Integer = Val(strV(3))
            Dim clrBack As Color = Color.FromArgb(A, R, G, B)
            Me.IproCtrlCADViewer.BackColor = clrBack
        End If

        VerifyIfConvertAllElementsToColor()

    End Sub

    Private Sub dlgCADViewer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveSetting("IxlaNix", "Dialog", "Top", Me.Top)
        SaveSetting("IxlaNix", "Dialog", "Left", Me.Left)
        SaveSetting("IxlaNix", "Dialog", "Width", Me.Width)
        SaveSetting("IxlaNix", "Dialog", "Height", Me.Height)
    End Sub

    Private Sub dlgCADViewer_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Returns "" when the user cancels, which callers test for to do nothing.
    ''' </summary>
    Private Function SelectFileCADToOpen(Optional strFileName As String = "") As String

        Dim dlg As New OpenFileDialog()
        dlg.Title = "Select DXF/DWG file to open"
        dlg.Filter = "DXF/DWG file (*.dxf; *.dwg)|*.dxf; *.dwg"
        dlg.AddExtension = True
        dlg.Multiselect = False
        dlg.CheckFileExists = True
        dlg.CheckPathExists = True
        dlg.FileName = strFileName

        ' Show open file dialog box.
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Open the selected file.
            Return dlg.FileName
        End If

        Return ""

    End Function

    Private Sub tsBtnFileOpen_Click(sender As Object, e As EventArgs) Handles tsBtnFileOpen.Click
        Dim strFile As String = SelectFileCADToOpen()
        If (strFile <> "") Then
            ' Order matters: the file is loaded before the layout list and fit, and recolouring
            ' runs last on the fully loaded drawing.
            Cursor.Current = Cursors.WaitCursor
            Me.IproCtrlCADViewer.CADFile = strFile
            Me.IproCtrlCADViewer.PopulateComboLayout(Me.tsComboLayout)
            Me.IproCtrlCADViewer.FitToScreen()
            Me.IproCtrlCADViewer.Invalidate()
            VerifyIfConvertAllElementsToColor()
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub tsZoomWin_Click(sender As Object, e As EventArgs) Handles tsZoomWin.Click
        Me.IproCtrlCADViewer.ZoomWindow()
    End Sub

    Private Sub tsZoomFit_Click(sender As Object, e As EventArgs) Handles tsFitView.Click
        Me.IproCtrlCADViewer.FitToScreen()
    End Sub

    Private Sub tsBtnZoomUp_Click(sender As Object, e As EventArgs) Handles tsZoomUp.Click
        Me.IproCtrlCADViewer.ZoomUp()
    End Sub

    Private Sub tsBtnZoomDown_Click(sender As Object, e As EventArgs) Handles tsZoomDown.Click
        Me.IproCtrlCADViewer.ZoomDown()
    End Sub

    Private Sub tsBtnInfo_Click(sender As Object, e As EventArgs) Handles tsBtnInfo.Click
        Application.EnableVisualStyles()

        Dim dlg As New IPROMain.IPROLic
        dlg.showInformations(GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        dlg = Nothing

    End Sub

    ''' <summary>
    ''' Walks the registry one subkey at a time under HKCU\Software, closing each parent after
    ''' opening its child, and reads ApplDir.
    ''' </summary>
    Private Function GetAppFolder() As String

        Dim key As RegistryKey
        Dim keyParent As RegistryKey
        Dim strDir As String

        key = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        strDir = Nothing
        If Not (key Is Nothing) Then
            keyParent = key
            key = key.OpenSubKey("Prirevo")
            keyParent.Close()
            If Not (key Is Nothing) Then
                keyParent = key
                key = key.OpenSubKey("IronPROXT")
                keyParent.Close()
                If Not (key Is Nothing) Then
                    strDir = key.GetValue("ApplDir")
                    key.Close()
                End If
            End If
        End If
        ' A missing key, missing value or empty value all leave strDir empty (Nothing compares
        ' equal to "" in VB), so the fixed folder is used.
        If (strDir = "") Then strDir = "C:\IronPROXT\"

        Return strDir

    End Function

    Private Sub tsBtrRunAssociatedApp_Click(sender As Object, e As EventArgs) Handles tsBtrRunAssociatedApp.Click
        Try
            Cursor.Current = Cursors.WaitCursor

            If (Me.IproCtrlCADViewer.CADFile <> "") Then
                Dim strIronCADFolder As String = ""

                ' If the key is absent, key is Nothing and GetValue throws; the catch leaves the
                ' folder empty so the shell association is used instead.
                Try
                    ' Cercare di recupare l'eseguibile di IRONCAD
                    Dim key As Microsoft.Win32.RegistryKey
                    key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\IronCAD\\InnovationSuite\\Directories")
                    strIronCADFolder = key.GetValue("ThreadFile")
                    key.Close()
                Catch ex As Exception
                End Try

                ' Se ha trovato IRONCAD eseguire IRONCAD altrimenti la app associata al file
                If (strIronCADFolder <> "") Then
                    If (System.IO.File.Exists(strIronCADFolder & "\IronCAD.exe")) Then
                        ' The path is quoted so file names with spaces reach the program as one
                        ' argument.
                        Process.Start(strIronCADFolder & "\IronCAD.exe", Chr(34) & Me.IproCtrlCADViewer.CADFile & Chr(34))
                    Else
                        ' Starting the document itself lets the shell open it with whatever
                        ' program is associated with its extension.
                        Process.Start(Me.IproCtrlCADViewer.CADFile)
                    End If
                Else
                    Process.Start(Me.IproCtrlCADViewer.CADFile)
                End If
            End If

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ' Any launch failure, such as no associated program, ends here.
            MessageBox.Show("Error Running Application" + vbCrLf & ex.Message, "IxlaNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tsBtnSettings_Click(sender As Object, e As EventArgs) Handles tsBtnSettings.Click
        Dim dlg As New dlgSettings()
        dlg.ShowDialog()

        ' Setting index 0 raises SelectedIndexChanged when the index changes; bOnInit is False, so
        ' UpdateLayout(0) runs.
        Me.tsComboLayout.SelectedIndex = 0

        Dim strColor As String = GetSetting("IxlaNix", "Settings", "BackgroundColor", "")
        ' An empty BackgroundColor leaves the current back colour as it is rather than resetting
        ' it.
        If (strColor <> "") Then
            Dim strV() As String = Split(strColor, ";")
            Dim A As Integer = Val(strV(0))
            Dim R As Integer = Val(strV(1))
            Dim G As Integer = Val(strV(2))
            Dim B As Integer = Val(strV(3))
            Me.IproCtrlCADViewer.BackColor = Color.FromArgb(A, R, G, B)
        End If

        VerifyIfConvertAllElementsToColor()

    End Sub

    Private Sub VerifyIfConvertAllElementsToColor()
        ' The stored text is converted to Boolean: "0" or "False" disable it, a non-zero number or
        ' "True" enables it, other text throws.
        Dim bConvertElementsColor As Boolean = GetSetting("IxlaNix", "Settings", "ConvertElementsColor", 0)
        Dim strConvertElementsToColor As String = GetSetting("IxlaNix", "Settings", "ConvertElementsToColor", "")

        If (bConvertElementsColor) Then
            ' When conversion is on but no colour is stored, neither branch runs and the drawing
            ' keeps its current colours.
            If (strConvertElementsToColor <> "") Then
                Dim strV() As String = Split(strConvertElementsToColor, ";")
                ' Same "A;R;G;B" layout as BackgroundColor, e.g. "255;0;0;255" gives opaque blue.
                Dim A As Integer = Val(strV(0))
                Dim R As Integer = Val(strV(1))
                Dim G As Integer = Val(strV(2))
                Dim B As Integer = Val(strV(3))
                Dim clrElements As Color = Color.FromArgb(A, R, G, B)
                Me.IproCtrlCADViewer.ConvertAllElementsToColor(clrElements)
                Me.IproCtrlCADViewer.UpdateDrawing()
            End If
        Else
            ' Reloading discards an earlier conversion, so turning the setting off restores the
            ' file's own colours.
            Me.IproCtrlCADViewer.ReloadDrawing()
        End If
    End Sub

    Private Sub tsComboLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tsComboLayout.SelectedIndexChanged
        If (Me.bOnInit) Then Exit Sub
        ' The combo index is passed as is, so it relies on the entries staying in the order
        ' PopulateComboLayout added them.
        Me.IproCtrlCADViewer.UpdateLayout(Me.tsComboLayout.SelectedIndex)
    End Sub

    Private Sub tsBtnLevels_Click(sender As Object, e As EventArgs) Handles tsBtnLevels.Click
        If (Me.IproCtrlCADViewer.CADFile <> "") Then
            Dim dlg As New dlgLevels()
            ' The levels dialog gets the live control, so its changes apply to the drawing shown
            ' here.
            dlg.IxlaNix = Me.IproCtrlCADViewer
            dlg.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Bound to CheckedChanged, so the origin also follows changes to Checked made in code.
    ''' </summary>
    Private Sub tsShowOrigin_Click(sender As Object, e As EventArgs) Handles tsShowOrigin.CheckedChanged
        Me.IproCtrlCADViewer.ShowOrigin = Me.tsShowOrigin.Checked
    End Sub

End Class
