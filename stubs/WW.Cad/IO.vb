' Stand-in for CadLib's WW.Cad.IO (DxfReader, DxfWriter, DwgReader): only the members IxlaNix and BelmeTia call.
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions
Imports WW.Math
Imports WW.Cad.Model
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables

Namespace WW.Cad.IO

''' <summary>Reads ASCII DXF: layers, blocks and the entity types of WW.Cad.Model.Entities.</summary>
Public NotInheritable Class DxfReader
    ''' <summary>One DXF object: its type (the value of group 0) and the groups that follow it.</summary>
    Private Class Rec
        Public Type As String
        Public ReadOnly Groups As New List(Of KeyValuePair(Of Integer, String))

        Public Function Str(code As Integer, Optional def As String = Nothing) As String
            For Each g In Groups
                If g.Key = code Then Return g.Value
            Next
            Return def
        End Function
        Public Function Dbl(code As Integer, Optional def As Double = 0) As Double
            Dim s = Str(code)
            Return If(s Is Nothing, def, ParseD(s))
        End Function
        Public Function Int(code As Integer, Optional def As Integer = 0) As Integer
            Return CInt(System.Math.Round(Dbl(code, def)))
        End Function
        Public Function Pt(code As Integer) As Point3D
            Return New Point3D(Dbl(code), Dbl(code + 10), Dbl(code + 20))
        End Function
        ''' <summary>Repeated points: each group code starts a point, code+10 and code+20 give its Y and Z.</summary>
        Public Function Pts(code As Integer) As List(Of Point3D)
            Dim list As New List(Of Point3D)
            For Each g In Groups
                If g.Key = code Then list.Add(New Point3D(ParseD(g.Value), 0, 0))
                If list.Count = 0 OrElse (g.Key <> code + 10 AndAlso g.Key <> code + 20) Then Continue For
                Dim v = list(list.Count - 1)
                If g.Key = code + 10 Then v.Y = ParseD(g.Value) Else v.Z = ParseD(g.Value)
                list(list.Count - 1) = v
            Next
            Return list
        End Function
    End Class

    Public Shared Function Read(path As String) As DxfModel
        ' Only ASCII DXF is parsed here, as code/value line pairs. A binary DXF fails the
        ' group-code parse at its first line and throws InvalidDataException, while CadLib's
        ' DxfReader also reads binary DXF.
        Dim lines = ReadText(path).Split(ChrW(10))
        Dim recs As New List(Of Rec)
        For i = 0 To lines.Length - 2 Step 2
            Dim codeText = lines(i).Trim()
            If codeText = "" AndAlso i >= lines.Length - 3 Then Exit For
            Dim code As Integer
            If Not Integer.TryParse(codeText, code) Then Throw New System.IO.InvalidDataException("Invalid DXF group code at line " & (i + 1) & ".")
            Dim value = lines(i + 1).TrimEnd(ChrW(13))
            If code = 0 Then
                recs.Add(New Rec With {.Type = value.Trim().ToUpperInvariant()})
            ElseIf recs.Count > 0 Then
                recs(recs.Count - 1).Groups.Add(New KeyValuePair(Of Integer, String)(code, value))
            End If
        Next

        Dim model As New DxfModel()
        Dim blockRefs As New Dictionary(Of DxfEntity, String)
        Dim section = "", table = ""
        Dim block As DxfBlock = Nothing
        For Each r In recs
            Select Case r.Type
                Case "SECTION" : section = r.Str(2, "").Trim().ToUpperInvariant()
                Case "ENDSEC" : section = ""
                Case "EOF" : Exit For
                Case "TABLE" : table = r.Str(2, "").Trim().ToUpperInvariant()
                Case "ENDTAB" : table = ""
                Case "BLOCK"
                    block = New DxfBlock(r.Str(2, "").Trim()) With {.Flags = r.Int(70), .BasePoint = r.Pt(10), .ExternalReferencePath = r.Str(1)}
                    model.Blocks.Add(block)
                Case "ENDBLK" : block = Nothing
                Case Else
                    If section = "TABLES" AndAlso table = "LAYER" AndAlso r.Type = "LAYER" Then
                        Dim l = model.GetLayer(r.Str(2, "0").Trim())
                        Dim ci = r.Int(62, 7)
                        l.Enabled = ci >= 0
                        l.Color = If(r.Str(420) IsNot Nothing, Color.CreateFromRgb(r.Int(420)), Color.CreateFromColorIndex(CShort(System.Math.Abs(ci))))
                    ElseIf section = "ENTITIES" OrElse (section = "BLOCKS" AndAlso block IsNot Nothing) Then
                        Dim e = ParseEntity(r, model, blockRefs)
                        If e Is Nothing Then Continue For
                        If block IsNot Nothing Then
                            block.Entities.Add(e)
                        ElseIf r.Int(67) = 1 Then
                            model.ActiveLayout.Entities.Add(e)
                        Else
                            model.Entities.Add(e)
                        End If
                    End If
            End Select
        Next

        For Each kv In blockRefs
            Dim b = model.GetBlock(kv.Value)
            If TypeOf kv.Key Is DxfInsert Then DirectCast(kv.Key, DxfInsert).Block = b Else DirectCast(kv.Key, DxfDimension).Block = b
        Next
        Return model
    End Function

    ''' <summary>UTF-8 if valid, else Latin-1.</summary>
    Private Shared Function ReadText(path As String) As String
        Dim bytes = System.IO.File.ReadAllBytes(path)
        Try
            Return New UTF8Encoding(False, True).GetString(bytes).TrimStart(ChrW(&HFEFF))
        Catch ex As DecoderFallbackException
            Return Encoding.GetEncoding(28591).GetString(bytes)
        End Try
    End Function

    ''' <summary>Replacements of %%d, %%c, %%p, %%u, %%o, %%%.</summary>
    Private Shared ReadOnly ControlCodes As String() = {"°", "Ø", "±", "", "", "%"}

    Private Shared Function ParseEntity(r As Rec, model As DxfModel, blockRefs As Dictionary(Of DxfEntity, String)) As DxfEntity
        Dim deg = System.Math.PI / 180
        Dim e As DxfEntity
        Select Case r.Type
            Case "LINE" : e = New DxfLine(r.Pt(10), r.Pt(11))
            Case "CIRCLE" : e = New DxfCircle(r.Pt(10), r.Dbl(40))
            Case "ARC" : e = New DxfArc(r.Pt(10), r.Dbl(40), r.Dbl(50) * deg, r.Dbl(51) * deg)
            Case "POINT" : e = New DxfPoint(r.Pt(10))
            Case "TEXT"
                Dim text = Regex.Replace(r.Str(1, ""), "%%([dcpuo%])", Function(m) ControlCodes("dcpuo%".IndexOf(Char.ToLowerInvariant(m.Value(2)))), RegexOptions.IgnoreCase)
                e = New DxfText(text, r.Pt(10), r.Dbl(40, 1)) With {.Rotation = r.Dbl(50) * deg}
            Case "LWPOLYLINE"
                Dim p As New DxfLwPolyline() With {.Closed = (r.Int(70) And 1) <> 0}
                p.Vertices.AddRange(r.Pts(10).Select(Function(q) New Point2D(q.X, q.Y)))
                e = p
            Case "LEADER"
                Dim ld As New DxfLeader()
                ld.Vertices.AddRange(r.Pts(10))
                e = ld
            Case "INSERT"
                e = New DxfInsert() With {.InsertionPoint = r.Pt(10), .Rotation = r.Dbl(50) * deg,
                    .ScaleFactor = New Vector3D(r.Dbl(41, 1), r.Dbl(42, 1), r.Dbl(43, 1))}
                blockRefs(e) = r.Str(2, "").Trim()
            Case "DIMENSION"
                e = New DxfDimension()
                blockRefs(e) = r.Str(2, "").Trim()
            Case Else
                ' Every other entity type, such as MTEXT, SPLINE or HATCH, is dropped here and
                ' never reaches the model. CadLib's reader loads these into their own entity
                ' classes instead.
                Return Nothing
        End Select
        e.Layer = model.GetLayer(r.Str(8, "0").Trim())
        If r.Str(420) IsNot Nothing Then
            e.Color = EntityColor.CreateFromRgb(r.Int(420))
        ElseIf r.Str(62) IsNot Nothing Then
            e.Color = EntityColor.CreateFromColorIndex(CShort(System.Math.Abs(r.Int(62))))
        End If
        e.Visible = r.Int(60) = 0
        Return e
    End Function

    Friend Shared Function ParseD(s As String) As Double
        Return Double.Parse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>Writes an ASCII DXF (LAYER table, BLOCKS, ENTITIES) that DxfReader reads back.</summary>
Public NotInheritable Class DxfWriter
    Public Shared Sub Write(path As String, model As DxfModel)
        Dim sb As New StringBuilder()
        Dim w As Action(Of Integer, Object) =
            Sub(code, value)
                Dim s = If(TypeOf value Is Double, DirectCast(value, Double).ToString("R", CultureInfo.InvariantCulture), Convert.ToString(value, CultureInfo.InvariantCulture))
                sb.Append(code.ToString().PadLeft(3)).Append(vbLf).Append(s).Append(vbLf)
            End Sub
        Dim pt As Action(Of Integer, Point3D) = Sub(code, p)
                                                    w(code, p.X) : w(code + 10, p.Y) : w(code + 20, p.Z)
                                                End Sub

        w(0, "SECTION") : w(2, "TABLES") : w(0, "TABLE") : w(2, "LAYER") : w(70, model.Layers.Count)
        For Each l In model.Layers
            w(0, "LAYER") : w(2, l.Name) : w(70, 0)
            w(62, CInt(l.Color.ColorIndex) * If(l.Enabled, 1, -1))
            If l.Color.IsRgb Then w(420, l.Color.ToArgb() And &HFFFFFF)
            w(6, "CONTINUOUS")
        Next
        w(0, "ENDTAB") : w(0, "ENDSEC")

        w(0, "SECTION") : w(2, "BLOCKS")
        For Each b In model.Blocks
            w(0, "BLOCK") : w(8, "0") : w(2, b.Name) : w(70, b.Flags) : pt(10, b.BasePoint) : w(3, b.Name)
            If b.IsExternalReference Then w(1, If(b.ExternalReferencePath, ""))
            If Not b.IsExternalReference Then WriteEntities(b.Entities, False, w, pt)
            w(0, "ENDBLK") : w(8, "0")
        Next
        w(0, "ENDSEC")

        w(0, "SECTION") : w(2, "ENTITIES")
        WriteEntities(model.Entities, False, w, pt)
        WriteEntities(model.ActiveLayout.Entities, True, w, pt)
        w(0, "ENDSEC") : w(0, "EOF")
        System.IO.File.WriteAllText(path, sb.ToString(), New UTF8Encoding(False))
    End Sub

    Private Shared Sub WriteEntities(entities As List(Of DxfEntity), paper As Boolean, w As Action(Of Integer, Object), pt As Action(Of Integer, Point3D))
        Dim deg = 180 / System.Math.PI
        For Each e In entities
            w(0, e.EntityType) : w(8, If(e.Layer Is Nothing, "0", e.Layer.Name))
            If paper Then w(67, 1)
            If Not e.Visible Then w(60, 1)
            If e.Color.Kind = 1 Then
                w(62, 0)
            ElseIf Not e.Color.Kind = 0 Then
                w(62, CInt(e.Color.Color.ColorIndex))
                If e.Color.Color.IsRgb Then w(420, e.Color.Color.ToArgb() And &HFFFFFF)
            End If
            If TypeOf e Is DxfLine Then
                Dim l = DirectCast(e, DxfLine) : pt(10, l.Start) : pt(11, l.End)
            ElseIf TypeOf e Is DxfCircle Then
                Dim c = DirectCast(e, DxfCircle) : pt(10, c.Center) : w(40, c.Radius)
            ElseIf TypeOf e Is DxfArc Then
                Dim a = DirectCast(e, DxfArc) : pt(10, a.Center) : w(40, a.Radius) : w(50, a.StartAngle * deg) : w(51, a.EndAngle * deg)
            ElseIf TypeOf e Is DxfPoint Then
                pt(10, DirectCast(e, DxfPoint).Position)
            ElseIf TypeOf e Is DxfText Then
                Dim t = DirectCast(e, DxfText) : pt(10, t.Position) : w(40, t.Height) : w(1, t.Text) : w(50, t.Rotation * deg)
            ElseIf TypeOf e Is DxfLwPolyline Then
                Dim p = DirectCast(e, DxfLwPolyline) : w(90, p.Vertices.Count) : w(70, If(p.Closed, 1, 0))
                For Each v In p.Vertices
                    w(10, v.X) : w(20, v.Y)
                Next
            ElseIf TypeOf e Is DxfInsert Then
                Dim i = DirectCast(e, DxfInsert)
                w(2, If(i.Block Is Nothing, "", i.Block.Name)) : pt(10, i.InsertionPoint)
                w(41, i.ScaleFactor.X) : w(42, i.ScaleFactor.Y) : w(43, i.ScaleFactor.Z) : w(50, i.Rotation * deg)
            ElseIf TypeOf e Is DxfDimension Then
                Dim d = DirectCast(e, DxfDimension) : w(2, If(d.Block Is Nothing, "", d.Block.Name))
            ElseIf TypeOf e Is DxfLeader Then
                Dim ld = DirectCast(e, DxfLeader) : w(76, ld.Vertices.Count)
                For Each v In ld.Vertices
                    pt(10, v)
                Next
            End If
        Next
    End Sub
End Class

Public NotInheritable Class DwgReader
    ''' <summary>Always throws NotSupportedException: DWG files can't be read by this stand-in.</summary>
    Public Shared Function Read(path As String) As DxfModel
        ' Every call throws here, unlike CadLib, whose DwgReader reads DWG drawings into a
        ' DxfModel.
        Throw New NotSupportedException("DWG files can't be read by this CadLib stand-in (only ASCII DXF is supported): " & path)
    End Function
End Class

End Namespace
