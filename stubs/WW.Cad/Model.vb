' Stand-in for CadLib's model (WW.Cad.Base, WW.Cad.Model, .Tables, .Entities): only the members IxlaNix and BelmeTia call.
Imports WW.Math
Imports WW.Cad.Base
Imports WW.Cad.Model.Entities
Imports WW.Cad.Model.Tables

Namespace WW.Cad.Base

Public NotInheritable Class DxfUtil
    ''' <summary>Maps box from1..from2 into to1..to2 with a uniform scale (the smaller axis ratio), axis signs
    ''' from the corners (to1.Y > to2.Y flips Y), fromCenter onto toCenter.</summary>
    Public Shared Function GetScaleTransform(from1 As Point3D, from2 As Point3D, fromCenter As Point3D,
                                             to1 As Point3D, to2 As Point3D, toCenter As Point3D) As Matrix4D
        Dim fx = from2.X - from1.X, fy = from2.Y - from1.Y, tx = to2.X - to1.X, ty = to2.Y - to1.Y
        Dim s = Double.MaxValue
        If System.Math.Abs(fx) > 1.0E-12 Then s = System.Math.Min(s, System.Math.Abs(tx / fx))
        If System.Math.Abs(fy) > 1.0E-12 Then s = System.Math.Min(s, System.Math.Abs(ty / fy))
        If s = Double.MaxValue Then s = 1
        Return Transformation4D.Translation(toCenter.X, toCenter.Y, toCenter.Z) *
               Transformation4D.Scaling(s * Sg(tx) * Sg(fx), s * Sg(ty) * Sg(fy), s) *
               Transformation4D.Translation(-fromCenter.X, -fromCenter.Y, -fromCenter.Z)
    End Function

    Private Shared Function Sg(v As Double) As Double
        Return If(v < 0, -1.0, 1.0)
    End Function
End Class

Public NotInheritable Class DxfIndexedColorSet
    Private ReadOnly m_Argb(255) As Integer

    ''' <summary>AutoCAD's classic colour index (ACI) palette.</summary>
    Public Shared ReadOnly AcadClassicIndexedColors As New DxfIndexedColorSet()

    Private Sub New()
        Dim fixedRgb = {&H0, &HFF0000, &HFFFF00, &HFF00, &HFFFF, &HFF, &HFF00FF, &HFFFFFF, &H808080, &HC0C0C0}
        For i = 0 To 9
            m_Argb(i) = fixedRgb(i)
        Next
        ' 10..249: 24 hues in 15 degree steps; each row of 10 alternates full/half saturation over 5 values.
        Dim values = {255.0, 165.0, 127.0, 76.0, 38.0}
        For i = 10 To 249
            Dim row = i Mod 10, v = values(row \ 2), c = If(row Mod 2 = 0, v, v / 2)
            Dim hp = ((i \ 10) - 1) * 15.0 / 60.0
            Dim x = c * (1 - System.Math.Abs(hp Mod 2 - 1)), m = v - c
            Dim r As Double = 0, g As Double = 0, b As Double = 0
            Select Case CInt(System.Math.Floor(hp))
                Case 0 : r = c : g = x
                Case 1 : r = x : g = c
                Case 2 : g = c : b = x
                Case 3 : g = x : b = c
                Case 4 : r = x : b = c
                Case Else : r = c : b = x
            End Select
            m_Argb(i) = (Fl(r + m) << 16) Or (Fl(g + m) << 8) Or Fl(b + m)
        Next
        For i = 250 To 255
            Dim gr = Fl(51 + (i - 250) * 40.8)
            m_Argb(i) = gr * &H10101
        Next
        For i = 0 To 255
            m_Argb(i) = m_Argb(i) Or &HFF000000
        Next
    End Sub

    Private Shared Function Fl(v As Double) As Integer
        Return CInt(System.Math.Floor(v + 0.000001))
    End Function

    Friend Function GetArgb(index As Integer) As Integer
        Return m_Argb(If(index < 0 OrElse index > 255, 7, index))
    End Function

    ''' <summary>Index (1..255) of the closest palette colour.</summary>
    Friend Function Nearest(rgb As Integer) As Short
        Dim best As Short = 7, bestD = Integer.MaxValue
        For i As Short = 1 To 255
            Dim a = m_Argb(i)
            Dim dr = ((a >> 16) And 255) - ((rgb >> 16) And 255), dg = ((a >> 8) And 255) - ((rgb >> 8) And 255), db = (a And 255) - (rgb And 255)
            Dim d = dr * dr + dg * dg + db * db
            If d < bestD Then bestD = d : best = i
        Next
        Return best
    End Function
End Class

End Namespace

Namespace WW.Cad.Model

''' <summary>Windows code page of the drawing's texts (any code page number converts to it).</summary>
Public Enum DrawingCodePage
    Ansi932 = 932
    Ansi936 = 936
    Ansi949 = 949
    Ansi950 = 950
    Ansi1250 = 1250
    Ansi1251 = 1251
    Ansi1252 = 1252
    Utf8 = 65001
End Enum

Public Class DxfHeader
    Public Property DrawingCodePage As DrawingCodePage = DrawingCodePage.Ansi1252
End Class

''' <summary>A layout (paper space); its Entities are the paper-space entities.</summary>
Public Class DxfLayout
    Public ReadOnly Property Entities As New List(Of DxfEntity)
End Class

''' <summary>A colour: an AutoCAD colour index or a 24-bit true colour.</summary>
Public Structure Color
    Private m_Value As Integer
    Friend IsRgb As Boolean

    Public Shared Function CreateFromRgb(rgb As Integer) As Color
        Return New Color With {.m_Value = rgb And &HFFFFFF, .IsRgb = True}
    End Function

    Public Shared Function CreateFromColorIndex(index As Short) As Color
        Return New Color With {.m_Value = index}
    End Function

    Public Shared Function CreateFrom(c As System.Drawing.Color) As Color
        Return CreateFromRgb(c.ToArgb())
    End Function

    ''' <summary>The colour index; for a true colour the nearest classic palette index.</summary>
    Public ReadOnly Property ColorIndex As Short
        Get
            Return If(IsRgb, DxfIndexedColorSet.AcadClassicIndexedColors.Nearest(m_Value), CShort(m_Value))
        End Get
    End Property

    ''' <summary>ARGB value, index colours resolved with the classic palette.</summary>
    Public Function ToArgb() As Integer
        Return ToArgb(DxfIndexedColorSet.AcadClassicIndexedColors)
    End Function

    Public Function ToArgb(colors As DxfIndexedColorSet) As Integer
        Return If(IsRgb, m_Value Or &HFF000000, colors.GetArgb(m_Value))
    End Function
End Structure

''' <summary>An entity's colour: ByLayer (the default), ByBlock or an explicit Color.</summary>
Public Structure EntityColor
    Friend Kind As Byte ' 0 ByLayer, 1 ByBlock, 2 explicit
    Friend Color As Color

    Public Shared ReadOnly ByLayer As New EntityColor()
    Friend Shared ReadOnly ByBlock As New EntityColor With {.Kind = 1}

    Public Shared Function CreateFromRgb(rgb As Integer) As EntityColor
        Return New EntityColor With {.Kind = 2, .Color = Color.CreateFromRgb(rgb)}
    End Function

    Friend Shared Function CreateFromColorIndex(index As Short) As EntityColor
        If index = 256 Then Return ByLayer
        If index = 0 Then Return ByBlock
        Return New EntityColor With {.Kind = 2, .Color = Color.CreateFromColorIndex(index)}
    End Function

End Structure

Public Class DxfModel
    Public ReadOnly Property Header As New DxfHeader()
    Public ReadOnly Property Entities As New List(Of DxfEntity)
    Public ReadOnly Property Blocks As New List(Of DxfBlock)
    ''' <summary>Layer table; layer "0" always exists.</summary>
    Public ReadOnly Property Layers As New List(Of DxfLayer)
    Public ReadOnly Property ActiveLayout As New DxfLayout()

    Public Sub New()
        Layers.Add(New DxfLayer("0"))
    End Sub

    ''' <summary>The layer of that name, created when missing.</summary>
    Friend Function GetLayer(name As String) As DxfLayer
        If String.IsNullOrEmpty(name) Then name = "0"
        Dim l = FindLayer(name)
        If l Is Nothing Then
            l = New DxfLayer(name)
            Layers.Add(l)
        End If
        Return l
    End Function

    Friend Function GetBlock(name As String) As DxfBlock
        Return Blocks.Find(Function(b) String.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>Fills each xref block with the model space of the DXF file it names (relative to folder);
    ''' unreadable files are skipped. Its layers are added as "BLOCK|LAYER".</summary>
    Public Sub LoadExternalReferences(folder As String)
        For Each b In Blocks
            If Not b.IsExternalReference OrElse String.IsNullOrEmpty(b.ExternalReferencePath) Then Continue For
            Dim file = b.ExternalReferencePath
            If Not System.IO.Path.IsPathRooted(file) Then file = System.IO.Path.Combine(If(folder, ""), file)
            Dim xm As DxfModel
            Try
                xm = WW.Cad.IO.DxfReader.Read(file)
            Catch ex As Exception
                Continue For
            End Try
            For Each l In xm.Layers
                If l.Name = "0" Then Continue For
                l.Name = b.Name & "|" & l.Name
                If FindLayer(l.Name) Is Nothing Then Layers.Add(l)
            Next
            b.Entities.Clear()
            b.Entities.AddRange(xm.Entities)
        Next
    End Sub

    Private Function FindLayer(name As String) As DxfLayer
        Return Layers.Find(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

End Namespace

Namespace WW.Cad.Model.Tables

Public Class DxfLayer
    Public Property Name As String
    ''' <summary>False when the layer is off (its entities are not drawn).</summary>
    Public Property Enabled As Boolean = True
    Public Property Color As Color = Color.CreateFromColorIndex(7)

    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class

Public Class DxfBlock
    Public Property Name As String
    Public ReadOnly Property Entities As New List(Of DxfEntity)
    Friend Property BasePoint As Point3D
    Friend Property Flags As Integer
    Friend Property ExternalReferencePath As String

    Friend ReadOnly Property IsExternalReference As Boolean
        Get
            Return (Flags And 4) <> 0
        End Get
    End Property

    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class

Public Class DxfDimensionStyle
    Public Property DimensionLineColor As Color = Color.CreateFromColorIndex(256)
    Public Property ExtensionLineColor As Color = Color.CreateFromColorIndex(256)
End Class

End Namespace

Namespace WW.Cad.Model.Entities

Public MustInherit Class DxfEntity
    Public Property Color As EntityColor = EntityColor.ByLayer
    ''' <summary>The entity's layer; Nothing means layer "0".</summary>
    Public Property Layer As DxfLayer
    Public Property Visible As Boolean = True

    ''' <summary>The DXF type name ("LINE", "INSERT", ...).</summary>
    Public ReadOnly Property EntityType As String
        Get
            Return Me.GetType().Name.Substring(3).ToUpperInvariant()
        End Get
    End Property
End Class

Public Class DxfPoint
    Inherits DxfEntity
    Public Property Position As Point3D
    Public Sub New(position As Point3D)
        Me.Position = position
    End Sub
End Class

Public Class DxfLine
    Inherits DxfEntity
    Public Property Start As Point3D
    Public Property [End] As Point3D
    Public Sub New(start As Point3D, [end] As Point3D)
        Me.Start = start : Me.End = [end]
    End Sub
End Class

Public Class DxfCircle
    Inherits DxfEntity
    Public Property Center As Point3D
    Public Property Radius As Double
    Public Sub New(center As Point3D, radius As Double)
        Me.Center = center : Me.Radius = radius
    End Sub
End Class

''' <summary>Arc running counter-clockwise from StartAngle to EndAngle (radians).</summary>
Public Class DxfArc
    Inherits DxfEntity
    Public Property Center As Point3D
    Public Property Radius As Double
    Public Property StartAngle As Double
    Public Property EndAngle As Double
    Public Sub New(center As Point3D, radius As Double, startAngle As Double, endAngle As Double)
        Me.Center = center : Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle
    End Sub
End Class

Public Class DxfLwPolyline
    Inherits DxfEntity
    ''' <summary>
    ''' Plain points with no bulge or width per vertex, unlike the library's lightweight polyline
    ''' vertices, so such a polyline can only hold straight segments.
    ''' </summary>
    Public ReadOnly Property Vertices As New List(Of Point2D)
    Public Property Closed As Boolean
End Class

Public Class DxfText
    Inherits DxfEntity
    Public Property Text As String = ""
    ''' <summary>Left end of the baseline.</summary>
    Public Property Position As Point3D
    Public Property Height As Double = 1
    ''' <summary>Rotation in radians.</summary>
    Public Property Rotation As Double
    Public Sub New(text As String, position As Point3D, height As Double)
        Me.Text = text : Me.Position = position : Me.Height = height
    End Sub
End Class

Public Class DxfInsert
    Inherits DxfEntity
    Public Property Block As DxfBlock
    Public Property InsertionPoint As Point3D
    Public Property ScaleFactor As New Vector3D(1, 1, 1)
    ''' <summary>Rotation in radians.</summary>
    Public Property Rotation As Double
End Class

''' <summary>A dimension; its geometry is its (anonymous) Block.</summary>
Public Class DxfDimension
    Inherits DxfEntity
    Public Property Block As DxfBlock
End Class

Public Class DxfLeader
    Inherits DxfEntity
    Friend ReadOnly Property Vertices As New List(Of Point3D)
    Public Property DimensionStyle As New DxfDimensionStyle()
End Class

End Namespace
