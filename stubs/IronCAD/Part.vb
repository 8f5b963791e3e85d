' Stand-in for IronCAD's parts and their geometry as BelmeTia sees them through the interop
' interfaces: a part (IZElement, IZPart, IZPartProperty, IZSceneElement, and IZSheetMetalPart for
' sheet metal), its one extrude feature (IZExtrudeFeature), its 2D profile (IZProfile), its body
' (ZBody, IZBodyFace, IZBodyEdge), edge curves (ZEdge) and the math value objects.
' A part is its profile (in the part's XY plane) extruded along +Z from z=0 to z=depth. All
' lengths are metres, all points and directions are in the part's own coordinates.
' Ids (curve k = the k-th profile curve of the scene file, from 1):
'   faces: 1 bottom cap (z=0, normal -Z), 2 top cap (z=depth, normal +Z), k+2 the side of curve k
'   edges: 3k-2 curve k at z=0, 3k-1 curve k at z=depth (both in the curve's direction),
'          3k the vertical line (z 0 -> depth) at curve k's start, where a line side meets it
Imports System.Collections.Generic
Imports interop.ICApiIronCAD

Namespace IronCAD

    Public Class MathPoint
        Implements ZMathPoint
        Public Property X As Double Implements IZMathPoint.X
        Public Property Y As Double Implements IZMathPoint.Y
        Public Property Z As Double Implements IZMathPoint.Z
        Public Sub New(Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Class

    Public Class MathVector
        Implements ZMathVector
        Public Property X As Double Implements IZMathVector.X
        Public Property Y As Double Implements IZMathVector.Y
        Public Property Z As Double Implements IZMathVector.Z
        Public Sub New(Optional x As Double = 0, Optional y As Double = 0, Optional z As Double = 0)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Class

    ''' <summary>16 values row-major; rotation in the upper 3x3, translation (m) in elements 12-14.</summary>
    Public Class MathMatrix
        Implements ZMathMatrix
        Public Data As Double() = {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
        Public Function GetMatrixData() As Object Implements ZMathMatrix.GetMatrixData
            Return Data.Clone()
        End Function
    End Class

    ''' <summary>A profile curve: a line, or an elliptic arc (arc and circle: R2 = R, Rot = 0;
    ''' circle and ellipse: A0 = 0, A1 = 2 pi). Centre in X1, Y1; angles in radians, A1 > A0.</summary>
    Public Class Curve2D
        Public Id As Integer, Kind As eZCurve2DType, Threaded As Boolean
        Public X1, Y1, X2, Y2, R, R2, Rot, A0, A1 As Double

        ''' <summary>The point at t (0 start .. 1 end).</summary>
        Public Function P(t As Double) As Double()
            If Kind = eZCurve2DType.Z_CURVE2D_LINE Then Return {X1 + t * (X2 - X1), Y1 + t * (Y2 - Y1)}
            Dim a = A0 + t * (A1 - A0), u = R * Math.Cos(a), v = R2 * Math.Sin(a)
            Return {X1 + u * Math.Cos(Rot) - v * Math.Sin(Rot), Y1 + u * Math.Sin(Rot) + v * Math.Cos(Rot)}
        End Function

        ''' <summary>The unit tangent at t.</summary>
        Public Function Tangent(t As Double) As Double()
            Dim dx = X2 - X1, dy = Y2 - Y1
            If Kind <> eZCurve2DType.Z_CURVE2D_LINE Then
                Dim a = A0 + t * (A1 - A0), u = -R * Math.Sin(a), v = R2 * Math.Cos(a)
                dx = u * Math.Cos(Rot) - v * Math.Sin(Rot) : dy = u * Math.Sin(Rot) + v * Math.Cos(Rot)
            End If
            Dim l = Math.Sqrt(dx * dx + dy * dy)
            Return {dx / l, dy / l}
        End Function

        Public Function Length() As Double
            If Kind = eZCurve2DType.Z_CURVE2D_LINE Then Return Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
            If R = R2 Then Return R * (A1 - A0)
            Dim s = 0.0, q = P(0)
            For i = 1 To 2000
                Dim n = P(i / 2000)
                s += Math.Sqrt((n(0) - q(0)) ^ 2 + (n(1) - q(1)) ^ 2) : q = n
            Next
            Return s
        End Function

        ''' <summary>This curve's share of a loop's signed area, 1/2 of the integral of x dy - y dx.</summary>
        Public Function AreaTerm() As Double
            If Kind = eZCurve2DType.Z_CURVE2D_LINE Then Return (X1 * Y2 - X2 * Y1) / 2
            If Kind = eZCurve2DType.Z_CURVE2D_ELLIPSE Then Return Math.PI * R * R2
            Return (R * X1 * (Math.Sin(A1) - Math.Sin(A0)) - R * Y1 * (Math.Cos(A1) - Math.Cos(A0)) + R * R * (A1 - A0)) / 2
        End Function
    End Class

    ''' <summary>A part without sheet-metal stock.</summary>
    Public Class ScenePart
        Implements IZElement, IZPart, IZPartProperty, IZSceneElement

        Public Doc As SceneDoc, Feature As ExtrudeFeature, Material As String = ""
        Public Depth As Double
        Public ReadOnly Curves As New List(Of Curve2D)
        Public ReadOnly Placement As New MathMatrix()

        Friend Overridable Sub Load(doc As SceneDoc, lines As List(Of String()))
            Me.Doc = doc
            Feature = New ExtrudeFeature(Me)
            Dim L = doc.LengthScale, A = doc.AngleScale
            For Each ln In lines
                Dim w = ln(1).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim n = Function(i As Integer) SceneDoc.Num(w(i))
                Dim c As New Curve2D() With {.Id = Curves.Count + 1, .Threaded = Array.IndexOf(w, "threaded") >= 0}
                Select Case ln(0)
                    Case "part" : Name = ln(1)
                    Case "partnumber" : BOMPartNumber = ln(1)
                    Case "description" : BOMDescription = ln(1)
                    Case "material" : Material = ln(1)
                    Case "depth" : Depth = n(0) * L
                    Case "place"
                        Dim ax = n(3), ay = n(4), az = n(5), al = Math.Sqrt(ax * ax + ay * ay + az * az), t = n(6) * A
                        Dim k = {ax / al, ay / al, az / al}, co = Math.Cos(t), si = Math.Sin(t)
                        ' Row i is the image of local axis i: M = cos I + (1-cos) k k^T - sin [k]x
                        Dim sk = {{0, -k(2), k(1)}, {k(2), 0, -k(0)}, {-k(1), k(0), 0}}
                        For i = 0 To 2
                            For j = 0 To 2
                                Placement.Data(4 * i + j) = If(i = j, co, 0) + (1 - co) * k(i) * k(j) - si * sk(i, j)
                            Next
                            Placement.Data(12 + i) = n(i) * L
                        Next
                    Case "line"
                        c.Kind = eZCurve2DType.Z_CURVE2D_LINE
                        c.X1 = n(0) * L : c.Y1 = n(1) * L : c.X2 = n(2) * L : c.Y2 = n(3) * L
                    Case "arc", "circle", "ellipse"
                        c.Kind = If(ln(0) = "arc", eZCurve2DType.Z_CURVE2D_ARC, If(ln(0) = "circle", eZCurve2DType.Z_CURVE2D_CIRCLE, eZCurve2DType.Z_CURVE2D_ELLIPSE))
                        c.X1 = n(0) * L : c.Y1 = n(1) * L : c.R = n(2) * L : c.R2 = c.R : c.A1 = 2 * Math.PI
                        If ln(0) = "arc" Then
                            c.A0 = n(3) * A : c.A1 = n(4) * A
                            While c.A1 <= c.A0 : c.A1 += 2 * Math.PI : End While
                        ElseIf ln(0) = "ellipse" Then
                            c.R2 = n(3) * L : c.Rot = n(4) * A
                        End If
                End Select
                If c.Kind <> eZCurve2DType.Z_CURVE2D_NOT_SUPPORTED Then Curves.Add(c)
            Next
        End Sub

        Public Overridable ReadOnly Property Type As eZElementType Implements IZElement.Type
            Get
                Return eZElementType.Z_ELEMENT_PART
            End Get
        End Property

        Public Property Name As String Implements IZElement.Name

        Public ReadOnly Property OwningDoc As IZDoc Implements IZElement.OwningDoc
            Get
                Return Doc
            End Get
        End Property

        Public Function GetParent() As IZElement Implements IZElement.GetParent
            Return Nothing
        End Function

        Public ReadOnly Property Application As IZBaseApp Implements IZElement.Application
            Get
                Return Doc.App
            End Get
        End Property

        ''' <summary>A new body from the current profile and ThreadedHolesSuppressed.</summary>
        Public Function GetBody(vbForceLoad As Boolean) As ZBody Implements IZPart.GetBody
            Return New Body(Me)
        End Function

        Public Property BOMPartNumber As String = "" Implements IZPart.BOMPartNumber
        Public Property BOMDescription As String = "" Implements IZPart.BOMDescription
        ''' <summary>When True, bodies leave out the threaded circles (the profile keeps them).</summary>
        Public Property ThreadedHolesSuppressed As Boolean Implements IZPart.ThreadedHolesSuppressed

        Public Sub GetMaterialName(ByRef pbstrName As String, ByRef pvbUseByOnlyThisPart As Boolean) Implements IZPartProperty.GetMaterialName
            pbstrName = Material : pvbUseByOnlyThisPart = False
        End Sub

        Public Function GetTransformToGlobal() As ZMathMatrix Implements IZSceneElement.GetTransformToGlobal
            Return Placement
        End Function
    End Class

    ''' <summary>A part with sheet-metal stock and bend lines.</summary>
    Public Class SheetMetalPart
        Inherits ScenePart
        Implements IZSheetMetalPart

        Public StockName As String, StockCode As String, Gauge As Integer
        Public StockThickness, KFactor, MinBendRadius, Weight As Double
        ''' <summary>Per bend: x1, y1, x2, y2 (m) and the angle in degrees.</summary>
        Public ReadOnly Bends As New List(Of Double())

        Friend Overrides Sub Load(doc As SceneDoc, lines As List(Of String()))
            Dim L = doc.LengthScale
            For Each ln In lines
                If ln(0) = "stock" Then
                    Dim f = ln(1).Split(";"c)
                    StockName = f(0).Trim() : StockCode = f(1).Trim() : StockThickness = SceneDoc.Num(f(2)) * L
                    KFactor = SceneDoc.Num(f(3)) : MinBendRadius = SceneDoc.Num(f(4)) * L
                    Gauge = CInt(SceneDoc.Num(f(5))) : Weight = SceneDoc.Num(f(6))
                ElseIf ln(0) = "bend" Then
                    Dim w = ln(1).Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    Bends.Add({SceneDoc.Num(w(0)) * L, SceneDoc.Num(w(1)) * L, SceneDoc.Num(w(2)) * L, SceneDoc.Num(w(3)) * L,
                               SceneDoc.Num(w(4)) * doc.AngleScale * 180 / Math.PI})
                End If
            Next
            Depth = StockThickness
            MyBase.Load(doc, lines)
        End Sub

        Public Overrides ReadOnly Property Type As eZElementType
            Get
                Return eZElementType.Z_ELEMENT_SHEETMETAL_PART
            End Get
        End Property

        Public ReadOnly Property Thickness As Double Implements IZSheetMetalPart.Thickness
            Get
                Return StockThickness
            End Get
        End Property

        Public Sub GetStockProperties(ByRef strName As String, ByRef strCode As String, ByRef pfWeight As Double, ByRef plGauge As Integer, ByRef pdThickness As Double, ByRef pdKfactor As Double, ByRef pdMinBendRadius As Double) Implements IZSheetMetalPart.GetStockProperties
            strName = StockName : strCode = StockCode : pfWeight = Weight : plGauge = Gauge
            pdThickness = StockThickness : pdKfactor = KFactor : pdMinBendRadius = MinBendRadius
        End Sub

        ''' <summary>A Double(): 7 values a bend line (x1, y1, z1, x2, y2, z2, angle in degrees), each
        ''' bend given at z=0 and then at z=depth.</summary>
        Public Function GetBendLines() As Object Implements IZSheetMetalPart.GetBendLines
            Dim r As New List(Of Double)
            For Each b In Bends
                For Each z In {0, Depth}
                    r.AddRange({b(0), b(1), z, b(2), b(3), z, b(4)})
                Next
            Next
            Return r.ToArray()
        End Function
    End Class

    ''' <summary>The part's one extrude feature; a selected profile is this feature.</summary>
    Public Class ExtrudeFeature
        Implements IZElement, IZExtrudeFeature

        Public ReadOnly Part As ScenePart
        Private ReadOnly m_profile As Profile

        Public Sub New(part As ScenePart)
            Me.Part = part : m_profile = New Profile(part)
        End Sub

        Public ReadOnly Property Type As eZElementType Implements IZElement.Type
            Get
                Return eZElementType.Z_ELEMENT_FEATURE_EXTRUDE
            End Get
        End Property

        Public Property Name As String = "Extrude" Implements IZElement.Name

        Public ReadOnly Property OwningDoc As IZDoc Implements IZElement.OwningDoc
            Get
                Return Part.Doc
            End Get
        End Property

        Public Function GetParent() As IZElement Implements IZElement.GetParent
            Return Part
        End Function

        Public ReadOnly Property Application As IZBaseApp Implements IZElement.Application
            Get
                Return Part.Doc.App
            End Get
        End Property

        Public ReadOnly Property CrossSection As IZProfile Implements IZExtrudeFeature.CrossSection
            Get
                Return m_profile
            End Get
        End Property
    End Class

    ''' <summary>The part's 2D profile; points are Double() {x, y} in metres, angles radians.</summary>
    Public Class Profile
        Implements IZProfile

        Private ReadOnly m_part As ScenePart

        Public Sub New(part As ScenePart)
            m_part = part
        End Sub

        Private Function C(id As Integer) As Curve2D
            Return m_part.Curves(id - 1)
        End Function

        Public Function GetCurveIds() As Object Implements IZProfile.GetCurveIds
            Return m_part.Curves.ConvertAll(Function(k) k.Id).ToArray()
        End Function

        Public Function GetCurveType(lCrvId As Integer) As eZCurve2DType Implements IZProfile.GetCurveType
            Return C(lCrvId).Kind
        End Function

        Public Sub GetLineData(lCrvId As Integer, ByRef pvarStartPt As Object, ByRef pvarEndPt As Object) Implements IZProfile.GetLineData
            pvarStartPt = C(lCrvId).P(0) : pvarEndPt = C(lCrvId).P(1)
        End Sub

        ''' <summary>Counter-clockwise from the start to the end angle; the end angle is larger.</summary>
        Public Sub GetArcData(lCrvId As Integer, ByRef pvarCenterPt As Object, ByRef pdRadius As Double, ByRef pdStartAngle As Double, ByRef pdEndAngle As Double) Implements IZProfile.GetArcData
            Dim k = C(lCrvId)
            pvarCenterPt = New Double() {k.X1, k.Y1} : pdRadius = k.R : pdStartAngle = k.A0 : pdEndAngle = k.A1
        End Sub

        Public Sub GetCircleData(lCrvId As Integer, ByRef pvarCenterPt As Object, ByRef pdRadius As Double) Implements IZProfile.GetCircleData
            Dim k = C(lCrvId)
            pvarCenterPt = New Double() {k.X1, k.Y1} : pdRadius = k.R
        End Sub

        ''' <summary>Point and unit tangent at t, 0 start .. 1 end (a full turn for circle and ellipse).</summary>
        Public Sub EvaluateCurve(lCrvId As Integer, dPara As Double, ByRef pvarPoint As Object, ByRef pvarDirection As Object) Implements IZProfile.EvaluateCurve
            pvarPoint = C(lCrvId).P(dPara) : pvarDirection = C(lCrvId).Tangent(dPara)
        End Sub
    End Class

    ''' <summary>The extruded body of a part (ids at the top of this file).</summary>
    Public Class Body
        Implements ZBody, IZBodyFace, IZBodyEdge

        Public ReadOnly Depth As Double
        ''' <summary>Closed loops of curves, the outer loop (largest area) first.</summary>
        Public ReadOnly Loops As New List(Of List(Of Curve2D))
        Private ReadOnly m_area As New List(Of Double)   ' signed loop areas (> 0 counter-clockwise)
        Private ReadOnly m_at As New Dictionary(Of Integer, Integer())   ' curve id -> {loop, index}

        Public Sub New(part As ScenePart)
            Depth = part.Depth
            Dim pending = part.Curves.FindAll(Function(k) Not (k.Threaded AndAlso part.ThreadedHolesSuppressed))
            Dim chains = Function(k As Curve2D) k.Kind = eZCurve2DType.Z_CURVE2D_LINE OrElse k.Kind = eZCurve2DType.Z_CURVE2D_ARC
            Dim near = Function(a As Double(), b As Double()) Math.Abs(a(0) - b(0)) + Math.Abs(a(1) - b(1)) < 0.000001
            While pending.Count > 0
                Dim lp As New List(Of Curve2D) From {pending(0)}
                pending.RemoveAt(0)
                While chains(lp(0)) AndAlso Not near(lp(lp.Count - 1).P(1), lp(0).P(0))
                    Dim e = lp(lp.Count - 1).P(1)
                    Dim nx = pending.Find(Function(k) chains(k) AndAlso near(k.P(0), e))
                    If nx Is Nothing Then Exit While
                    lp.Add(nx) : pending.Remove(nx)
                End While
                Dim a = 0.0
                For Each k In lp : a += k.AreaTerm() : Next
                Dim i = If(m_area.Count > 0 AndAlso Math.Abs(a) <= Math.Abs(m_area(0)), Loops.Count, 0)
                Loops.Insert(i, lp) : m_area.Insert(i, a)
            End While
            For i = 0 To Loops.Count - 1
                For j = 0 To Loops(i).Count - 1 : m_at(Loops(i)(j).Id) = {i, j} : Next
            Next
        End Sub

        Private Function Side(faceId As Integer) As Curve2D
            Return Loops(m_at(faceId - 2)(0))(m_at(faceId - 2)(1))
        End Function

        ''' <summary>The curve after curve k in its loop.</summary>
        Private Function NextOf(k As Curve2D) As Curve2D
            Dim lp = Loops(m_at(k.Id)(0))
            Return lp((m_at(k.Id)(1) + 1) Mod lp.Count)
        End Function

        Public Function GetFaceIds() As Object Implements ZBody.GetFaceIds
            Dim r As New List(Of Integer) From {1, 2}
            For Each lp In Loops
                For Each k In lp : r.Add(k.Id + 2) : Next
            Next
            Return r.ToArray()
        End Function

        Public Function GetFaceArea(lFaceId As Integer) As Double Implements ZBody.GetFaceArea
            If lFaceId > 2 Then Return Side(lFaceId).Length() * Depth
            Dim a = Math.Abs(m_area(0))
            For i = 1 To m_area.Count - 1 : a -= Math.Abs(m_area(i)) : Next
            Return a
        End Function

        ''' <summary>Caps: centre of the outer loop's bounding box; sides: curve middle at half depth,
        ''' normal pointing away from the material.</summary>
        Public Sub GetFaceMidInfo(lFaceId As Integer, ByRef ppiMidPt As ZMathPoint, ByRef ppiMidDir As ZMathVector) Implements IZBodyFace.GetFaceMidInfo
            If lFaceId <= 2 Then
                Dim x0 = Double.MaxValue, y0 = Double.MaxValue, x1 = Double.MinValue, y1 = Double.MinValue
                For Each k In Loops(0)
                    For i = 0 To 360
                        Dim q = k.P(i / 360)
                        x0 = Math.Min(x0, q(0)) : y0 = Math.Min(y0, q(1)) : x1 = Math.Max(x1, q(0)) : y1 = Math.Max(y1, q(1))
                    Next
                Next
                ppiMidPt = New MathPoint((x0 + x1) / 2, (y0 + y1) / 2, If(lFaceId = 1, 0, Depth))
                ppiMidDir = New MathVector(0, 0, If(lFaceId = 1, -1, 1))
                Return
            End If
            Dim c = Side(lFaceId), p = c.P(0.5), d = c.Tangent(0.5)
            Dim li = m_at(c.Id)(0), s = If((li = 0) = (m_area(li) > 0), 1, -1)
            ppiMidPt = New MathPoint(p(0), p(1), Depth / 2)
            ppiMidDir = New MathVector(s * d(1), -s * d(0), 0)
        End Sub

        Public ReadOnly Property SurfaceType(lFaceId As Integer) As eZSurfaceType Implements IZBodyFace.SurfaceType
            Get
                If lFaceId <= 2 Then Return eZSurfaceType.Z_SURFACE_PLANE
                Select Case Side(lFaceId).Kind
                    Case eZCurve2DType.Z_CURVE2D_LINE : Return eZSurfaceType.Z_SURFACE_PLANE
                    Case eZCurve2DType.Z_CURVE2D_ELLIPSE : Return eZSurfaceType.Z_SURFACE_ELLIPSE_CYL
                    Case Else : Return eZSurfaceType.Z_SURFACE_CYLINDER
                End Select
            End Get
        End Property

        ''' <summary>Cap: its outer loop's edges. Line side: bottom, vertical at end, top, vertical at
        ''' start. Other sides: bottom, top.</summary>
        Public Function GetOuterEdgeIds(lFaceId As Integer) As Object Implements IZBodyFace.GetOuterEdgeIds
            If lFaceId <= 2 Then Return Loops(0).ConvertAll(Function(k) 3 * k.Id - 3 + lFaceId).ToArray()
            Dim c = Side(lFaceId)
            If c.Kind = eZCurve2DType.Z_CURVE2D_LINE Then Return New Integer() {3 * c.Id - 2, 3 * NextOf(c).Id, 3 * c.Id - 1, 3 * c.Id}
            Return New Integer() {3 * c.Id - 2, 3 * c.Id - 1}
        End Function

        ''' <summary>Cap: the edges of all inner loops in one array. Sides: none.</summary>
        Public Function GetInnerEdgeIds(lFaceId As Integer) As Object Implements IZBodyFace.GetInnerEdgeIds
            Dim r As New List(Of Integer)
            For i = 1 To If(lFaceId <= 2, Loops.Count - 1, 0)
                For Each k In Loops(i) : r.Add(3 * k.Id - 3 + lFaceId) : Next
            Next
            Return r.ToArray()
        End Function

        Private Function EdgeCurve(id As Integer) As Curve2D
            Return Loops(m_at((id + 2) \ 3)(0))(m_at((id + 2) \ 3)(1))
        End Function

        ''' <summary>Point of edge id at t in 0..1.</summary>
        Friend Function EdgePoint(id As Integer, t As Double) As Double()
            Dim c = EdgeCurve(id), m = (id + 2) Mod 3
            Dim p = c.P(If(m = 2, 0, t))
            Return {p(0), p(1), If(m = 2, t * Depth, m * Depth)}
        End Function

        Private Sub EdgeInfo(id As Integer, t As Double, ByRef pt As ZMathPoint, ByRef dir As ZMathVector)
            Dim p = EdgePoint(id, t)
            pt = New MathPoint(p(0), p(1), p(2))
            If (id + 2) Mod 3 = 2 Then dir = New MathVector(0, 0, 1) : Return
            Dim d = EdgeCurve(id).Tangent(t)
            dir = New MathVector(d(0), d(1), 0)
        End Sub

        Public Sub GetEdgeStartInfo(lEdgeID As Integer, ByRef ppiStartPt As ZMathPoint, ByRef ppiStartDir As ZMathVector) Implements IZBodyEdge.GetEdgeStartInfo
            EdgeInfo(lEdgeID, 0, ppiStartPt, ppiStartDir)
        End Sub

        Public Sub GetEdgeMidInfo(lEdgeID As Integer, ByRef ppiMidPt As ZMathPoint, ByRef ppiMidDir As ZMathVector) Implements IZBodyEdge.GetEdgeMidInfo
            EdgeInfo(lEdgeID, 0.5, ppiMidPt, ppiMidDir)
        End Sub

        Public Sub GetEdgeEndInfo(lEdgeID As Integer, ByRef ppiEndPt As ZMathPoint, ByRef ppiEndDir As ZMathVector) Implements IZBodyEdge.GetEdgeEndInfo
            EdgeInfo(lEdgeID, 1, ppiEndPt, ppiEndDir)
        End Sub

        Public ReadOnly Property CurveType(lEdgeID As Integer) As eZCurve3DType Implements IZBodyEdge.CurveType
            Get
                ' The 2D and 3D enums share the values of line, circle, arc and ellipse.
                Return If((lEdgeID + 2) Mod 3 = 2, eZCurve3DType.Z_CURVE3D_LINE, CType(EdgeCurve(lEdgeID).Kind, eZCurve3DType))
            End Get
        End Property

        Public Function GetEdge(lEdgeID As Integer) As ZEdge Implements IZBodyEdge.GetEdge
            Return New Edge(Me, lEdgeID)
        End Function
    End Class

    ''' <summary>An edge's curve, parameter 0..1 from start to end; derivatives by differences.</summary>
    Public Class Edge
        Implements ZEdge

        Private ReadOnly m_body As Body, m_id As Integer

        Public Sub New(body As Body, id As Integer)
            m_body = body : m_id = id
        End Sub

        Public Sub Evaluate(dPara As Double, Optional ByRef ppiPoint As ZMathPoint = Nothing, Optional ByRef ppiFirstDerivative As ZMathVector = Nothing, Optional ByRef ppiSecondDerivative As ZMathVector = Nothing) Implements IZEdgeCurve.Evaluate
            Const h = 0.0001
            Dim a = m_body.EdgePoint(m_id, dPara - h), p = m_body.EdgePoint(m_id, dPara), b = m_body.EdgePoint(m_id, dPara + h)
            ppiPoint = New MathPoint(p(0), p(1), p(2))
            ppiFirstDerivative = New MathVector((b(0) - a(0)) / (2 * h), (b(1) - a(1)) / (2 * h), (b(2) - a(2)) / (2 * h))
            ppiSecondDerivative = New MathVector((b(0) - 2 * p(0) + a(0)) / (h * h), (b(1) - 2 * p(1) + a(1)) / (h * h), (b(2) - 2 * p(2) + a(2)) / (h * h))
        End Sub

        Public Sub GetParameterRange(ByRef pdStartPara As Double, ByRef pdEndPara As Double) Implements IZEdgeCurve.GetParameterRange
            pdStartPara = 0 : pdEndPara = 1
        End Sub
    End Class
End Namespace
