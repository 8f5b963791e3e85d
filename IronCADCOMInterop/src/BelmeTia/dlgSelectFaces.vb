' Shows the options dialog for exporting selected IronCAD faces to DXF, with optional PDF output,
' and drives the export object passed in through IPROExportFace. Load restores every option and
' the dialog position from VB registry settings. The selection buttons and the face filter check
' box forward to the export object while the dialog is open. OK writes all options back, marks the
' dialog accepted and closes it, then runs ExportFaces with threaded holes suppressed or not.
' Closed clears the selection only when the dialog was not accepted, then returns focus to IronCAD
' and stores the position.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Runtime.InteropServices

Imports System.Math
Imports interop.ICApiIronCAD

Namespace BelmeTia
Public Class dlgSelectFaces
    ''' <summary>
    ''' Win32 SetFocus, used on close to give keyboard focus back to the IronCAD frame window
    ''' through its integer handle.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' Export object the dialog works on; it must be assigned through IPROExportFace before the
    ''' dialog is shown, since Load, Closed and the button handlers all dereference it.
    ''' </summary>
    Dim m_cIPROExportFace As BelmeTia
    ''' <summary>
    ''' Set to True only by OK, just before Close, so that Closed keeps the current selection
    ''' instead of clearing it.
    ''' </summary>
    Dim m_bAccepted As Boolean

    Public Sub New()
        ' Called before InitializeComponent so the language is set before any control is built.
        Utils.setActiveLanguage()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Write-only: the dialog never hands the export object back out.
    ''' </summary>
    Public WriteOnly Property IPROExportFace() As BelmeTia
        Set(ByVal value As BelmeTia)
            m_cIPROExportFace = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the dialog reachable: each axis is checked on its own, and a top-left coordinate
    ''' outside the IronCAD frame is replaced by the centred one. Example: frame l=0, r=1920,
    ''' Width=400 and Left=5000 gives X = 960 - 200 = 760. Only the corner is tested, so a dialog
    ''' can still reach past the right or bottom edge. Any COM error leaves the position unchanged.
    ''' </summary>
    Private Sub SetDialogPosition()
        Dim cIZFrame As IZFrame
        Dim l As Integer
        Dim t As Integer
        Dim r As Integer
        Dim b As Integer
        Dim X As Integer
        Dim Y As Integer

        Try
            ' Recupera le coordiante dell'applicazione di IronCAD
            cIZFrame = m_cIPROExportFace.IZBaseApp.Frame()
            ' Fills l, t, r and b with the frame's screen rectangle.
            cIZFrame.GetWindowRect(l, t, r, b)

            ' Controlla che il dialogo sia nella finestra di IronCAD
            ' Altrimenti lo porta nel centro
            X = Me.Left
            Y = Me.Top
            If X < l Or X > r Then X = (l + r) / 2 - (Me.Width / 2)
            If Y > b Or Y < t Then Y = (b + t) / 2 - (Me.Height / 2)
            Me.Left = X
            Me.Top = Y
        Catch ex As Exception
            ' Non fa niente...
        End Try
    End Sub

    Private Sub dlgSelectFaces_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            HighDpiHelper.AdjustControlImagesDpiScale(Me)
        Catch ex As Exception
            ' Non fa niente...
        End Try

        ' Restores the last saved position, using the current one on first run. SetDialogPosition
        ' runs after this so that a saved position outside the frame is re-centred.
        Me.Top = Val(GetSetting("IronPROXT-SelectFaces", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-SelectFaces", "Dialog", "Left", Me.Left))
        SetDialogPosition()

        ' The combos must be filled before their SelectedIndex is restored, or an index greater
        ' than zero would be out of range. Each list holds 7 entries, so valid stored indexes run
        ' from 0 to 6.
        populateComboNames(ComboFaceToDXFFname1)
        populateComboNames(ComboFaceToDXFFname2)
        populateComboNames(ComboFaceToDXFFname3)

        ' Setting delle informazioni
        ComboFaceToDXFFname1.SelectedIndex = Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName1", "1"))
        ' Each assignment raises that combo's SelectedIndexChanged handler, which applies the
        ' uniqueness rule. Saved values 2, 2, 0 therefore load as 2, 0, 0, because combo 2
        ' duplicates combo 1 and is reset to blank.
        ComboFaceToDXFFname2.SelectedIndex = Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName2", "0"))
        ComboFaceToDXFFname3.SelectedIndex = Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName3", "0"))
        ' Setting the index also raises ComboSep_SelectedIndexChanged, which updates the two
        ' separator preview labels.
        ComboSep.SelectedIndex = Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "Separator", 0))
        ' Flags are stored as "1" or "0". VB's string-to-Boolean conversion turns any nonzero
        ' numeric text into True.
        ToggleMaterialSM.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddMaterialToSM", 1)
        ToggleWriteFileNameIntoDrawing.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteFileNamePathIntoDrawing", 1)
        ToggleWriteOnlyFileName.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteOnlyFileNameIntoDrawing", 1)
        ToggleSMThickness.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMThicknessIntoDrawing", 1)
        ToggleSMCode.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMCodeIntoDrawing", 1)
        ToggleSMMaterial.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMNameIntoDrawing", 1)
        ToggleMaterial.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteMaterialIntoDrawing", 1)
        ToggleWiteDescrInDrawing.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteDescriptionIntoDrawing", 1)
        ToggleWitePNInDrawing.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WritePartNumberIntoDrawing", 1)
        ToggleWriteSMPartName.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMPartNameIntoDrawing", 1)
        ToggleWriteSMBOMQty.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteQuantityIntoDrawing", 1)
        ToggleWriteCustom.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteCustomData", 0)

        ' Val reads only the leading number, so stored text that is not numeric shows as 0.
        txtHChar.Text = Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "TextHeight", "5"))
        txtBendLabelHeight.Text = Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "BendLabelHeight", "5"))

        ' A change of Checked here raises the CheckedChanged handlers below, which enable or
        ' disable the dependent controls.
        ToggleBendLines.Checked = Not (Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddBendLines", 1)) = 0)
        ToggleBendLabels.Checked = Not (Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddBendLabels", 0)) = 0)

        txtStrokeBsplines.Text = Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "StrokeBSplineFactor", "100"))
        ToggleExportBSplineAsArcs.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportBSplineUsingArcs", 1)

        ToggleUseExportFacePath.Checked = Not (Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "UseExportPath", 0)) = 0)
        txtExportFacePath.Text = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportPath", "")

        ToggleExportAreaAndRange.Checked = Not (Val(GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportAreaAndRange", 1)) = 0)
        ToggleThreatedHoles.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ElaborateThreatedHoles", 0)

        ToggleExportPDF.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportPDF", 0)
        ToggleWriteBBox.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteBoundingBoxIntoDrawing", 0)
        ' Every key read here must match the key written in btnOk_Click exactly, including
        ' spellings such as "ExecuteViever" and "ElaborateThreatedHoles".
        ComboPDFPage.SelectedIndex = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportPDFPage", 0)
        ToggleExecuteViewer.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExecuteViever", 0)

        ToggleExportUnfoldInfo.Checked = GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMInformations", 1)
    End Sub

    Private Sub dlgSelectFaces_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.MouseEnter, MyBase.MouseHover, MyBase.MouseLeave
    End Sub

    ''' <summary>
    ''' Runs for both OK and cancel. The selection is removed and ResetSelectionEnviroment is called
    ''' only when OK was not used.
    ''' </summary>
    Private Sub dlgSelectFaces_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim cIZSceneDoc As IZSceneDoc
        Dim cIZSelMgr As IZSelectionMgr
        Dim iHWND As Integer

        If m_bAccepted = False Then
            ' Pulisci l'ambiente dalle selezioni
            cIZSceneDoc = m_cIPROExportFace.IZBaseApp.ActiveDoc
            cIZSelMgr = cIZSceneDoc.SelectionMgr
            cIZSelMgr.RemoveAllFromSelection()
            ' Esci passando dal comando inziale
            m_cIPROExportFace.ResetSelectionEnviroment()
        End If

        ' Any failure to get the frame handle or to set focus is ignored, so the position below is
        ' still saved.
        Try
            ' Metti il focus su IronCAD.....
            iHWND = m_cIPROExportFace.IZBaseApp.Frame.HWND()
            apiSetFocus(iHWND)
        Catch ex As Exception
            ' Non fa niente...
        End Try

        ' Position is kept in its own "IronPROXT-SelectFaces" section and read back in Load.
        SaveSetting("IronPROXT-SelectFaces", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-SelectFaces", "Dialog", "Left", Me.Left)

    End Sub

    ''' <summary>
    ''' Writes each option under the same key Load reads it from.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName1", Me.ComboFaceToDXFFname1.SelectedIndex)
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName2", Me.ComboFaceToDXFFname2.SelectedIndex)
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName3", Me.ComboFaceToDXFFname3.SelectedIndex)

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "Separator", Me.ComboSep.SelectedIndex)

        ' VB's True converts to -1, so Math.Abs(CInt(...)) stores 1 for True and 0 for False, the
        ' form Load expects.
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddMaterialToSM", Math.Abs(CInt(ToggleMaterialSM.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteFileNamePathIntoDrawing", Math.Abs(CInt(ToggleWriteFileNameIntoDrawing.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteOnlyFileNameIntoDrawing", Math.Abs(CInt(ToggleWriteOnlyFileName.Checked)))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMThicknessIntoDrawing", Math.Abs(CInt(ToggleSMThickness.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMCodeIntoDrawing", Math.Abs(CInt(ToggleSMCode.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMNameIntoDrawing", Math.Abs(CInt(ToggleSMMaterial.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteMaterialIntoDrawing", Math.Abs(CInt(ToggleMaterial.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteDescriptionIntoDrawing", Math.Abs(CInt(ToggleWiteDescrInDrawing.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WritePartNumberIntoDrawing", Math.Abs(CInt(ToggleWitePNInDrawing.Checked)))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportBSplineUsingArcs", Math.Abs(CInt(ToggleExportBSplineAsArcs.Checked)))
        ' Val stores 0 when the text does not begin with a number.
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "StrokeBSplineFactor", Val(txtStrokeBsplines.Text))

        ' Val accepts only a period as decimal separator: "2,5" would give 2, while "2.5" after
        ' the replace gives 2.5.
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "TextHeight", Val(txtHChar.Text.Replace(",", ".")))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "BendLabelHeight", Val(txtBendLabelHeight.Text.Replace(",", ".")))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddBendLines", Math.Abs(CInt(ToggleBendLines.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "AddBendLabels", Math.Abs(CInt(ToggleBendLabels.Checked)))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "UseExportPath", Math.Abs(CInt(ToggleUseExportFacePath.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportPath", txtExportFacePath.Text)
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMPartNameIntoDrawing", Math.Abs(CInt(ToggleWriteSMPartName.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteQuantityIntoDrawing", Math.Abs(CInt(ToggleWriteSMBOMQty.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportAreaAndRange", Math.Abs(CInt(ToggleExportAreaAndRange.Checked)))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "ElaborateThreatedHoles", Math.Abs(CInt(ToggleThreatedHoles.Checked)))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportPDF", Math.Abs(CInt(ToggleExportPDF.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteBoundingBoxIntoDrawing", Math.Abs(CInt(ToggleWriteBBox.Checked)))
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportPDFPage", ComboPDFPage.SelectedIndex)
        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExecuteViever", Math.Abs(CInt(ToggleExecuteViewer.Checked)))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteSMInformations", Math.Abs(CInt(ToggleExportUnfoldInfo.Checked)))

        SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", "WriteCustomData", Math.Abs(CInt(ToggleWriteCustom.Checked)))

        ' Marked as accepted before Close so that the Closed handler does not clear the selection.
        m_bAccepted = True
        Me.Close()
        ' When threaded holes are not to be processed they are suppressed for the export and
        ' unsuppressed afterwards. When they are to be processed, they are first explicitly
        ' unsuppressed.
        If Not ToggleThreatedHoles.Checked Then
            m_cIPROExportFace.SuppressThreatedHoles(True)
        Else
            m_cIPROExportFace.SuppressThreatedHoles(False)
        End If
        m_cIPROExportFace.ExportFaces()
        ' Restores threaded holes only in the case where they were suppressed above.
        If Not ToggleThreatedHoles.Checked Then m_cIPROExportFace.SuppressThreatedHoles(False)
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFaces.Click
        ' Passes 0, while btnSelectFacesZ passes 1. What the argument selects is decided by
        ' AutoSelectFaces.
        m_cIPROExportFace.AutoSelectFaces(0)
    End Sub

    Private Sub btnDeselectFaces_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselectFaces.Click
        m_cIPROExportFace.DeselectFaces()
    End Sub

    Private Sub btnSelectFacesZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFacesZ.Click
        m_cIPROExportFace.AutoSelectFaces(1)
    End Sub

    ''' <summary>
    ''' Keeps the three file-name parts consistent. If all three are blank, combo 1 is forced to
    ''' index 1. A non-blank choice equal to either other combo is reset to blank. Example: with
    ''' combos at 2 and 3, picking 2 in combo 3 resets combo 3 to 0. Each reset raises the handler
    ''' again, and that second pass makes no further change.
    ''' </summary>
    Private Sub ComboFaceToDXFFname1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFaceToDXFFname1.SelectedIndexChanged
        If ComboFaceToDXFFname1.SelectedIndex = 0 And ComboFaceToDXFFname2.SelectedIndex = 0 And ComboFaceToDXFFname3.SelectedIndex = 0 Then
            ComboFaceToDXFFname1.SelectedIndex = 1
        Else
            If ComboFaceToDXFFname1.SelectedIndex > 0 Then
                If ComboFaceToDXFFname1.SelectedIndex = ComboFaceToDXFFname2.SelectedIndex Or ComboFaceToDXFFname1.SelectedIndex = ComboFaceToDXFFname3.SelectedIndex Then
                    ComboFaceToDXFFname1.SelectedIndex = 0
                Else

                End If
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as combo 1, seen from combo 2. The all-blank case still repairs combo 1, which
    ''' raises combo 1's handler.
    ''' </summary>
    Private Sub ComboFaceToDXFFname2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFaceToDXFFname2.SelectedIndexChanged
        If ComboFaceToDXFFname1.SelectedIndex = 0 And ComboFaceToDXFFname2.SelectedIndex = 0 And ComboFaceToDXFFname3.SelectedIndex = 0 Then
            ComboFaceToDXFFname1.SelectedIndex = 1
        Else
            If ComboFaceToDXFFname2.SelectedIndex > 0 Then
                If ComboFaceToDXFFname2.SelectedIndex = ComboFaceToDXFFname1.SelectedIndex Or ComboFaceToDXFFname2.SelectedIndex = ComboFaceToDXFFname3.SelectedIndex Then
                    ComboFaceToDXFFname2.SelectedIndex = 0
                Else

                End If
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules seen from combo 3. The all-blank case again repairs combo 1.
    ''' </summary>
    Private Sub ComboFaceToDXFFname3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboFaceToDXFFname3.SelectedIndexChanged
        If ComboFaceToDXFFname1.SelectedIndex = 0 And ComboFaceToDXFFname2.SelectedIndex = 0 And ComboFaceToDXFFname3.SelectedIndex = 0 Then
            ComboFaceToDXFFname1.SelectedIndex = 1
        Else
            If ComboFaceToDXFFname3.SelectedIndex > 0 Then
                If ComboFaceToDXFFname3.SelectedIndex = ComboFaceToDXFFname1.SelectedIndex Or ComboFaceToDXFFname3.SelectedIndex = ComboFaceToDXFFname2.SelectedIndex Then
                    ComboFaceToDXFFname3.SelectedIndex = 0
                Else

                End If
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the chosen separator between the file-name parts. Index 1 is shown as a quoted space
    ''' so it is visible, and unlisted indexes, including -1, show nothing.
    ''' </summary>
    Private Sub ComboSep_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSep.SelectedIndexChanged
        Select Case ComboSep.SelectedIndex
            Case 0
                Me.lblSep1.Text = ""
                Me.lblSep2.Text = ""
            Case 1
                Me.lblSep1.Text = "' '"
                Me.lblSep2.Text = "' '"
            Case 2
                Me.lblSep1.Text = "-"
                Me.lblSep2.Text = "-"
            Case 3
                Me.lblSep1.Text = "_"
                Me.lblSep2.Text = "_"
            Case 4
                Me.lblSep1.Text = "+"
                Me.lblSep2.Text = "+"
            Case 5
                Me.lblSep1.Text = "x"
                Me.lblSep2.Text = "x"
            Case Else
                Me.lblSep1.Text = ""
                Me.lblSep2.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' Bend labels are offered only with bend lines. Disabling does not uncheck ToggleBendLabels,
    ''' so its value is still saved.
    ''' </summary>
    Private Sub ToggleBendLines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleBendLines.CheckedChanged
        Me.ToggleBendLabels.Enabled = ToggleBendLines.Checked
    End Sub

    Private Sub ToggleBendLabels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleBendLabels.CheckedChanged
        ' The label height field is usable only while bend labels are on.
        Me.lblBendLabelHeight.Enabled = Me.ToggleBendLabels.Checked
        Me.txtBendLabelHeight.Enabled = Me.ToggleBendLabels.Checked
    End Sub
    Private Sub ToggleWriteFileNameIntoDrawing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleWriteFileNameIntoDrawing.CheckedChanged
        ' The file-name-only option is usable only when the file name is written into the drawing.
        Me.ToggleWriteOnlyFileName.Enabled = Me.ToggleWriteFileNameIntoDrawing.Checked
    End Sub

    Private Sub ToggleExportBSplineAsArcs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleExportBSplineAsArcs.CheckedChanged
        ' The stroke factor is shown only when B-splines are not exported as arcs.
        Me.lblBSplineStrokeFactor.Visible = Not Me.ToggleExportBSplineAsArcs.Checked
        Me.txtStrokeBsplines.Visible = Me.lblBSplineStrokeFactor.Visible
    End Sub

    Private Sub btnSetExportFacePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetExportFacePath.Click
        SelectFolder(txtExportFacePath)
    End Sub

    ''' <summary>
    ''' Opens at the folder part of the current text and writes the chosen folder back with a
    ''' trailing backslash. Example: "C:\out\" opens at "C:\out", but "C:\out" without the backslash
    ''' opens at "C:\".
    ''' </summary>
    Private Sub SelectFolder(ByVal cText As TextBox)
        Dim cFolderBrowser As FolderBrowserDialog
        Dim sFolder As String

        cFolderBrowser = New FolderBrowserDialog
        cFolderBrowser.ShowNewFolderButton = True
        sFolder = cText.Text
        If sFolder <> "" Then cFolderBrowser.SelectedPath = System.IO.Path.GetDirectoryName(sFolder) & "\"
        If cFolderBrowser.ShowDialog() = Windows.Forms.DialogResult.OK Then
            cText.Text = cFolderBrowser.SelectedPath & "\"
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is a blank entry meaning no part. The order of the six resource names defines what
    ''' each stored index means.
    ''' </summary>
    Private Sub populateComboNames(ByVal cCombo As Windows.Forms.ComboBox)
        cCombo.Items.Add("")
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME1)
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME2)
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME3)
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME4)
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME5)
        cCombo.Items.Add(My.Resources.SN_EXPORTFACE_FNAME6)
    End Sub

    ''' <summary>
    ''' Checked sends filter 0 and unchecked sends 1. The Nothing test lets the event fire before
    ''' the export object has been assigned.
    ''' </summary>
    Private Sub checkFaceSelection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkFaceSelection.CheckedChanged
        If Not m_cIPROExportFace Is Nothing Then
            If checkFaceSelection.Checked Then
                m_cIPROExportFace.SetSelectionFilter(0)
            Else
                m_cIPROExportFace.SetSelectionFilter(1)
            End If

        End If
    End Sub

    Private Sub ToggleExportPDF_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleExportPDF.CheckedChanged
        ' The PDF page choice is usable only while PDF export is on.
        Me.ComboPDFPage.Enabled = ToggleExportPDF.Checked
    End Sub
End Class
End Namespace
