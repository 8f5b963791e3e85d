Imports System.IO
Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports WW.Math
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables

Namespace BelmeTia

''' <summary>
''' The add-in class IronCAD creates: Execute opens the Export Faces dialog over IronCAD's frame; the
''' dialog calls back to select faces and to export the selected faces or 2D profiles to DXF.
''' </summary>
Public Class BelmeTia
    ''' <summary>
    ''' Number of arcs AddCurve fits to one curve in arc mode. The parameter range 0 to 1 is cut
    ''' into 2 × 16 = 32 steps, and arc k runs through the samples at t = 2k/32, (2k+1)/32 and
    ''' (2k+2)/32, so each arc covers one sixteenth of the curve.
    ''' </summary>
    Private Const ARCS_PER_CURVE As Integer = 16

    ''' <summary>
    ''' The host application from the constructor. SceneDoc reads its ActiveDoc on every use, so
    ''' each call works on whatever document is active at that moment.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp
    ''' <summary>
    ''' The selection filter that was in effect when Execute ran. ResetSelectionEnviroment writes it
    ''' back.
    ''' </summary>
    Private m_iSelectionFilter As Integer
    ' Export state of the face being written: the matrix that lays it flat, the metre to page unit
    ' scale, and the outline's extents in page units.
    Private m_cMatrix As ICMatrix4d
    ''' <summary>
    ''' Set once per export in ExportFaces. FlatPoint, ProfilePoint, the profile radii, bend lines,
    ''' thickness and minimum bend radius texts, and the thickness in file names all multiply by it.
    ''' </summary>
    Private m_dScale As Double
    ''' <summary>
    ''' Reset for each selection item in ExportFaces. Only Extend grows them. They are read by the
    ''' bounding box polyline, the Range text and the placement of the text block.
    ''' </summary>
    Private m_dMinX, m_dMinY, m_dMaxX, m_dMaxY As Double

    Public Sub New(ByVal app As IZBaseApp)
        m_cIZBaseApp = app
    End Sub

    Public ReadOnly Property IZBaseApp() As IZBaseApp
        Get
            Return m_cIZBaseApp
        End Get
    End Property

    Private ReadOnly Property SceneDoc() As IZSceneDoc
        Get
            Return m_cIZBaseApp.ActiveDoc
        End Get
    End Property

    ''' <summary>
    ''' The command's start: remembers the selection environment, selects faces and shows the dialog
    ''' owned by IronCAD's frame window.
    ''' </summary>
    Public Sub Execute()
        ' This is saved before the filter is changed to faces, so that ResetSelectionEnviroment
        ' can restore the user's filter later.
        m_iSelectionFilter = SceneDoc.SelectionMgr.SelectionFilter
        SetSelectionFilter(0)
        Dim dlg As New dlgSelectFaces()
        dlg.IPROExportFace = Me
        ' ShowDialog is modal and returns only after the dialog closes. The wrapper passes
        ' IronCAD's frame handle as the owner window; the handle comes as an Integer and is
        ' widened to IntPtr here.
        dlg.ShowDialog(New Win32HWNDWrapper(New IntPtr(m_cIZBaseApp.Frame.HWND)))
    End Sub

    ''' <summary>
    ''' Mode 0 selects each part's largest planar face, mode 1 every planar face whose normal is global +Z.
    ''' </summary>
    Public Sub AutoSelectFaces(ByVal iMode As Integer)
        Dim cSelMgr As IZSelectionMgr = SceneDoc.SelectionMgr
        For Each cPart As IZPart In SceneDoc.GetParts()
            Dim cBody As ZBody = cPart.GetBody(True)
            Dim cBodyFace As IZBodyFace = cBody
            ' This is the part's transform to global coordinates. Only mode 1 uses it, to turn
            ' face normals given in part coordinates into global ones.
            Dim cToGlobal As ICMatrix4d = Utils.GetMatrix4dFromArray(CType(cPart, IZSceneElement).GetTransformToGlobal().GetMatrixData(), Nothing)
            ' -1 means no face has been chosen yet. Because dBestArea starts at 0 and the test is
            ' strictly greater, only faces with positive area qualify, and the first of several
            ' equally large faces wins.
            Dim iBestFace As Integer = -1
            Dim dBestArea As Double = 0
            For Each iFace As Integer In cBody.GetFaceIds()
                ' Non-planar faces are skipped in both modes.
                If cBodyFace.SurfaceType(iFace) <> eZSurfaceType.Z_SURFACE_PLANE Then Continue For
                If iMode = 0 Then
                    If cBody.GetFaceArea(iFace) > dBestArea Then
                        dBestArea = cBody.GetFaceArea(iFace)
                        iBestFace = iFace
                    End If
                Else
                    Dim cMidPt As ZMathPoint = Nothing
                    Dim cMidDir As ZMathVector = Nothing
                    cBodyFace.GetFaceMidInfo(iFace, cMidPt, cMidDir)
                    Dim cNormal As ICVector4d = NewVector(cMidDir.X, cMidDir.Y, cMidDir.Z)
                    ' The normal is transformed as a direction with MultiplyByVector; points
                    ' elsewhere use MultiplyByPoint.
                    cNormal = cToGlobal.MultiplyByVector(cNormal)
                    ' The normal is treated as a unit vector. Z above 0.999999 means it lies
                    ' within about 0.08° of +Z, and faces pointing to −Z are not taken. Unlike
                    ' mode 0, a part can get several faces here.
                    If cNormal.Z > 0.999999 Then cSelMgr.AddToSelection(cPart, iFace)
                End If
            Next
            ' In mode 0 a part adds at most one face. A part with no planar face adds none.
            If iBestFace >= 0 Then cSelMgr.AddToSelection(cPart, iBestFace)
        Next
    End Sub

    Public Sub DeselectFaces()
        SceneDoc.SelectionMgr.RemoveAllFromSelection()
    End Sub

    ''' <summary>0 selects faces, 1 2D profiles.</summary>
    Public Sub SetSelectionFilter(ByVal iFilter As Integer)
        SceneDoc.SelectionMgr.SelectionFilter = iFilter
    End Sub

    Public Sub ResetSelectionEnviroment()
        ' Restores the value saved by Execute. Before Execute has run, the field still holds 0.
        SceneDoc.SelectionMgr.SelectionFilter = m_iSelectionFilter
    End Sub

    ''' <summary>
    ''' Sets the flag on every part of the active document. Nothing here restores the earlier
    ''' values.
    ''' </summary>
    Public Sub SuppressThreatedHoles(ByVal bSuppress As Boolean)
        For Each cPart As IZPart In SceneDoc.GetParts()
            cPart.ThreadedHolesSuppressed = bSuppress
        Next
    End Sub

#Region "Export"

    Private Function Setting(ByVal strKey As String, ByVal strDefault As String) As String
        ' VB's GetSetting reads the user's registry settings under this application and section.
        ' It returns strDefault when the key is missing.
        Return GetSetting("IronPROXT-Settings", "ExportFaceToDXF", strKey, strDefault)
    End Function

    Private Function IsOn(ByVal strKey As String, ByVal strDefault As String) As Boolean
        ' Val parses the leading number of the text. "1" or "2" switch the option on, while "0",
        ' "" or text such as "True" give 0 and switch it off.
        Return Val(Setting(strKey, strDefault)) <> 0
    End Function

    ''' <summary>
    ''' Writes one DXF a selected face or 2D profile with the options the dialog saved, then tells how
    ''' many files were written and where.
    ''' </summary>
    Public Sub ExportFaces()
        Dim cDoc As IZSceneDoc = SceneDoc
        Dim cSelMgr As IZSelectionMgr = cDoc.SelectionMgr
        ' With an empty selection, no file is written, the viewer is not started and the count
        ' message is not shown.
        If cSelMgr.Count = 0 Then
            MessageBox.Show("No face or 2D profile is selected: nothing was exported.", "Export Faces", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim cUnits As New GARSAVIKUnits(cDoc)
        ' Converting 1 length unit gives the factor that every later coordinate is multiplied by.
        ' It must be set before the loop, because AddFace, AddProfile and GetFileName all read it.
        m_dScale = cUnits.ConvertUnits(cDoc, 1, GARSAVIKUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, GARSAVIKUnits.ICUnit.UNIT_PAGEUNITS)
        Dim strFolder As String = CType(m_cIZBaseApp, IZBaseAppOptions).Directories.Working
        ' An empty ExportPath makes Path.Combine return the bare file name, which is then relative
        ' to the process's current directory.
        If IsOn("UseExportPath", 0) Then strFolder = Setting("ExportPath", "")
        ' Collects every name given in this export. GetFileName uses it to make names unique, and
        ' its count is reported at the end.
        Dim cNames As New List(Of String)
        Dim strLastFile As String = ""

        For i As Integer = 0 To cSelMgr.Count - 1
            Dim cElement As Object = Nothing
            Dim iFace As Integer
            ' A negative face id marks a 2D profile, and the element is then read as an extrude
            ' feature. Otherwise the element is a part and iFace is one of its face ids.
            cSelMgr.GetSelection(i, cElement, iFace)
            Dim cModel As New DxfModel()
            Dim cPart As IZPart
            Dim dArea As Double = -1
            ' The matrix is reset for each item. A profile leaves it as a fresh matrix, which
            ' AddBendLines then applies to a sheet-metal part's bend points.
            m_cMatrix = New ICMatrix4d()
            m_dMinX = Double.MaxValue : m_dMinY = Double.MaxValue : m_dMaxX = Double.MinValue : m_dMaxY = Double.MinValue
            If iFace < 0 Then
                ' For a profile, the feature's parent part supplies the file name and the texts.
                cPart = CType(cElement, IZElement).GetParent()
                AddProfile(cModel, CType(cElement, IZExtrudeFeature).CrossSection)
            Else
                cPart = cElement
                Dim cBody As ZBody = cPart.GetBody(True)
                ' A non-planar face is skipped before a name is taken, so it adds nothing to
                ' cNames, to the reported count or to strLastFile.
                If Not AddFace(cModel, cBody, iFace) Then Continue For
                ' The area is only set for faces. For profiles it stays −1, and AddTexts then
                ' leaves out the Area line.
                dArea = cUnits.ConvertAreaToSceneUnits(cDoc, cBody.GetFaceArea(iFace))
            End If

            Dim strFile As String = Path.Combine(strFolder, GetFileName(cPart, cNames))
            ' The box uses the extents gathered by the geometry above. Bend lines and texts call
            ' no Extend, so they never enlarge it.
            If IsOn("WriteBoundingBoxIntoDrawing", 0) Then
                Dim cBox As New DxfLwPolyline()
                cBox.Closed = True
                cBox.Vertices.AddRange({New Point2D(m_dMinX, m_dMinY), New Point2D(m_dMaxX, m_dMinY), New Point2D(m_dMaxX, m_dMaxY), New Point2D(m_dMinX, m_dMaxY)})
                cModel.Entities.Add(cBox)
            End If
            ' Added after AddFace, whose m_cMatrix lays the bend lines flat with the face.
            If TypeOf cPart Is IZSheetMetalPart Then AddBendLines(cModel, cPart)
            ' Texts come last because the Range text and the text position read the final extents.
            AddTexts(cModel, cPart, cUnits, strFile, dArea)

            WW.Cad.IO.DxfWriter.Write(strFile, cModel)
            If IsOn("ExportPDF", 0) Then
                ' ExportPDFPage 0 to 3 picks A4, A3, A2 or A1. The PDF is written beside the DXF
                ' with the same name.
                WW.Cad.Drawing.PdfExporter.Write(Path.ChangeExtension(strFile, ".pdf"), cModel, {"A4", "A3", "A2", "A1"}(Val(Setting("ExportPDFPage", 0))))
            End If
            ' Updated only after a successful write, so the viewer opens the last file written.
            strLastFile = strFile
        Next

        If strLastFile <> "" And IsOn("ExecuteViever", 0) Then
            Try
                ' Only the last file is opened, with its path quoted so that spaces survive. A
                ' launch failure is shown, and the count message still follows.
                Process.Start(Utils.GetAppFolder() & "IxlaNix.exe", Chr(34) & strLastFile & Chr(34))
            Catch ex As Exception
                MessageBox.Show("Error Running IxlaNix" & vbCrLf & ex.Message, "Export Faces", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' The count is cNames.Count, which is the number of names given in this run.
        MessageBox.Show(cNames.Count & " DXF file(s) written to " & strFolder, "Export Faces", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Lays a planar face flat (its mid point to the origin, its normal to +Z) and writes the edges of
    ''' its outer and inner loops. A face that is not planar gives False and is skipped.
    ''' </summary>
    Private Function AddFace(ByVal cModel As DxfModel, ByVal cBody As ZBody, ByVal iFace As Integer) As Boolean
        Dim cBodyFace As IZBodyFace = cBody
        Dim cBodyEdge As IZBodyEdge = cBody
        ' This returns before m_cMatrix is touched, so a skipped face changes no export state.
        If cBodyFace.SurfaceType(iFace) <> eZSurfaceType.Z_SURFACE_PLANE Then Return False

        Dim cMidPt As ZMathPoint = Nothing
        Dim cMidDir As ZMathVector = Nothing
        cBodyFace.GetFaceMidInfo(iFace, cMidPt, cMidDir)
        Dim cFrom As ICVector4d = NewVector(cMidPt.X, cMidPt.Y, cMidPt.Z)
        Dim cNormal As ICVector4d = NewVector(cMidDir.X, cMidDir.Y, cMidDir.Z)
        Dim cOrigin As ICVector4d = NewVector(0, 0, 0)
        Dim cZAxis As ICVector4d = NewVector(0, 0, 1)
        ' The rotation maps the face's mid point to the origin and its normal to +Z. Points on the
        ' face then get Z ≈ 0, and the DXF helpers keep only X and Y.
        m_cMatrix.SetRotationFromPtAndVecToPtAndVec(cFrom, cNormal, cOrigin, cZAxis)

        ' The outer loop's edges come first, then those of the inner loops. Each edge becomes its
        ' own entity; the edges are not chained.
        Dim cEdgeIds As New List(Of Integer)(CType(cBodyFace.GetOuterEdgeIds(iFace), Integer()))
        cEdgeIds.AddRange(CType(cBodyFace.GetInnerEdgeIds(iFace), Integer()))
        For Each iEdge As Integer In cEdgeIds
            Dim cStart As ZMathPoint = Nothing
            Dim cMid As ZMathPoint = Nothing
            Dim cEnd As ZMathPoint = Nothing
            Dim cDir As ZMathVector = Nothing
            cBodyEdge.GetEdgeStartInfo(iEdge, cStart, cDir)
            cBodyEdge.GetEdgeMidInfo(iEdge, cMid, cDir)
            ' cDir is overwritten by each call; only the three points are used.
            cBodyEdge.GetEdgeEndInfo(iEdge, cEnd, cDir)
            Select Case cBodyEdge.CurveType(iEdge)
                Case eZCurve3DType.Z_CURVE3D_LINE
                    AddLine(cModel, FlatPoint(cStart), FlatPoint(cEnd))
                Case eZCurve3DType.Z_CURVE3D_ARC
                    ' Passing the mid point lets AddArc tell which way the arc runs between start
                    ' and end.
                    AddArc(cModel, FlatPoint(cStart), FlatPoint(cMid), FlatPoint(cEnd))
                Case eZCurve3DType.Z_CURVE3D_CIRCLE
                    ' Start and mid point lie opposite on the circle.
                    Dim p1 As ICVector4d = FlatPoint(cStart)
                    Dim p2 As ICVector4d = FlatPoint(cMid)
                    ' The centre is the midpoint of the two opposite points and the radius is half
                    ' their distance. Example: start (10, 0) and mid (−10, 0) give centre (0, 0)
                    ' and radius 10.
                    AddCircle(cModel, NewVector((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, 0), Utils.GetPointDistance(p1.X, p1.Y, 0, p2.X, p2.Y, 0) / 2)
                Case Else
                    Dim cCurve As IZEdgeCurve = cBodyEdge.GetEdge(iEdge)
                    Dim dStart, dEnd As Double
                    ' AddCurve's t from 0 to 1 is mapped linearly onto this range. Example: with a
                    ' range of 2 to 6, t = 0.5 evaluates parameter 4.
                    cCurve.GetParameterRange(dStart, dEnd)
                    AddCurve(cModel, Function(t As Double)
                                         Dim cPt As ZMathPoint = Nothing
                                         Dim cD1 As ZMathVector = Nothing
                                         Dim cD2 As ZMathVector = Nothing
                                         cCurve.Evaluate(dStart + t * (dEnd - dStart), cPt, cD1, cD2)
                                         Return FlatPoint(cPt)
                                     End Function)
            End Select
        Next
        Return True
    End Function

    ''' <summary>A 2D profile is already flat: its curves are written in the profile plane.</summary>
    Private Sub AddProfile(ByVal cModel As DxfModel, ByVal cProfile As IZProfile)
        For Each iCurve As Integer In cProfile.GetCurveIds()
            Select Case cProfile.GetCurveType(iCurve)
                Case eZCurve2DType.Z_CURVE2D_LINE
                    Dim oStart As Object = Nothing
                    Dim oEnd As Object = Nothing
                    ' The points come back as Objects, which ProfilePoint indexes at 0 and 1.
                    cProfile.GetLineData(iCurve, oStart, oEnd)
                    AddLine(cModel, ProfilePoint(oStart), ProfilePoint(oEnd))
                Case eZCurve2DType.Z_CURVE2D_ARC
                    Dim oCenter As Object = Nothing
                    Dim dRadius, dStartAngle, dEndAngle As Double
                    cProfile.GetArcData(iCurve, oCenter, dRadius, dStartAngle, dEndAngle)
                    Dim cCenter As ICVector4d = ProfilePoint(oCenter)
                    ' The centre is already scaled by ProfilePoint, so only the radius is scaled
                    ' here. The angles go unchanged both into DxfArc and into ExtendArc, which
                    ' reads them as radians.
                    cModel.Entities.Add(New DxfArc(New Point3D(cCenter.X, cCenter.Y, 0), dRadius * m_dScale, dStartAngle, dEndAngle))
                    ExtendArc(cCenter, dRadius * m_dScale, dStartAngle, dEndAngle)
                Case eZCurve2DType.Z_CURVE2D_CIRCLE
                    Dim oCenter As Object = Nothing
                    Dim dRadius As Double
                    cProfile.GetCircleData(iCurve, oCenter, dRadius)
                    AddCircle(cModel, ProfilePoint(oCenter), dRadius * m_dScale)
                Case Else
                    ' AddCurve's t goes to EvaluateCurve unchanged, so the curve is sampled over
                    ' parameters 0 to 1.
                    AddCurve(cModel, Function(t As Double)
                                         Dim oPoint As Object = Nothing
                                         Dim oDirection As Object = Nothing
                                         cProfile.EvaluateCurve(iCurve, t, oPoint, oDirection)
                                         Return ProfilePoint(oPoint)
                                     End Function)
            End Select
        Next
    End Sub

    Private Function NewVector(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) As ICVector4d
        Dim cVector As New ICVector4d()
        cVector.SetPosition(dX, dY, dZ)
        Return cVector
    End Function

    ''' <summary>A point of the face laid flat, in page units.</summary>
    Private Function FlatPoint(ByVal cPoint As IZMathPoint) As ICVector4d
        Dim cFlat As ICVector4d = NewVector(cPoint.X, cPoint.Y, cPoint.Z)
        ' MultiplyByPoint applies the whole transform, translation included. Scaling comes
        ' afterwards, because the matrix works in model units.
        cFlat = m_cMatrix.MultiplyByPoint(cFlat)
        Return NewVector(cFlat.X * m_dScale, cFlat.Y * m_dScale, cFlat.Z * m_dScale)
    End Function

    Private Function ProfilePoint(ByVal oPoint As Object) As ICVector4d
        ' The profile is already planar, so Z is set to 0. The point is read late-bound as an
        ' array.
        Return NewVector(oPoint(0) * m_dScale, oPoint(1) * m_dScale, 0)
    End Function

    Private Sub Extend(ByVal dX As Double, ByVal dY As Double)
        m_dMinX = Math.Min(m_dMinX, dX) : m_dMaxX = Math.Max(m_dMaxX, dX)
        m_dMinY = Math.Min(m_dMinY, dY) : m_dMaxY = Math.Max(m_dMaxY, dY)
    End Sub

    ''' <summary>Extends the outline by the arc, counter-clockwise from start to end (radians).</summary>
    Private Sub ExtendArc(ByVal cCenter As ICVector4d, ByVal dRadius As Double, ByVal dStart As Double, ByVal dEnd As Double)
        ' Wrapping makes the sweep run counter-clockwise from start to end. Example: start 3π/2
        ' and end π/2 become start 3π/2 and end 5π/2, a half turn through angle 0. When start
        ' equals end, the sweep is zero and every sample is the same point.
        If dEnd < dStart Then dEnd += 2 * Math.PI
        ' 33 samples give 32 equal steps, both ends included. The true extent can exceed the
        ' samples slightly: for a full circle the steps are 11.25°, so it can be under by up to
        ' r(1 − cos 5.625°) ≈ 0.005r.
        For k As Integer = 0 To 32
            Dim dAngle As Double = dStart + k * (dEnd - dStart) / 32
            Extend(cCenter.X + dRadius * Math.Cos(dAngle), cCenter.Y + dRadius * Math.Sin(dAngle))
        Next
    End Sub

    Private Sub AddLine(ByVal cModel As DxfModel, ByVal p1 As ICVector4d, ByVal p2 As ICVector4d)
        cModel.Entities.Add(New DxfLine(New Point3D(p1.X, p1.Y, 0), New Point3D(p2.X, p2.Y, 0)))
        Extend(p1.X, p1.Y)
        Extend(p2.X, p2.Y)
    End Sub

    Private Sub AddCircle(ByVal cModel As DxfModel, ByVal cCenter As ICVector4d, ByVal dRadius As Double)
        cModel.Entities.Add(New DxfCircle(New Point3D(cCenter.X, cCenter.Y, 0), dRadius))
        ' The circle is recorded by the corners of its bounding square.
        Extend(cCenter.X - dRadius, cCenter.Y - dRadius)
        Extend(cCenter.X + dRadius, cCenter.Y + dRadius)
    End Sub

    ''' <summary>
    ''' The arc through start, mid and end: its centre from the three points, its angles from the
    ''' centre, swapped when the points run clockwise. Points in a line give a line.
    ''' </summary>
    Private Sub AddArc(ByVal cModel As DxfModel, ByVal p1 As ICVector4d, ByVal p2 As ICVector4d, ByVal p3 As ICVector4d)
        Dim cCenter As ICVector4d = Utils.GetCenter(p1, p2, p3)
        If cCenter Is Nothing Then
            ' The line joins the first and last points; the mid point is dropped.
            AddLine(cModel, p1, p3)
            Return
        End If
        Dim dRadius As Double = Utils.GetPointDistance(cCenter.X, cCenter.Y, 0, p1.X, p1.Y, 0)
        ' GetAngleBetweenTwoPoints gives degrees here, which are turned into radians for DxfArc
        ' and ExtendArc.
        Dim dStart As Double = Utils.GetAngleBetweenTwoPoints(cCenter, p1) * Math.PI / 180
        Dim dEnd As Double = Utils.GetAngleBetweenTwoPoints(cCenter, p3) * Math.PI / 180
        ' DXF arcs run counter-clockwise from start to end. Example: (1, 0), (0, −1), (−1, 0)
        ' about the origin runs clockwise, so start 0 and end π are swapped; ExtendArc then wraps
        ' 0 to 2π, giving the lower half through (0, −1).
        If Utils.ArePointsClockwise(p1, p2, p3) Then
            Dim dSwap As Double = dStart
            dStart = dEnd
            dEnd = dSwap
        End If
        cModel.Entities.Add(New DxfArc(New Point3D(cCenter.X, cCenter.Y, 0), dRadius, dStart, dEnd))
        ExtendArc(cCenter, dRadius, dStart, dEnd)
    End Sub

    ''' <summary>
    ''' An ellipse, spline or other curve (point at t from 0 to 1): arcs through successive point
    ''' triples with ExportBSplineUsingArcs, else a polyline of StrokeBSplineFactor segments.
    ''' </summary>
    Private Sub AddCurve(ByVal cModel As DxfModel, ByVal cPointAt As Func(Of Double, ICVector4d))
        If IsOn("ExportBSplineUsingArcs", 1) Then
            For k As Integer = 0 To ARCS_PER_CURVE - 1
                ' Here "/" is floating division, so k = 0 samples t = 0, 1/32 and 2/32.
                ' Neighbouring arcs share their end points, so the arcs join without gaps.
                AddArc(cModel, cPointAt(2 * k / (2 * ARCS_PER_CURVE)), cPointAt((2 * k + 1) / (2 * ARCS_PER_CURVE)), cPointAt((2 * k + 2) / (2 * ARCS_PER_CURVE)))
            Next
        Else
            ' CInt rounds, and Max keeps at least one segment. A setting of 0, a negative number
            ' or text gives one straight segment from t = 0 to 1. The default of 100 gives 101
            ' vertices.
            Dim iSegments As Integer = Math.Max(1, CInt(Val(Setting("StrokeBSplineFactor", "100"))))
            Dim cPolyline As New DxfLwPolyline()
            For k As Integer = 0 To iSegments
                Dim cPoint As ICVector4d = cPointAt(k / iSegments)
                cPolyline.Vertices.Add(New Point2D(cPoint.X, cPoint.Y))
                Extend(cPoint.X, cPoint.Y)
            Next
            ' Closed is not set, so the polyline stays open.
            cModel.Entities.Add(cPolyline)
        End If
    End Sub

    ''' <summary>Bend lines lying on the face, on layer BEND, with their angle at mid-line.</summary>
    Private Sub AddBendLines(ByVal cModel As DxfModel, ByVal cSheetMetal As IZSheetMetalPart)
        If Not IsOn("AddBendLines", 1) Then Return
        ' Every file gets its own model, so the BEND layer is created once per file.
        Dim cLayer As New DxfLayer("BEND")
        cModel.Layers.Add(cLayer)
        ' A flat array with 7 values per bend: start x, y, z, end x, y, z, then the angle. The
        ' loop stops at Length − 7, so 14 values give k = 0 and 7, an incomplete group at the end
        ' is ignored, and an empty array gives no pass.
        Dim dBends() As Double = cSheetMetal.GetBendLines()
        For k As Integer = 0 To dBends.Length - 7 Step 7
            Dim p1 As ICVector4d = m_cMatrix.MultiplyByPoint(NewVector(dBends(k), dBends(k + 1), dBends(k + 2)))
            Dim p2 As ICVector4d = m_cMatrix.MultiplyByPoint(NewVector(dBends(k + 3), dBends(k + 4), dBends(k + 5)))
            ' Only bends lying in the face plane are drawn: both ends within 1e-6 model units of Z
            ' = 0 after the transform.
            If Math.Abs(p1.Z) > 0.000001 Or Math.Abs(p2.Z) > 0.000001 Then Continue For
            Dim cLine As New DxfLine(New Point3D(p1.X * m_dScale, p1.Y * m_dScale, 0), New Point3D(p2.X * m_dScale, p2.Y * m_dScale, 0))
            cLine.Layer = cLayer
            cModel.Entities.Add(cLine)
            If IsOn("AddBendLabels", 0) Then
                ' The angle is shown as returned, with up to 2 decimals. The label sits at the
                ' line's midpoint, and its height from BendLabelHeight (default 5) is not scaled.
                Dim cLabel As New DxfText(Format(dBends(k + 6), "0.##") & "°", New Point3D((p1.X + p2.X) / 2 * m_dScale, (p1.Y + p2.Y) / 2 * m_dScale, 0), Val(Setting("BendLabelHeight", "5")))
                cLabel.Layer = cLayer
                cModel.Entities.Add(cLabel)
            End If
        Next
    End Sub

    ''' <summary>The texts whose toggles are on and whose values are not empty, stacked under the outline.</summary>
    Private Sub AddTexts(ByVal cModel As DxfModel, ByVal cPart As IZPart, ByVal cUnits As GARSAVIKUnits, ByVal strFile As String, ByVal dArea As Double)
        Dim cDoc As IZSceneDoc = SceneDoc
        Dim cTexts As New List(Of String)
        Dim cSheetMetal As IZSheetMetalPart = TryCast(cPart, IZSheetMetalPart)
        Dim strMaterial As String = ""
        CType(cPart, IZPartProperty).GetMaterialName(strMaterial, False)

        ' By default only the file name is written. With WriteOnlyFileNameIntoDrawing off, the
        ' full path is written instead.
        If IsOn("WriteFileNamePathIntoDrawing", 1) Then cTexts.Add(If(IsOn("WriteOnlyFileNameIntoDrawing", 1), Path.GetFileName(strFile), strFile))
        If IsOn("WritePartNumberIntoDrawing", 1) Then cTexts.Add(cPart.BOMPartNumber)
        If IsOn("WriteDescriptionIntoDrawing", 1) Then cTexts.Add(cPart.BOMDescription)
        ' Material is always written for ordinary parts. For sheet-metal parts it also needs
        ' AddMaterialToSM.
        If IsOn("WriteMaterialIntoDrawing", 1) And (cSheetMetal Is Nothing Or IsOn("AddMaterialToSM", 1)) Then cTexts.Add(strMaterial)
        If IsOn("WriteSMPartNameIntoDrawing", 1) Then cTexts.Add(CType(cPart, IZElement).Name)
        If IsOn("WriteQuantityIntoDrawing", 1) Then
            Dim iQuantity As Integer = 0
            For Each cOther As IZPart In cDoc.GetParts()
                ' Counts every part of the active document with the same BOM part number, this one
                ' included, so the quantity is at least 1.
                If cOther.BOMPartNumber = cPart.BOMPartNumber Then iQuantity += 1
            Next
            cTexts.Add("Qty: " & iQuantity)
        End If
        If cSheetMetal IsNot Nothing Then
            Dim strName As String = "", strCode As String = ""
            Dim dWeight, dThickness, dKFactor, dMinBendRadius As Double
            Dim iGauge As Integer
            cSheetMetal.GetStockProperties(strName, strCode, dWeight, iGauge, dThickness, dKFactor, dMinBendRadius)
            ' Thickness and minimum bend radius are lengths and are scaled to page units. The
            ' K-factor is a ratio and is written as it is.
            If IsOn("WriteSMThicknessIntoDrawing", 1) Then cTexts.Add("Thickness: " & Format(cSheetMetal.Thickness * m_dScale, "0.###"))
            If IsOn("WriteSMCodeIntoDrawing", 1) Then cTexts.Add(strCode)
            If IsOn("WriteSMNameIntoDrawing", 1) Then cTexts.Add(strName)
            If IsOn("WriteSMInformations", 1) Then
                cTexts.Add("K-factor: " & Format(dKFactor, "0.###"))
                cTexts.Add("Min bend radius: " & Format(dMinBendRadius * m_dScale, "0.###"))
                cTexts.Add("Gauge: " & iGauge)
                cTexts.Add("Weight: " & Format(cUnits.ConvertWeightToSceneUnits(cDoc, dWeight), "0.###") & " " & cUnits.GetCurrentWeightUnit(cDoc))
            End If
        End If
        If IsOn("ExportAreaAndRange", 1) Then
            ' The Range is the width and height of the extents: for example X from 0 to 120 and Y
            ' from 0 to 45 give "Range: 120 x 45".
            If dArea >= 0 Then cTexts.Add("Area: " & Format(dArea, "0.###"))
            cTexts.Add("Range: " & Format(m_dMaxX - m_dMinX, "0.###") & " x " & Format(m_dMaxY - m_dMinY, "0.###"))
        End If
        Dim strCustom As String = Path.Combine(Utils.GetTemplateFolder(), "ExportFaceToDXF.txt")
        ' Each line of the template file becomes one more text line, after the built-in ones.
        If IsOn("WriteCustomData", 0) And File.Exists(strCustom) Then cTexts.AddRange(File.ReadAllLines(strCustom))

        Dim dHeight As Double = Val(Setting("TextHeight", "5"))
        Dim dY As Double = m_dMinY
        For Each strText As String In cTexts
            ' A blank entry is skipped before dY moves, so it leaves no gap in the stack.
            If strText = "" Then Continue For
            ' Each line sits 1.5 × height below the previous one, left-aligned at m_dMinX.
            ' Example: height 5 and m_dMinY 0 give baselines at −7.5, −15, −22.5 and so on.
            dY -= 1.5 * dHeight
            cModel.Entities.Add(New DxfText(strText, New Point3D(m_dMinX, dY, 0), dHeight))
        Next
    End Sub

    ''' <summary>
    ''' The fields FileName1..3 name (1..6: part name, part number, description, material, thickness,
    ''' document name), joined by the separator; characters not allowed in file names become "_", and a
    ''' name met before in this export gets a numeric suffix.
    ''' </summary>
    Private Function GetFileName(ByVal cPart As IZPart, ByVal cNames As List(Of String)) As String
        Dim strMaterial As String = ""
        CType(cPart, IZPartProperty).GetMaterialName(strMaterial, False)
        Dim strThickness As String = ""
        ' Only sheet-metal parts get a thickness, in page units with up to 3 decimals. For other
        ' parts the field stays empty.
        If TypeOf cPart Is IZSheetMetalPart Then strThickness = Format(CType(cPart, IZSheetMetalPart).Thickness * m_dScale, "0.###")
        ' Index 0 is empty, so a FileName setting of 0 contributes nothing.
        Dim strFields() As String = {"", CType(cPart, IZElement).Name, cPart.BOMPartNumber, cPart.BOMDescription, strMaterial, strThickness, CType(SceneDoc, IZDoc).Name}
        ' Separator 0 gives an empty string, so the fields are joined with nothing between them.
        Dim strSeparator As String = {"", " ", "-", "_", "+", "x"}(Val(Setting("Separator", 0)))

        Dim cParts As New List(Of String)
        For Each strKey As String In {"FileName1", "FileName2", "FileName3"}
            ' By default FileName1 is 1 (part name) and the others are 0, so the default file name
            ' is just the part name.
            Dim strField As String = strFields(Val(Setting(strKey, If(strKey = "FileName1", "1", "0"))))
            ' Empty fields are dropped so that no separator is doubled.
            If strField <> "" Then cParts.Add(strField)
        Next
        Dim strName As String = String.Join(strSeparator, cParts)
        ' Each of these nine characters is replaced by "_".
        For Each c As Char In "\/:*?""<>|"
            strName = strName.Replace(c, "_"c)
        Next
        Dim strUnique As String = strName
        Dim n As Integer = 1
        While cNames.Contains(strUnique)
            n += 1
            ' Example: three parts named Plate give Plate, Plate_2 and Plate_3.
            strUnique = strName & "_" & n
        End While
        ' Names are stored without the extension; ".dxf" is added only to the returned value.
        cNames.Add(strUnique)
        Return strUnique & ".dxf"
    End Function

#End Region

End Class
End Namespace
