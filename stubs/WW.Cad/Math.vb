' Stand-in for CadLib's WW.Math and WW.Drawing types: only the members IxlaNix and BelmeTia call.

Namespace WW.Math

Public Structure Vector2D
    Public X, Y As Double
    Public Sub New(x As Double, y As Double)
        Me.X = x : Me.Y = y
    End Sub
    Public Shared Operator *(s As Double, v As Vector2D) As Vector2D
        Return New Vector2D(s * v.X, s * v.Y)
    End Operator
End Structure

Public Structure Vector3D
    Public X, Y, Z As Double
    Public Shared ReadOnly Zero As New Vector3D(0, 0, 0)
    Public Sub New(x As Double, y As Double, z As Double)
        Me.X = x : Me.Y = y : Me.Z = z
    End Sub
    Public Shared Operator +(a As Vector3D, b As Vector3D) As Vector3D
        Return New Vector3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator
End Structure

Public Structure Point2D
    Public X, Y As Double
    Public Sub New(x As Double, y As Double)
        Me.X = x : Me.Y = y
    End Sub
    Public Shared Operator -(a As Point2D, b As Point2D) As Vector2D
        Return New Vector2D(a.X - b.X, a.Y - b.Y)
    End Operator
    Public Shared Operator +(p As Point2D, v As Vector2D) As Point2D
        Return New Point2D(p.X + v.X, p.Y + v.Y)
    End Operator
    Public Shared Operator =(a As Point2D, b As Point2D) As Boolean
        Return a.X = b.X AndAlso a.Y = b.Y
    End Operator
    Public Shared Operator <>(a As Point2D, b As Point2D) As Boolean
        Return Not a = b
    End Operator
    Public Shared Widening Operator CType(p As Point2D) As Point3D
        Return New Point3D(p.X, p.Y, 0)
    End Operator
    ''' <summary>Rounds to the nearest pixel.</summary>
    Public Shared Narrowing Operator CType(p As Point2D) As System.Drawing.Point
        Return New System.Drawing.Point(CInt(System.Math.Round(p.X)), CInt(System.Math.Round(p.Y)))
    End Operator
    Public Shared Widening Operator CType(p As System.Drawing.PointF) As Point2D
        Return New Point2D(p.X, p.Y)
    End Operator
End Structure

Public Structure Point3D
    Public X, Y, Z As Double
    Public Sub New(x As Double, y As Double, z As Double)
        Me.X = x : Me.Y = y : Me.Z = z
    End Sub
    Public Shared Operator -(a As Point3D, b As Point3D) As Vector3D
        Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator
End Structure

''' <summary>4x4 matrix acting on column vectors (translation in the last column).</summary>
Public Structure Matrix4D
    Private ReadOnly m_A As Double() ' row-major; Nothing (the default value) = all zeros

    Friend Sub New(a As Double())
        m_A = a
    End Sub

    Private ReadOnly Property A As Double()
        Get
            Return If(m_A, New Double(15) {})
        End Get
    End Property

    Public Shared ReadOnly Identity As New Matrix4D({1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})

    Public Shared Operator *(l As Matrix4D, r As Matrix4D) As Matrix4D
        Dim a = l.A, b = r.A, c(15) As Double
        For i = 0 To 3
            For j = 0 To 3
                For k = 0 To 3
                    c(i * 4 + j) += a(i * 4 + k) * b(k * 4 + j)
                Next
            Next
        Next
        Return New Matrix4D(c)
    End Operator

    ''' <summary>Gauss-Jordan inverse; throws for a singular matrix.</summary>
    Public Function GetInverse() As Matrix4D
        Dim a = CType(Me.A.Clone(), Double()), inv = CType(Identity.A.Clone(), Double())
        For col = 0 To 3
            Dim piv = col
            For r = col + 1 To 3
                If System.Math.Abs(a(r * 4 + col)) > System.Math.Abs(a(piv * 4 + col)) Then piv = r
            Next
            If System.Math.Abs(a(piv * 4 + col)) < 1.0E-300 Then Throw New InvalidOperationException("Matrix is singular.")
            For k = 0 To 3
                Dim t = a(col * 4 + k) : a(col * 4 + k) = a(piv * 4 + k) : a(piv * 4 + k) = t
                t = inv(col * 4 + k) : inv(col * 4 + k) = inv(piv * 4 + k) : inv(piv * 4 + k) = t
            Next
            Dim d = a(col * 4 + col)
            For k = 0 To 3
                a(col * 4 + k) /= d : inv(col * 4 + k) /= d
            Next
            For r = 0 To 3
                Dim f = a(r * 4 + col)
                If r = col Then Continue For
                For k = 0 To 3
                    a(r * 4 + k) -= f * a(col * 4 + k) : inv(r * 4 + k) -= f * inv(col * 4 + k)
                Next
            Next
        Next
        Return New Matrix4D(inv)
    End Function

    Public Function Transform(p As Point3D) As Point3D
        Dim a = Me.A
        Dim w = a(12) * p.X + a(13) * p.Y + a(14) * p.Z + a(15)
        If w = 0 Then w = 1
        Return New Point3D((a(0) * p.X + a(1) * p.Y + a(2) * p.Z + a(3)) / w,
                           (a(4) * p.X + a(5) * p.Y + a(6) * p.Z + a(7)) / w,
                           (a(8) * p.X + a(9) * p.Y + a(10) * p.Z + a(11)) / w)
    End Function

    Public Function Transform(p As Point2D) As Point2D
        Return TransformTo2D(p)
    End Function

    Public Function TransformTo2D(p As Point2D) As Point2D
        Return TransformTo2D(New Point3D(p.X, p.Y, 0))
    End Function

    Public Function TransformTo2D(p As Point3D) As Point2D
        Dim q = Transform(p)
        Return New Point2D(q.X, q.Y)
    End Function
End Structure

Public NotInheritable Class Transformation4D
    Public Shared Function Translation(v As Vector3D) As Matrix4D
        Return Translation(v.X, v.Y, v.Z)
    End Function
    Public Shared Function Translation(x As Double, y As Double, z As Double) As Matrix4D
        Return New Matrix4D({1, 0, 0, x, 0, 1, 0, y, 0, 0, 1, z, 0, 0, 0, 1})
    End Function
    Public Shared Function Scaling(s As Double) As Matrix4D
        Return Scaling(s, s, s)
    End Function
    Friend Shared Function Scaling(sx As Double, sy As Double, sz As Double) As Matrix4D
        Return New Matrix4D({sx, 0, 0, 0, 0, sy, 0, 0, 0, 0, sz, 0, 0, 0, 0, 1})
    End Function
    Friend Shared Function RotateZ(a As Double) As Matrix4D
        Dim c = System.Math.Cos(a), s = System.Math.Sin(a)
        Return New Matrix4D({c, -s, 0, 0, s, c, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
    End Function
End Class

''' <summary>Axis-aligned box; empty until the first Update.</summary>
Public Class Bounds3D
    Private m_Min, m_Max As Point3D
    Private m_Initialized As Boolean

    Public Sub New()
    End Sub
    Public Sub New(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
        Update(New Point3D(x1, y1, z1))
        Update(New Point3D(x2, y2, z2))
    End Sub

    ''' <summary>Minimum corner; Corner2 is the maximum; both (0,0,0) while empty.</summary>
    Public ReadOnly Property Corner1 As Point3D
        Get
            Return m_Min
        End Get
    End Property
    Public ReadOnly Property Corner2 As Point3D
        Get
            Return m_Max
        End Get
    End Property
    Public ReadOnly Property Center As Point3D
        Get
            Return New Point3D((m_Min.X + m_Max.X) / 2, (m_Min.Y + m_Max.Y) / 2, (m_Min.Z + m_Max.Z) / 2)
        End Get
    End Property
    Public Sub Update(p As Point3D)
        If Not m_Initialized Then
            m_Min = p : m_Max = p : m_Initialized = True
            Return
        End If
        m_Min = New Point3D(System.Math.Min(m_Min.X, p.X), System.Math.Min(m_Min.Y, p.Y), System.Math.Min(m_Min.Z, p.Z))
        m_Max = New Point3D(System.Math.Max(m_Max.X, p.X), System.Math.Max(m_Max.Y, p.Y), System.Math.Max(m_Max.Z, p.Z))
    End Sub
End Class

Public NotInheritable Class MathUtil
    ''' <summary>True when a and b differ by less than 1e-9 (absolute, or relative for large values).</summary>
    Public Shared Function AreApproxEqual(a As Double, b As Double) As Boolean
        Return System.Math.Abs(a - b) <= 0.000000001 * System.Math.Max(1, System.Math.Max(System.Math.Abs(a), System.Math.Abs(b)))
    End Function
End Class

End Namespace

Namespace WW.Drawing

Public Structure ArgbColor
    Friend Argb As Integer
    Friend Sub New(argb As Integer)
        Me.Argb = argb
    End Sub
    Public Shared Widening Operator CType(c As System.Drawing.Color) As ArgbColor
        Return New ArgbColor(c.ToArgb())
    End Operator
End Structure

End Namespace
