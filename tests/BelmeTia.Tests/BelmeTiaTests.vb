Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports ICAOCommon
Imports interop.ICApiIronCAD
Imports WW.Cad.IO
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports Xunit
Imports UT = BelmeTia.GARSAVIKUnits.ICUnit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The add-in as IronCAD's stand-in runs it (Example.vb), on the sample scene below.</summary>
Public Class BelmeTiaTests
    Implements IDisposable

    Private Const Scene As String = "name Sample
part Plate
partnumber P-100
description Base plate
material Steel
stock SM2;S235-2;2;0.44;2;14;7.85
bend 175 0 175 100 90
line 0 0 200 0
line 200 0 200 90
arc 190 90 10 0 90
line 190 100 0 100
line 0 100 0 0
circle 50 50 10
circle 150 50 4 threaded
ellipse 100 50 20 10 0
part Block
partnumber B-200
description Spacer block
material Aluminium
place 300 0 0 1 0 0 90
depth 10
line 0 0 50 0
line 50 0 50 30
line 50 30 0 30
line 0 30 0 0
"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder under the temp
    ''' path; the constructor creates it and Dispose removes it.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "BelmeTia.Tests." & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' Both registry sections are removed so each test starts from the dialog's defaults.
        ' DeleteSetting throws when the section does not exist, so errors here are ignored.
        For Each s In {"IronPROXT-Settings", "IronPROXT-SelectFaces"}
            Try : DeleteSetting(s) : Catch : End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Errors are ignored so a failed cleanup does not fail the test.
        Try : Directory.Delete(Dir, True) : Catch : End Try
    End Sub

#Region "Helpers"
    ''' <summary>The stand-in on the scene plus extra lines, after saving "Key=value;..." export settings.</summary>
    Private Function App(Optional extra As String = "", Optional settings As String = "") As IronCAD.IronCADApp
        ' Each "Key=value" pair is saved in section IronPROXT-Settings, key ExportFaceToDXF,
        ' before the host is built. For example, "FileName1=2;Separator=4" saves FileName1 as "2"
        ' and Separator as "4".
        For Each kv In settings.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            SaveSetting("IronPROXT-Settings", "ExportFaceToDXF", kv.Split("="c)(0), kv.Split("="c)(1))
        Next
        ' Scene ends with a line break, so the extra text starts a new line. Each "|" becomes a
        ' line break, so one argument can add several lines, such as "select face Plate 2|select
        ' face Plate 1".
        File.WriteAllText(Path.Combine(Dir, "scene.txt"), Scene & extra.Replace("|", vbLf))
        ' Dir is also passed as the working folder. Tests without an export path expect the DXF
        ' files here and the message to name this folder.
        Return New IronCAD.IronCADApp(Path.Combine(Dir, "scene.txt"), Dir)
    End Function

    ''' <summary>
    ''' Shows the frame and calls Execute as the host does; each step acts on the open dialog (one a
    ''' timer tick), which is closed after the last. Message boxes are closed; their texts returned.
    ''' </summary>
    Private Shared Function Run(app As IronCAD.IronCADApp, ParamArray steps As Action(Of dlgSelectFaces)()) As List(Of String)
        ' These locals are shared by the timer handler, the queued steps and the test thread. i
        ' counts the steps run, busy stops a second step from being queued while one is pending,
        ' and err carries an exception back to the test thread.
        Dim msgs As New List(Of String), i = 0, busy = False, err As Exception = Nothing
        ' The host gets its own WinForms message loop on a new STA thread. As a background thread,
        ' a loop that never ends cannot keep the test process alive after the Join below times
        ' out.
        Dim ui As New Threading.Thread(
            Sub()
                ' A WinForms timer ticks on this UI thread. It keeps ticking while Execute waits
                ' in a modal dialog, because that dialog pumps the same messages.
                Dim tm As New Timer With {.Interval = 50}
                AddHandler tm.Tick,
                    Sub()
                        ' Message boxes are found by the type name their form has in the WinForms
                        ' implementation in use, and their text is read from its private field
                        ' msgbox_text. A tick that closes a box returns, so no step runs while a
                        ' box is open.
                        Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                        If box IsNot Nothing Then
                            msgs.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                            box.Close()
                            Return
                        End If
                        Dim dlg = Application.OpenForms.OfType(Of dlgSelectFaces).FirstOrDefault()
                        ' Steps act only on a shown dialog, and only one at a time.
                        If dlg Is Nothing OrElse Not dlg.Visible OrElse busy Then Return
                        busy = True
                        ' BeginInvoke queues the step so the tick handler returns at once. busy is
                        ' cleared only after the step, or the close, has run, which keeps the
                        ' steps in order.
                        dlg.BeginInvoke(Sub()
                                            Try
                                                i += 1
                                                ' With one step, the first tick runs it (i = 1). If
                                                ' the dialog is still open, a later tick finds i = 2
                                                ' > 1 and closes it. A step that clicks OK or closes
                                                ' the dialog leaves no dialog for later ticks.
                                                If i > steps.Length Then dlg.Close() Else steps(i - 1)(dlg)
                                            Catch ex As Exception
                                                ' A failing assertion closes the dialog so Execute
                                                ' can return; the error is rethrown later on the
                                                ' test thread.
                                                err = ex : dlg.Close()
                                            End Try
                                            busy = False
                                        End Sub)
                    End Sub
                ' Execute starts only once the frame is shown, so its dialog can be owned by, and
                ' centred on, a visible frame, as the first test checks.
                AddHandler app.FrameForm.Shown,
                    Sub()
                        ' The timer starts before Execute because Execute does not return until
                        ' the dialog and any message boxes are closed.
                        tm.Start()
                        Try
                            Call New Global.BelmeTia.BelmeTia(app).Execute()
                        Catch ex As Exception
                            err = ex
                        End Try
                        tm.Stop()
                        ' Closing the frame ends Application.Run, so the thread finishes and Join
                        ' returns.
                        app.FrameForm.Close()
                    End Sub
                Application.Run(app.FrameForm)
            End Sub) With {.IsBackground = True}
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ' Sixty seconds is the limit for the whole run. A host stuck in a dialog fails here
        ' instead of hanging the test run.
        Assert.True(ui.Join(60000), "the add-in did not return")
        ' ExceptionDispatchInfo rethrows the exception with its original stack trace, so xUnit
        ' reports the assertion that failed inside the step.
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
        Return msgs
    End Function

    Private Shared Function Mgr(app As IronCAD.IronCADApp) As IZSelectionMgr
        Return CType(app.ActiveDoc, IZSceneDoc).SelectionMgr
    End Function

    ''' <summary>The selection as "part:face ...".</summary>
    Private Shared Function Sel(app As IronCAD.IronCADApp) As String
        ' GetSelection returns the element and face index of entry k through its ByRef arguments.
        ' For example, two selected faces give "Plate:1 Block:1", and an empty selection gives "".
        Dim r As New List(Of String)
        For k = 0 To Mgr(app).Count - 1
            Dim e As Object = Nothing, f As Integer
            Mgr(app).GetSelection(k, e, f)
            r.Add(CType(e, IZElement).Name & ":" & f)
        Next
        Return String.Join(" ", r)
    End Function

    Private Function Dxf(name As String) As DxfModel
        Return DxfReader.Read(Path.Combine(Dir, name))
    End Function

    Private Shared Function N(x As Double) As String
        ' Adding 0.0 turns negative zero into positive zero (-0.0 + 0.0 is +0.0), so a value such
        ' as -0.001 prints as "0" and not "-0".
        Return (Math.Round(x, 2) + 0.0).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>An arc angle in degrees, 0 to 360.</summary>
    Private Shared Function Deg(a As Double) As String
        ' VB's Mod keeps the sign of the dividend, so two Mods are needed to fold negative angles.
        ' For -π/2: -90 Mod 360 = -90, then +360 = 270, then Mod 360 = 270. An angle of 360 gives
        ' 0.
        Return N((Math.Round(a * 180 / Math.PI, 2) Mod 360 + 360) Mod 360)
    End Function

    ''' <summary>"LAYER TYPE values" rounded to 0.01 (arc angles in degrees), texts "TEXT text".</summary>
    Private Shared Function Desc(m As DxfModel) As List(Of String)
        Return m.Entities.Select(
            Function(e)
                ' Every entity read back must have its Layer set, because its Name is read without
                ' a check.
                Dim s = e.Layer.Name & " " & e.EntityType
                If TypeOf e Is DxfLine Then
                    Dim l = CType(e, DxfLine) : Return String.Join(" ", s, N(l.Start.X), N(l.Start.Y), N(l.End.X), N(l.End.Y))
                ElseIf TypeOf e Is DxfArc Then
                    Dim a = CType(e, DxfArc) : Return String.Join(" ", s, N(a.Center.X), N(a.Center.Y), N(a.Radius), Deg(a.StartAngle), Deg(a.EndAngle))
                ElseIf TypeOf e Is DxfCircle Then
                    Dim c = CType(e, DxfCircle) : Return String.Join(" ", s, N(c.Center.X), N(c.Center.Y), N(c.Radius))
                ElseIf TypeOf e Is DxfText Then
                    Return s & " " & CType(e, DxfText).Text
                End If
                Return s
            End Function).ToList()
    End Function

    ''' <summary>The stacked texts (layer 0).</summary>
    Private Shared Function Texts(m As DxfModel) As List(Of String)
        ' "0 TEXT " is seven characters, so "0 TEXT Qty: 1" becomes "Qty: 1". Texts on other
        ' layers, such as bend labels on BEND, are left out.
        Return Desc(m).Where(Function(s) s.StartsWith("0 TEXT ")).Select(Function(s) s.Substring(7)).ToList()
    End Function

    Private Function Files() As String()
        ' Names are sorted so tests can compare them with a fixed array.
        Return Directory.GetFiles(Dir, "*.dxf").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    Private Shared Function V(x As Double, y As Double) As ICVector4d
        Dim p As New ICVector4d()
        p.SetPosition(x, y, 0)
        Return p
    End Function
#End Region

    <Fact>
    Public Sub DialogOpensOwnedByTheFrameWithSettingsRestoredAndInsideTheFrame()
        ' The saved position lies far outside the frame; the step still expects the dialog centred
        ' on the frame.
        SaveSetting("IronPROXT-SelectFaces", "Dialog", "Top", "-3000")
        SaveSetting("IronPROXT-SelectFaces", "Dialog", "Left", "5000")
        ' No FileName3 is saved, so its combo is expected at index 0. Separator index 4 is
        ' expected to show "+" in the label.
        Dim a = App(, "FileName1=2;FileName2=6;Separator=4;ExportPDF=1;ExportPDFPage=2")
        Run(a, Sub(d)
                   Assert.Same(a.FrameForm, d.Owner)
                   Assert.Equal({2, 6, 0, 4, 2}, {d.ComboFaceToDXFFname1.SelectedIndex, d.ComboFaceToDXFFname2.SelectedIndex,
                                d.ComboFaceToDXFFname3.SelectedIndex, d.ComboSep.SelectedIndex, d.ComboPDFPage.SelectedIndex})
                   Assert.Equal("+", d.lblSep1.Text)
                   Assert.True(d.ToggleExportPDF.Checked)
                   Dim f = a.FrameForm.Bounds
                   ' Centred means Left equals (frame Left + frame Right - dialog Width) / 2; for
                   ' example, a frame from 0 to 800 and a width of 400 give 200. The one-pixel
                   ' range allows for integer rounding.
                   Assert.InRange(d.Left - (f.Left + f.Right - d.Width) / 2, -1, 1)
                   Assert.InRange(d.Top - (f.Top + f.Bottom - d.Height) / 2, -1, 1)
               End Sub)
    End Sub

    <Fact>
    Public Sub AutoSelectButtonsAndSelectionFilterRadios()
        Dim a = App("select face Plate 2")
        Run(a, Sub(d)
                   ' Filter 0 is face selection and filter 1 is 2D profile selection, as the
                   ' radios below set them. The closing test expects the scene's filter 2 to come
                   ' back afterwards.
                   Assert.Equal(0, Mgr(a).SelectionFilter)
                   d.btnDeselectFaces.PerformClick()
                   Assert.Equal("", Sel(a))
                   d.btnSelectFaces.PerformClick()
                   Assert.Equal("Plate:1 Block:1", Sel(a))
                   d.btnDeselectFaces.PerformClick()
                   d.btnSelectFacesZ.PerformClick()
                   Assert.Equal("Plate:2 Block:5", Sel(a)) ' Block's top face looks along -Y, its side 5 up
                   d.check2DProfileSelection.PerformClick()
                   Assert.Equal(1, Mgr(a).SelectionFilter)
                   d.checkFaceSelection.PerformClick()
                   Assert.Equal(0, Mgr(a).SelectionFilter)
               End Sub)
    End Sub

    <Fact>
    Public Sub OkSavesSettingsAndExportsTheSelectedFace()
        Dim a = App("select face Plate 2")
        Dim left = 0
        Dim msgs = Run(a, Sub(d)
                              ' Moving the dialog by 7 pixels lets the test check that OK saves
                              ' the new position.
                              d.Left += 7 : left = d.Left
                              d.btnOk.PerformClick()
                          End Sub)
        Assert.Equal({"1 DXF file(s) written to " & Dir}, msgs)
        Assert.Equal({"Plate.dxf"}, Files())
        Assert.Equal("1", GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "FileName1"))
        ' The test never set ExportBSplineUsingArcs, so OK also saves the dialog's default values.
        Assert.Equal("1", GetSetting("IronPROXT-Settings", "ExportFaceToDXF", "ExportBSplineUsingArcs"))
        Assert.Equal(CStr(left), GetSetting("IronPROXT-SelectFaces", "Dialog", "Left"))
        Dim m = Dxf("Plate.dxf"), ds = Desc(m)
        ' The face is shifted by (-100, -50) so its 200 by 100 outline is centred on the origin.
        ' The corner arc at (190, 90) becomes (90, 40), the hole at (50, 50) becomes (-50, 0), and
        ' the bend at x 175 becomes x 75 on layer BEND.
        Assert.Superset(New HashSet(Of String) From {"0 LINE -100 -50 100 -50", "0 LINE 100 -50 100 40", "0 ARC 90 40 10 0 90",
                        "0 LINE 90 50 -100 50", "0 LINE -100 50 -100 -50", "0 CIRCLE -50 0 10", "BEND LINE 75 -50 75 50"}, ds.ToHashSet())
        Assert.Equal(17, ds.Where(Function(s) s.StartsWith("0 ARC ")).Count()) ' the corner and 16 for the ellipse
        Assert.Equal(1, ds.Where(Function(s) s.StartsWith("0 CIRCLE ")).Count()) ' the threaded hole was suppressed
        ' Area is 20000 minus the corner cut-off (100 − 25π ≈ 21.46), the r10 hole (100π ≈ 314.16)
        ' and the ellipse (200π ≈ 628.32), which gives 19036.06. The r4 threaded hole is not
        ' subtracted.
        Assert.Equal({"Plate.dxf", "P-100", "Base plate", "Steel", "Plate", "Qty: 1", "Thickness: 2", "S235-2", "SM2", "K-factor: 0.44",
                      "Min bend radius: 2", "Gauge: 14", "Weight: 7.85 kg", "Area: 19036.062", "Range: 200 x 100"}, Texts(m))
        ' With no TextHeight saved, every text is expected at height 5.
        Assert.All(m.Entities.OfType(Of DxfText), Sub(t) Assert.Equal(5.0, t.Height))
        ' Suppression lasts only for the export: afterwards no part has its threaded holes
        ' suppressed.
        Assert.All(CType(CType(a.ActiveDoc, IZSceneDoc).GetParts(), Object()), Sub(p) Assert.False(CType(p, IZPart).ThreadedHolesSuppressed))

        ' A second run with the threaded-hole toggle checked keeps the r4 hole, shifted from (150,
        ' 50) to (50, 0).
        Run(App("select face Plate 2"), Sub(d)
                   d.ToggleThreatedHoles.Checked = True
                   d.btnOk.PerformClick()
               End Sub)
        Assert.Contains("0 CIRCLE 50 0 4", Desc(Dxf("Plate.dxf")))
    End Sub

    <Fact>
    Public Sub ClosingWithoutOkClearsSelectionAndRestoresTheFilter()
        Dim a = App("select face Plate 2")
        Dim top = 0
        Dim msgs = Run(a, Sub(d)
                              ' Moving the dialog shows that closing without OK still saves its
                              ' position.
                              d.Top += 9 : top = d.Top
                              d.Close()
                          End Sub)
        Assert.Empty(msgs)
        Assert.Equal("", Sel(a))
        ' Filter 2 is the scene's value from before the dialog switched it to 0.
        Assert.Equal(2, Mgr(a).SelectionFilter)
        Assert.Equal(CStr(top), GetSetting("IronPROXT-SelectFaces", "Dialog", "Top"))
        Assert.Empty(Files())
    End Sub

    <Fact>
    Public Sub DialogRules()
        Run(App(), Sub(d)
                       d.TabControl1.SelectedTab = d.TabPage2
                       ' Opened with the defaults: PDF and bend labels off, so their options are disabled.
                       Assert.Equal({True, False, False}, {d.ToggleBendLabels.Enabled, d.txtBendLabelHeight.Enabled, d.ComboPDFPage.Enabled})
                       Dim f = {d.ComboFaceToDXFFname1, d.ComboFaceToDXFFname2, d.ComboFaceToDXFFname3}
                       ' Emptying the only filled name field is refused, and the field falls back
                       ' to index 1.
                       f(0).SelectedIndex = 0
                       Assert.Equal(1, f(0).SelectedIndex) ' never all empty
                       ' The expected results show that a field given an index another field
                       ' already holds is set back to 0. f(2) takes 4, then f(1) = 4 and f(0) = 4
                       ' both end at 0, giving {0, 0, 4}.
                       f(2).SelectedIndex = 4
                       f(1).SelectedIndex = 4
                       f(0).SelectedIndex = 4
                       Assert.Equal({0, 0, 4}, f.Select(Function(c) c.SelectedIndex)) ' never repeated
                       ' Emptying the last filled field would leave all three empty, so the first
                       ' field is set to 1.
                       f(2).SelectedIndex = 0
                       Assert.Equal({1, 0, 0}, f.Select(Function(c) c.SelectedIndex))
                       ' Val reads the leading digit as the separator index; the rest is the text
                       ' both separator labels should show. "1' '" gives index 1 and "' '"; "0"
                       ' gives index 0 and an empty label.
                       For Each sep In {"1' '", "5x", "2-", "0"}
                           d.ComboSep.SelectedIndex = CInt(Val(sep))
                           Assert.Equal({sep.Substring(1), sep.Substring(1)}, {d.lblSep1.Text, d.lblSep2.Text})
                       Next
                       For Each b In {True, False}
                           d.ToggleBendLines.Checked = b
                           d.ToggleBendLabels.Checked = b
                           d.ToggleWriteFileNameIntoDrawing.Checked = b
                           d.ToggleExportBSplineAsArcs.Checked = b
                           d.ToggleExportPDF.Checked = b
                           ' Bend labels and their height follow the bend-line toggle. The
                           ' file-name-only option follows writing the file name. The stroke
                           ' factor is shown only when B-splines are not exported as arcs. The PDF
                           ' page follows the PDF toggle.
                           Assert.Equal({b, b, b, b, Not b, Not b, b}, {d.ToggleBendLabels.Enabled, d.txtBendLabelHeight.Enabled, d.lblBendLabelHeight.Enabled,
                                        d.ToggleWriteOnlyFileName.Enabled, d.txtStrokeBsplines.Visible, d.lblBSplineStrokeFactor.Visible, d.ComboPDFPage.Enabled})
                       Next
                   End Sub)
    End Sub

    <Fact>
    Public Sub UnitsFollowTheDocument()
        ' The document uses inches, pounds and radians.
        File.WriteAllText(Path.Combine(Dir, "u.txt"), "units in" & vbLf & "mass lb" & vbLf & "angle rad")
        Dim doc = CType(New IronCAD.IronCADApp(Path.Combine(Dir, "u.txt"), Dir).ActiveDoc, IronCAD.SceneDoc)
        Dim u As New GARSAVIKUnits(doc)
        ' Nothing as the document is enough between fixed units: 50.8 mm is 2 inches.
        Assert.Equal(50.8, u.ConvertUnits(doc, 2, UT.UNIT_INCHES, UT.UNIT_MILLIMETERS), 9)
        Assert.Equal(2, u.ConvertUnits(Nothing, 50.8, UT.UNIT_MILLIMETERS, UT.UNIT_INCHES), 9)
        ' Page units follow the document's inches, so 1 is 25.4 mm.
        Assert.Equal(25.4, u.ConvertUnits(doc, 1, UT.UNIT_PAGEUNITS, UT.UNIT_MILLIMETERS), 9)
        ' One system length unit gives 1 / 0.0254 ≈ 39.37 inches, so the system length unit is the
        ' metre.
        Assert.Equal(1 / 0.0254, u.ConvertUnits(doc, 1, UT.UNIT_SYSTEM_LENGTH_UNITS, UT.UNIT_PAGEUNITS), 9)
        ' Page angles are the document's radians (π gives 180 degrees), and 90 degrees gives π/2
        ' system angle units, so the system angle unit is the radian too.
        Assert.Equal(180, u.ConvertUnits(doc, Math.PI, UT.UNIT_PAGEANGLEUNITS, UT.UNIT_DEGREES), 9)
        Assert.Equal(Math.PI / 2, u.ConvertUnits(doc, 90, UT.UNIT_DEGREES, UT.UNIT_SYSTEM_ANGLE_UNITS), 9)
        ' Converting between different kinds, such as degrees to millimetres or area to length,
        ' gives 0.
        Assert.Equal(0.0, u.ConvertUnits(doc, 5, UT.UNIT_DEGREES, UT.UNIT_MILLIMETERS))
        Assert.Equal(0.0, u.ConvertUnits(doc, 5, UT.UNIT_SYSTEM_AREA_UNITS, UT.UNIT_MILLIMETERS))
        ' 2 system weight units give 4.4092 lb. The expected 1550 in² per unit area and 61024 in³
        ' per unit volume hold to nine digits, so those exact factors are used.
        Assert.Equal(4.4092, u.ConvertWeightToSceneUnits(doc, 2), 9)
        Assert.Equal(1550, u.ConvertAreaToSceneUnits(doc, 1), 9)
        Assert.Equal(61024, u.ConvertVolumeToSceneUnits(doc, 1), 9)
        Assert.Equal({"lb", "inc³"}, {u.GetCurrentWeightUnit(doc), u.GetCurrentVolumeUnit(doc)})
        ' A unit value the converter does not handle gives 0 for each conversion and empty unit
        ' names.
        doc.MassUnit = CType(9, eZMassUnit)
        doc.LengthUnit = CType(9, eZLengthUnit)
        Assert.Equal({0.0, 0.0, 0.0}, {u.ConvertWeightToSceneUnits(doc, 2), u.ConvertAreaToSceneUnits(doc, 1), u.ConvertVolumeToSceneUnits(doc, 1)})
        Assert.Equal({"", ""}, {u.GetCurrentWeightUnit(doc), u.GetCurrentVolumeUnit(doc)})
    End Sub

    <Fact>
    Public Sub UtilsGeometry_CenterClockwiseAndAngles()
        ' All three points of each set lie 5 from (2, 3); for example, (5, 7) is offset (3, 4)
        ' from it. So each set must yield that centre.
        For Each p In {({7, 3, 2, 8, -3, 3}), ({5, 7, 5, -1, 7, 3}), ({7, 3, 5, 7, 5, -1})} ' plain, first and second chord vertical
            Dim c = Utils.GetCenter(V(p(0), p(1)), V(p(2), p(3)), V(p(4), p(5)))
            Assert.Equal({2.0, 3.0}, {Math.Round(c.X, 9), Math.Round(c.Y, 9)})
        Next
        ' Collinear points, whether horizontal or vertical, have no circle and give Nothing.
        Assert.Null(Utils.GetCenter(V(0, 0), V(1, 0), V(2, 0)))
        Assert.Null(Utils.GetCenter(V(0, 0), V(0, 1), V(0, 2)))
        ' (1,0), (0,1), (-1,0) run counter-clockwise around the origin, so the result is false;
        ' the reverse order is clockwise.
        Assert.False(Utils.ArePointsClockwise(V(1, 0), V(0, 1), V(-1, 0)))
        Assert.True(Utils.ArePointsClockwise(V(-1, 0), V(0, 1), V(1, 0)))
        ' Angles are in degrees from the first point to the second and can be negative: (0,0) to
        ' (1,-1) gives -45.
        Assert.Equal(90, Utils.GetAngleBetweenTwoPoints(V(1, 1), V(1, 3)), 4)
        Assert.Equal(180, Utils.GetAngleBetweenTwoPoints(V(1, 1), V(-2, 1)), 4)
        Assert.Equal(-45, Utils.GetAngleBetweenTwoPoints(V(0, 0), V(1, -1)), 4)
        ' Atn2(-1, 0) = π shows that the first argument is x and the second is y, the reverse of
        ' Math.Atan2.
        Assert.Equal(Math.PI / 4, Utils.Atn2(1, 1), 5)
        Assert.Equal(Math.PI, Utils.Atn2(-1, 0), 5)
    End Sub

    <Fact>
    Public Sub Export_ArcCentreAndDirection_ClockwiseArcGetsSwappedAngles()
        ' Two faces of the same part give Plate.dxf and Plate_2.dxf.
        Run(App("select face Plate 2|select face Plate 1"), Sub(d) d.btnOk.PerformClick())
        Assert.Contains("0 ARC 90 40 10 0 90", Desc(Dxf("Plate.dxf")))
        ' Mirroring x maps an angle θ to 180 − θ. The arc from 0 to 90 at (90, 40) therefore runs
        ' clockwise from 180 back to 90 at (-90, 40), and is stored counter-clockwise as 90 to
        ' 180.
        Assert.Contains("0 ARC -90 40 10 90 180", Desc(Dxf("Plate_2.dxf"))) ' the bottom face, mirrored
    End Sub

    <Fact>
    Public Sub Export_CurvesAsArcsOrStrokedPolyline()
        ' After the shift, the ellipse is centred on the origin with semi-axes 20 and 10, so this
        ' function gives 1 for points on it.
        Dim onEllipse = Function(x As Double, y As Double) (x / 20) ^ 2 + (y / 10) ^ 2
        Run(App("select face Plate 2"), Sub(d) d.btnOk.PerformClick())
        ' Skip(1) leaves out the corner arc, which is expected to come first.
        Dim arcs = Dxf("Plate.dxf").Entities.OfType(Of DxfArc).Skip(1).ToList() ' after the corner
        Assert.Equal(16, arcs.Count)
        For Each c In arcs
            ' When the end angle is below the start, the arc crosses 0, so 2π is added to keep the
            ' midpoint inside the arc.
            Dim e = c.EndAngle + If(c.EndAngle < c.StartAngle, 2 * Math.PI, 0)
            Dim at = Function(t As Double) onEllipse(c.Center.X + c.Radius * Math.Cos(t), c.Center.Y + c.Radius * Math.Sin(t))
            ' Both ends must lie on the ellipse to three decimals but the midpoint only to one,
            ' since each arc only approximates its piece of the ellipse.
            Assert.Equal({1, 1, 1}, {Math.Round(at(c.StartAngle), 3), Math.Round(at(e), 3), Math.Round(at((c.StartAngle + e) / 2), 1)})
        Next

        ' With arcs off and stroke factor 8, the ellipse becomes a single polyline whose 9
        ' vertices all lie on it.
        Run(App("select face Plate 2", "ExportBSplineUsingArcs=0;StrokeBSplineFactor=8"), Sub(d) d.btnOk.PerformClick())
        Dim m = Dxf("Plate.dxf")
        Assert.Single(m.Entities.OfType(Of DxfArc)) ' the corner
        Dim pl = Assert.Single(m.Entities.OfType(Of DxfLwPolyline))
        Assert.Equal(9, pl.Vertices.Count)
        Assert.All(pl.Vertices, Sub(p) Assert.Equal(1, onEllipse(p.X, p.Y), 6))
    End Sub

    <Fact>
    Public Sub Export_FileNames_FieldsSeparatorClashesAndSkippedFaces()
        ' FileName1=2 gives the part number, FileName2=5 gives "2" for Plate and nothing for
        ' Block, and FileName3=6 gives the scene name, joined by "_" from separator 3. An empty
        ' field adds no doubled separator, and the second Plate name, which clashes with the
        ' first, gets "_2".
        Dim msgs = Run(App("select face Plate 2|select face Plate 5|select face Plate 1|select face Block 1",
                           "FileName1=2;FileName2=5;FileName3=6;Separator=3"), Sub(d) d.btnOk.PerformClick())
        ' Plate 5 (the rounded corner's side) is not planar; Block has no thickness.
        Assert.Equal({"B-200_Sample.dxf", "P-100_2_Sample.dxf", "P-100_2_Sample_2.dxf"}, Files())
        Assert.Equal({"3 DXF file(s) written to " & Dir}, msgs)
    End Sub

    <Fact>
    Public Sub Export_Folder_ExportPathOrWorkingFolder_WithPdf()
        Dim out = Path.Combine(Dir, "out")
        Directory.CreateDirectory(out)
        ' With UseExportPath=1 the files go to ExportPath, and ExportPDF=1 adds a PDF with the
        ' same base name.
        Dim msgs = Run(App("select face Plate 2", "UseExportPath=1;ExportPDF=1;ExportPath=" & out), Sub(d) d.btnOk.PerformClick())
        Assert.Equal({"1 DXF file(s) written to " & out}, msgs)
        Assert.True(File.Exists(Path.Combine(out, "Plate.dxf")))
        Assert.True(File.Exists(Path.Combine(out, "Plate.pdf")))
        Assert.Empty(Files())

        ' ExportPath is still saved from the first run, since settings persist until the next
        ' test's constructor; even so, UseExportPath=0 sends the file to the working folder.
        msgs = Run(App("select face Plate 2", "UseExportPath=0"), Sub(d) d.btnOk.PerformClick())
        Assert.Equal({"1 DXF file(s) written to " & Dir}, msgs)
        Assert.Equal({"Plate.dxf"}, Files())
    End Sub

    <Fact>
    Public Sub Export_TogglesAddOrLeaveOutTexts()
        ' The two lines of this file are expected as extra texts when WriteCustomData=1, read from
        ' the folder set as TemplateDir below.
        File.WriteAllText(Path.Combine(Dir, "ExportFaceToDXF.txt"), "Customer: ACME" & vbLf & "Order 7")
        Dim key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\") ' spelled as Utils does
        key.SetValue("TemplateDir", Dir)
        Try
            Run(App("select face Plate 2|select face Block 1",
                    "WriteOnlyFileNameIntoDrawing=0;WritePartNumberIntoDrawing=0;AddMaterialToSM=0;WriteQuantityIntoDrawing=0;" &
                    "WriteSMInformations=0;ExportAreaAndRange=0;WriteCustomData=1;WriteBoundingBoxIntoDrawing=1;AddBendLabels=1;TextHeight=2.5"),
                Sub(d) d.btnOk.PerformClick())
        Finally
            ' The value is removed even on failure, so no other test picks up the template.
            key.DeleteValue("TemplateDir")
            key.Close()
        End Try
        Dim m = Dxf("Plate.dxf")
        ' Compared with the defaults, the full path replaces the file name. The part number,
        ' material, quantity, K-factor, bend radius, gauge, weight, area and range are gone, and
        ' the custom lines come last.
        Assert.Equal({Path.Combine(Dir, "Plate.dxf"), "Base plate", "Plate", "Thickness: 2", "S235-2", "SM2", "Customer: ACME", "Order 7"}, Texts(m))
        ' Block, which has no thickness, keeps its material, so AddMaterialToSM=0 is expected to
        ' drop only the sheet-metal part's material.
        Assert.Equal({Path.Combine(Dir, "Block.dxf"), "Spacer block", "Aluminium", "Block", "Customer: ACME", "Order 7"}, Texts(Dxf("Block.dxf")))
        ' Only layer-0 texts are checked for the saved height of 2.5; the bend label on BEND is
        ' not.
        Assert.All(m.Entities.OfType(Of DxfText).Where(Function(t) t.Layer.Name = "0"), Sub(t) Assert.Equal(2.5, t.Height))
        ' The bend label shows the bend angle of 90 from the scene.
        Assert.Contains("BEND TEXT 90°", Desc(m))
        Dim box = Assert.Single(m.Entities.OfType(Of DxfLwPolyline))
        Assert.True(box.Closed)
        ' WriteBoundingBoxIntoDrawing=1 adds the bounding box as a closed polyline around the
        ' centred 200 by 100 outline.
        Assert.Equal({"-100 -50", "100 -50", "100 50", "-100 50"}, box.Vertices.Select(Function(p) N(p.X) & " " & N(p.Y)))
    End Sub

    <Fact>
    Public Sub Export_SelectedProfileWritesTheProfileCurves()
        ' A selected profile is written in the scene's own coordinates, without centring, and the
        ' threaded hole is kept.
        Dim msgs = Run(App("select profile Plate"), Sub(d) d.btnOk.PerformClick())
        Assert.Equal({"1 DXF file(s) written to " & Dir}, msgs)
        Dim ds = Desc(Dxf("Plate.dxf"))
        Assert.Superset(New HashSet(Of String) From {"0 LINE 0 0 200 0", "0 LINE 200 0 200 90", "0 ARC 190 90 10 0 90", "0 LINE 190 100 0 100",
                        "0 LINE 0 100 0 0", "0 CIRCLE 50 50 10", "0 CIRCLE 150 50 4", "BEND LINE 175 0 175 100"}, ds.ToHashSet())
        Assert.Equal(17, ds.Where(Function(s) s.StartsWith("0 ARC ")).Count())
        ' A profile gets a Range text but no Area text.
        Assert.Contains("0 TEXT Range: 200 x 100", ds)
        Assert.DoesNotContain(ds, Function(s) s.StartsWith("0 TEXT Area"))
    End Sub

    <Fact>
    Public Sub Export_NothingSelected_TellsSoAndWritesNothing()
        ' With nothing selected, OK shows one message and writes no file.
        Dim msgs = Run(App(), Sub(d) d.btnOk.PerformClick())
        Assert.Equal({"No face or 2D profile is selected: nothing was exported."}, msgs)
        Assert.Empty(Files())
    End Sub
End Class
