' Stand-in for CadLib's WW.Cad.Drawing (GraphicsConfig, GDI.GDIGraphics3D, PdfExporter): only the members IxlaNix and BelmeTia call.
Imports System.Drawing.Drawing2D
Imports GdiColor = System.Drawing.Color
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports WW.Math
Imports WW.Cad.Base
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables

Namespace WW.Cad.Drawing

Public Class GraphicsConfig
    Friend ReadOnly BackColor As GdiColor
    ''' <summary>When set, every entity is drawn in this colour.</summary>
    Public Property FixedForegroundColor As WW.Drawing.ArgbColor?
    ''' <summary>Segments of a full circle (arcs get their share).</summary>
    Public Property NoOfArcLineSegments As Integer = 64
    Public Property NoOfSplineLineSegments As Integer = 64
    ''' <summary>Draw colour index 7 black on a light back colour and white on a dark one.</summary>
    Public Property CorrectColorForBackgroundColor As Boolean

    Public Shared ReadOnly BlackBackgroundCorrectForBackColor As New GraphicsConfig(GdiColor.Black) With {.CorrectColorForBackgroundColor = True}

    Public Sub New(backColor As GdiColor)
        Me.BackColor = backColor
    End Sub
End Class

''' <summary>A polyline (one point: a dot) or, with Text, its base, base+baseline and base+up (text height long).</summary>
Friend Class Drawable
    Public Color As GdiColor
    Public Points As Point3D()
    Public Text As String
End Class

''' <summary>Writes a one-page vector PDF of the model space.</summary>
Public NotInheritable Class PdfExporter
    ''' <summary>Fits model space into a landscape page ("A4", "A3", "A2" or "A1") with a 10 mm margin.</summary>
    Public Shared Sub Write(path As String, model As DxfModel, paperSize As String)
        Dim w, h As Double
        Select Case If(paperSize, "").Trim().ToUpperInvariant()
            Case "A4" : w = 842 : h = 595
            Case "A3" : w = 1191 : h = 842
            Case "A2" : w = 1684 : h = 1191
            Case "A1" : w = 2384 : h = 1684
            Case Else : Throw New ArgumentException("Paper size must be A4, A3, A2 or A1.", NameOf(paperSize))
        End Select
        Dim gfx As New GDI.GDIGraphics3D(New GraphicsConfig(GdiColor.White) With {.CorrectColorForBackgroundColor = True})
        gfx.CreateDrawables(model)
        Dim b As New Bounds3D()
        gfx.BoundingBox(b, Matrix4D.Identity)
        Const margin = 28.35
        Dim t = DxfUtil.GetScaleTransform(b.Corner1, b.Corner2, b.Center, New Point3D(margin, margin, 0),
                                          New Point3D(w - margin, h - margin, 0), New Point3D(w / 2, h / 2, 0))

        Dim s As New StringBuilder("1 J 1 j 0.5 w" & vbLf)
        For Each d In gfx.Drawables
            Dim p = d.Points.Select(Function(q) t.Transform(q)).ToArray()
            Dim rgb = F(d.Color.R / 255, d.Color.G / 255, d.Color.B / 255)
            ' Every text is set in the standard Helvetica font whatever its text style, while the
            ' library draws each text in the font of its text style.
            If d.Text IsNot Nothing Then ' Helvetica's cap height is 0.718 em; the text height is the cap height.
                Dim k = 1 / 0.718
                s.Append($"{rgb} rg BT /F1 1 Tf {F(k * (p(1).X - p(0).X), k * (p(1).Y - p(0).Y), k * (p(2).X - p(0).X), k * (p(2).Y - p(0).Y), p(0).X, p(0).Y)} Tm ({Esc(d.Text)}) Tj ET{vbLf}")
            ElseIf p.Length = 1 Then
                s.Append($"{rgb} rg {F(p(0).X - 0.75, p(0).Y - 0.75)} 1.5 1.5 re f{vbLf}")
            Else
                s.Append($"{rgb} RG {F(p(0).X, p(0).Y)} m")
                For k = 1 To p.Length - 1
                    s.Append($" {F(p(k).X, p(k).Y)} l")
                Next
                s.Append(" S" & vbLf)
            End If
        Next

        Dim content = s.ToString()
        Dim objs = {"<< /Type /Catalog /Pages 2 0 R >>",
                    "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                    $"<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {F(w, h)}] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
                    "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
                    $"<< /Length {content.Length} >>{vbLf}stream{vbLf}{content}endstream"}
        Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i = 0 To objs.Length - 1
            offsets.Add(pdf.Length)
            pdf.Append($"{i + 1} 0 obj{vbLf}{objs(i)}{vbLf}endobj{vbLf}")
        Next
        Dim xref = pdf.Length
        pdf.Append($"xref{vbLf}0 {objs.Length + 1}{vbLf}0000000000 65535 f {vbLf}")
        For Each o In offsets
            pdf.Append(o.ToString("D10")).Append(" 00000 n ").Append(vbLf)
        Next
        pdf.Append($"trailer{vbLf}<< /Size {objs.Length + 1} /Root 1 0 R >>{vbLf}startxref{vbLf}{xref}{vbLf}%%EOF{vbLf}")
        System.IO.File.WriteAllText(path, pdf.ToString(), Encoding.GetEncoding(28591))
    End Sub

    Private Shared Function F(ParamArray v As Double()) As String
        Return String.Join(" ", v.Select(Function(x) x.ToString("0.###", CultureInfo.InvariantCulture)))
    End Function

    ''' <summary>PDF string literal body (the file is Latin-1, so other characters become "?").</summary>
    Private Shared Function Esc(text As String) As String
        Return text.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
    End Function
End Class

End Namespace

Namespace WW.Cad.Drawing.GDI

''' <summary>Flattens a model into coloured polylines and texts and draws them with GDI+.</summary>
Public Class GDIGraphics3D
    Private ReadOnly m_Config As GraphicsConfig
    Private m_Layer0 As DxfLayer
    Friend ReadOnly Drawables As New List(Of Drawable)

    ''' <summary>Model to screen pixels, used by Draw.</summary>
    Public Property To2DTransform As Matrix4D = Matrix4D.Identity

    Public Sub New(config As GraphicsConfig)
        m_Config = config
    End Sub

    Public Sub CreateDrawables(model As DxfModel)
        Build(model, model.Entities)
    End Sub

    ''' <summary>Builds the drawables of the layout's (paper-space) entities; viewport is ignored.</summary>
    Public Sub CreateDrawables(model As DxfModel, layout As DxfLayout, viewport As Object)
        Build(model, If(layout, model.ActiveLayout).Entities)
    End Sub

    Private Sub Build(model As DxfModel, entities As List(Of DxfEntity))
        Drawables.Clear()
        m_Layer0 = model.GetLayer("0")
        Add(entities, Matrix4D.Identity, Nothing, ToColor(Color.CreateFromColorIndex(7)), 0)
    End Sub

    ''' <summary>Extends bounds by every drawable point, transformed.</summary>
    Public Sub BoundingBox(bounds As Bounds3D, transform As Matrix4D)
        For Each d In Drawables
            For Each p In d.Points
                bounds.Update(transform.Transform(p))
            Next
            If d.Text IsNot Nothing Then ' far corner, estimating glyphs 0.75 of the height wide
                Dim p = d.Points, k = 0.75 * d.Text.Length
                bounds.Update(transform.Transform(New Point3D(p(2).X + k * (p(1).X - p(0).X), p(2).Y + k * (p(1).Y - p(0).Y), p(2).Z + k * (p(1).Z - p(0).Z))))
            End If
        Next
    End Sub

    Private Sub Add(entities As List(Of DxfEntity), m As Matrix4D, parentLayer As DxfLayer, blockColor As GdiColor, depth As Integer)
        If depth > 32 Then Return
        For Each e In entities
            If e Is Nothing OrElse Not e.Visible Then Continue For
            Dim layer = If(e.Layer, m_Layer0)
            If parentLayer IsNot Nothing AndAlso layer.Name = "0" Then layer = parentLayer ' block content on layer 0 follows the insert
            If Not layer.Enabled Then Continue For
            Dim c As GdiColor
            If m_Config.FixedForegroundColor.HasValue Then
                c = GdiColor.FromArgb(m_Config.FixedForegroundColor.Value.Argb)
            ElseIf e.Color.Kind = 0 Then
                c = ToColor(layer.Color)
            ElseIf e.Color.Kind = 1 Then
                c = blockColor
            Else
                c = ToColor(e.Color.Color)
            End If

            If TypeOf e Is DxfLine Then
                Dim l = DirectCast(e, DxfLine)
                Poly(m, c, l.Start, l.End)
            ElseIf TypeOf e Is DxfCircle Then
                Dim ci = DirectCast(e, DxfCircle)
                Poly(m, c, ArcPoints(ci.Center, ci.Radius, 0, 2 * System.Math.PI))
            ElseIf TypeOf e Is DxfArc Then
                Dim a = DirectCast(e, DxfArc), sweep = a.EndAngle - a.StartAngle
                While sweep <= 0 : sweep += 2 * System.Math.PI : End While
                While sweep > 2 * System.Math.PI : sweep -= 2 * System.Math.PI : End While
                Poly(m, c, ArcPoints(a.Center, a.Radius, a.StartAngle, sweep))
            ElseIf TypeOf e Is DxfLwPolyline Then
                Dim pl = DirectCast(e, DxfLwPolyline)
                ' Vertices are bare points, so every segment here is straight, the closing one
                ' included. The library's lightweight polyline vertices carry bulges, which it
                ' draws as arcs.
                Dim pts = pl.Vertices.Select(Function(v) New Point3D(v.X, v.Y, 0)).ToList()
                If pl.Closed AndAlso pts.Count > 2 Then pts.Add(pts(0))
                If pts.Count > 0 Then Poly(m, c, pts.ToArray())
            ElseIf TypeOf e Is DxfLeader Then
                Dim ld = DirectCast(e, DxfLeader)
                If ld.Vertices.Count > 0 Then Poly(m, c, ld.Vertices.ToArray())
            ElseIf TypeOf e Is DxfPoint Then
                Poly(m, c, DirectCast(e, DxfPoint).Position)
            ElseIf TypeOf e Is DxfText Then
                Dim t = DirectCast(e, DxfText), p = t.Position
                ' The position is always taken as the left end of the baseline, and glyphs keep
                ' their natural width. The library's texts also carry an alignment and a width
                ' factor that move and stretch them; this stub neither stores nor applies either.
                Dim dx = t.Height * System.Math.Cos(t.Rotation), dy = t.Height * System.Math.Sin(t.Rotation)
                Drawables.Add(New Drawable With {.Color = c, .Text = t.Text, .Points = {m.Transform(p),
                    m.Transform(New Point3D(p.X + dx, p.Y + dy, p.Z)), m.Transform(New Point3D(p.X - dy, p.Y + dx, p.Z))}})
            ElseIf TypeOf e Is DxfInsert Then
                ' Exactly one copy of the block is drawn per insert. The library's inserts can
                ' also carry attribute texts and row/column arrays, which this stub neither stores
                ' nor draws.
                Dim i = DirectCast(e, DxfInsert)
                If i.Block Is Nothing Then Continue For
                Dim ip = i.InsertionPoint, bp = i.Block.BasePoint, s = i.ScaleFactor
                Dim mm = m * Transformation4D.Translation(ip.X, ip.Y, ip.Z) * Transformation4D.RotateZ(i.Rotation) *
                    Transformation4D.Scaling(s.X, s.Y, s.Z) * Transformation4D.Translation(-bp.X, -bp.Y, -bp.Z)
                Add(i.Block.Entities, mm, layer, c, depth + 1)
            ElseIf TypeOf e Is DxfDimension Then
                Dim dm = DirectCast(e, DxfDimension)
                If dm.Block IsNot Nothing Then Add(dm.Block.Entities, m, layer, c, depth + 1)
            End If
        Next
    End Sub

    Private Sub Poly(m As Matrix4D, c As GdiColor, ParamArray pts As Point3D())
        Drawables.Add(New Drawable With {.Color = c, .Points = pts.Select(Function(p) m.Transform(p)).ToArray()})
    End Sub

    Private Function ArcPoints(center As Point3D, r As Double, start As Double, sweep As Double) As Point3D()
        Dim full = If(m_Config.NoOfArcLineSegments > 0, m_Config.NoOfArcLineSegments, 64)
        Dim n = System.Math.Max(4, CInt(System.Math.Ceiling(full * sweep / (2 * System.Math.PI))))
        Dim pts(n) As Point3D
        For k = 0 To n
            Dim a = start + sweep * k / n
            pts(k) = New Point3D(center.X + r * System.Math.Cos(a), center.Y + r * System.Math.Sin(a), center.Z)
        Next
        Return pts
    End Function

    ''' <summary>Palette/true colour; index 7 follows the back colour when CorrectColorForBackgroundColor.</summary>
    Private Function ToColor(col As Color) As GdiColor
        If Not col.IsRgb AndAlso col.ColorIndex = 7 AndAlso m_Config.CorrectColorForBackgroundColor Then
            Dim b = m_Config.BackColor
            Return If(0.299 * b.R + 0.587 * b.G + 0.114 * b.B < 128, GdiColor.White, GdiColor.Black)
        End If
        Return GdiColor.FromArgb(col.ToArgb())
    End Function

    ''' <summary>Draws the drawables through To2DTransform, clipped to rect.</summary>
    Public Sub Draw(g As Graphics, rect As Rectangle)
        Dim state = g.Save()
        Dim baseT = g.Transform
        Dim pens As New Dictionary(Of Integer, Pen)
        ' Texts use the generic sans-serif family here rather than the font of their text style,
        ' as the library uses.
        Dim fam = FontFamily.GenericSansSerif
        Const em = 100.0F, cap = em * 0.72F
        Dim ascent = em * fam.GetCellAscent(FontStyle.Regular) / fam.GetEmHeight(FontStyle.Regular)
        Dim font As New Font(fam, em, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim t = To2DTransform
        Try
            g.SetClip(rect, CombineMode.Intersect)
            For Each d In Drawables
                Dim pts = d.Points.Select(Function(p) t.TransformTo2D(p)).Select(Function(q) New PointF(CSng(q.X), CSng(q.Y))).ToArray()
                If d.Text IsNot Nothing Then
                    Dim ux = pts(1).X - pts(0).X, uy = pts(1).Y - pts(0).Y, vx = pts(2).X - pts(0).X, vy = pts(2).Y - pts(0).Y
                    If d.Text = "" OrElse vx * vx + vy * vy < 1 OrElse System.Math.Abs(ux * vy - uy * vx) < 0.001 Then Continue For
                    ' Glyph pixels (y down, baseline at 0) -> screen: x along the baseline, y against the up vector.
                    Using mtx As New Matrix(ux / cap, uy / cap, -vx / cap, -vy / cap, pts(0).X, pts(0).Y), br As New SolidBrush(d.Color)
                        mtx.Multiply(baseT, MatrixOrder.Append)
                        g.Transform = mtx
                        g.DrawString(d.Text, font, br, 0, -ascent, StringFormat.GenericTypographic)
                        g.Transform = baseT
                    End Using
                ElseIf pts.Length = 1 Then
                    Using br As New SolidBrush(d.Color)
                        g.FillRectangle(br, pts(0).X - 1, pts(0).Y - 1, 3, 3)
                    End Using
                Else
                    Dim pen As Pen = Nothing
                    If Not pens.TryGetValue(d.Color.ToArgb(), pen) Then
                        pen = New Pen(d.Color, 1)
                        pens.Add(d.Color.ToArgb(), pen)
                    End If
                    g.DrawLines(pen, pts)
                End If
            Next
        Finally
            For Each p In pens.Values
                p.Dispose()
            Next
            font.Dispose()
            baseT.Dispose()
            g.Restore(state)
        End Try
    End Sub
End Class

End Namespace
