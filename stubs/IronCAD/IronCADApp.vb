' Stand-in for the IronCAD host application as BelmeTia sees it through the interop interfaces in
' IronCADCOMInterop/src/interop/ICApiIronCAD: the application (IZBaseApp, IZBaseAppOptions),
' its frame window (IZFrame), the scene document (IZSceneDoc, IZDoc, IZSceneDocProperty) and its
' selection (IZSelectionMgr). The scene is read from a plain text file; parts are 2D profiles
' extruded along +Z (see Part.vb).
'
' SCENE FILE: one "keyword values..." a line; "#" starts a comment; blank lines are ignored;
' numbers use a dot. Keywords are not case sensitive. Lengths are in the document unit (converted
' to metres on reading), angles in the document angle unit.
'   name Demo              document name (default: the file name without extension)
'   units mm               length unit: mm cm m in ft yd (default mm)
'   mass kg                mass unit: g kg oz lb (default kg)
'   angle deg              angle unit: deg rad (default deg)
'   part Plate             starts a part (its name, spaces allowed); the lines up to the next
'                          "part" belong to it, in any order
'     partnumber P-100     BOM part number (rest of the line)
'     description Base     BOM description (rest of the line)
'     material Steel       material name (rest of the line)
'     stock name;code;thickness;k-factor;min bend radius;gauge;weight(kg)
'                          sheet-metal stock: makes the part a sheet-metal part (IZSheetMetalPart)
'     bend x1 y1 x2 y2 angle   a bend line in the profile plane (sheet metal only)
'     place tx ty tz ax ay az angle   placement: rotation about axis (ax,ay,az) by angle, then
'                          translation (default none)
'     depth d              extrusion depth along +Z (default: the stock thickness, else 0)
'     line x1 y1 x2 y2     profile curves, ids 1, 2, ... in file order
'     arc cx cy r start end        counter-clockwise from start to end
'     circle cx cy r [threaded]    "threaded" marks a threaded hole
'     ellipse cx cy rx ry rotation
'   select face Plate 2    selected at start: part name and face id
'   select profile Plate   selected at start: the part's profile (its extrude feature, face id -1)
' Lines and arcs are chained end to start into closed loops; write each loop in order.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports interop.ICApiIronCAD

Namespace IronCAD

    ''' <summary>The host application: the scene file as active document and a plain frame window.</summary>
    Public Class IronCADApp
        Implements IZBaseApp, IZBaseAppOptions

        ''' <summary>The frame window, titled "IronCAD"; run it with Application.Run(app.FrameForm).</summary>
        Public FrameForm As Form
        Private m_doc As IZDoc
        Private ReadOnly m_frame As Frame
        Private ReadOnly m_dirs As New DirectoriesOptions()

        Public Sub New(sceneFile As String, workingFolder As String)
            FrameForm = New Form() With {.Text = "IronCAD", .Size = New Size(1000, 700), .StartPosition = FormStartPosition.Manual}
            Dim wa = Screen.PrimaryScreen.WorkingArea
            FrameForm.Location = New Point(wa.Left + Math.Max(0, (wa.Width - 1000) \ 2), wa.Top + Math.Max(0, (wa.Height - 700) \ 2))
            m_frame = New Frame(FrameForm)
            m_dirs.Working = workingFolder
            m_doc = New SceneDoc(Me, sceneFile)
        End Sub

        Public Property ActiveDoc As IZDoc Implements IZBaseApp.ActiveDoc
            Get
                Return m_doc
            End Get
            Set(value As IZDoc)
                m_doc = value
            End Set
        End Property

        Public ReadOnly Property Frame As IZFrame Implements IZBaseApp.Frame
            Get
                Return m_frame
            End Get
        End Property

        Public ReadOnly Property Directories As ZDirectoriesOptions Implements IZBaseAppOptions.Directories
            Get
                Return m_dirs
            End Get
        End Property
    End Class

    Public Class DirectoriesOptions
        Implements ZDirectoriesOptions
        Public Property Working As String Implements IZDirectoriesOptions.Working
    End Class

    ''' <summary>The frame: HWND is the form's handle, GetWindowRect its screen rectangle.</summary>
    Public Class Frame
        Implements IZFrame
        Private ReadOnly m_form As Form

        Public Sub New(form As Form)
            m_form = form
        End Sub

        Public ReadOnly Property HWND As Integer Implements IZFrame.HWND
            Get
                Return CInt(m_form.Handle.ToInt64())
            End Get
        End Property

        Public Sub GetWindowRect(ByRef plLeft As Integer, ByRef plTop As Integer, ByRef plRight As Integer, ByRef plBottom As Integer) Implements IZFrame.GetWindowRect
            Dim r = m_form.Bounds
            plLeft = r.Left : plTop = r.Top : plRight = r.Right : plBottom = r.Bottom
        End Sub
    End Class

    ''' <summary>The scene document read from a scene file (format at the top of this file).</summary>
    Public Class SceneDoc
        Implements IZSceneDoc, IZDoc, IZSceneDocProperty

        Public ReadOnly App As IronCADApp
        Private ReadOnly m_name As String
        Private ReadOnly m_parts As New List(Of ScenePart)
        Private ReadOnly m_sel As New SelectionMgr()
        ''' <summary>Metres per document length unit, radians per document angle unit.</summary>
        Friend LengthScale As Double = 0.001, AngleScale As Double = Math.PI / 180

        Public Sub New(app As IronCADApp, sceneFile As String)
            Me.App = app
            m_name = Path.GetFileNameWithoutExtension(sceneFile)
            Dim blocks As New List(Of List(Of String())), sels As New List(Of String)
            For Each raw In File.ReadAllLines(sceneFile)
                Dim s = raw
                If s.Contains("#") Then s = s.Substring(0, s.IndexOf("#"c))
                s = s.Trim()
                If s = "" Then Continue For
                Dim sp = s.IndexOfAny({" "c, ControlChars.Tab})
                Dim kw = If(sp < 0, s, s.Substring(0, sp)).ToLowerInvariant()
                Dim rest = If(sp < 0, "", s.Substring(sp).Trim())
                Select Case kw
                    Case "name" : m_name = rest
                    Case "units"
                        Dim i = Array.IndexOf({"mm", "cm", "m", "in", "ft", "yd"}, rest.ToLowerInvariant())
                        LengthUnit = CType(i, eZLengthUnit)
                        LengthScale = {0.001, 0.01, 1, 0.0254, 0.3048, 0.9144}(i)
                    Case "mass" : MassUnit = CType(Array.IndexOf({"g", "kg", "oz", "lb"}, rest.ToLowerInvariant()), eZMassUnit)
                    Case "angle"
                        AngleUnit = If(rest.ToLowerInvariant().StartsWith("rad"), eZAngleUnit.zAngleUnit_Radian, eZAngleUnit.zAngleUnit_Degree)
                        AngleScale = If(AngleUnit = eZAngleUnit.zAngleUnit_Radian, 1, Math.PI / 180)
                    Case "part" : blocks.Add(New List(Of String()) From {New String() {kw, rest}})
                    Case "select" : sels.Add(rest)
                    Case Else : blocks(blocks.Count - 1).Add(New String() {kw, rest})
                End Select
            Next
            For Each b In blocks
                Dim p = If(b.Exists(Function(l) l(0) = "stock"), New SheetMetalPart(), New ScenePart())
                p.Load(Me, b)
                m_parts.Add(p)
            Next
            For Each s In sels
                Dim w = s.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If w(0).ToLowerInvariant() = "face" Then
                    Dim nm = String.Join(" ", w, 1, w.Length - 2)
                    m_sel.AddToSelection(m_parts.Find(Function(p) p.Name = nm), Integer.Parse(w(w.Length - 1)))
                Else
                    Dim nm = String.Join(" ", w, 1, w.Length - 1)
                    m_sel.AddToSelection(m_parts.Find(Function(p) p.Name = nm).Feature, -1)
                End If
            Next
        End Sub

        Friend Shared Function Num(s As String) As Double
            Return Double.Parse(s, CultureInfo.InvariantCulture)
        End Function

        Public ReadOnly Property Name As String Implements IZDoc.Name
            Get
                Return m_name
            End Get
        End Property

        Public Property LengthUnit As eZLengthUnit = eZLengthUnit.zLengthUnit_Millimeters Implements IZSceneDocProperty.LengthUnit
        Public Property MassUnit As eZMassUnit = eZMassUnit.zMassUnit_kg
        Public Property AngleUnit As eZAngleUnit = eZAngleUnit.zAngleUnit_Degree

        Private ReadOnly Property MassUnitI As eZMassUnit Implements IZSceneDocProperty.MassUnit
            Get
                Return MassUnit
            End Get
        End Property

        Private ReadOnly Property AngleUnitI As eZAngleUnit Implements IZSceneDocProperty.AngleUnit
            Get
                Return AngleUnit
            End Get
        End Property

        Public ReadOnly Property SelectionMgr As IZSelectionMgr Implements IZSceneDoc.SelectionMgr
            Get
                Return m_sel
            End Get
        End Property

        ''' <summary>An Object() of the parts, in file order.</summary>
        Public Function GetParts() As Object Implements IZSceneDoc.GetParts
            Return m_parts.ConvertAll(Function(p) CObj(p)).ToArray()
        End Function
    End Class

    ''' <summary>The selection: (element, face id) pairs; indexes from 0.</summary>
    Public Class SelectionMgr
        Implements IZSelectionMgr

        Private ReadOnly m_items As New List(Of KeyValuePair(Of Object, Integer))

        ''' <summary>0 faces, 1 2D profiles, 2 parts (initial).</summary>
        Public Property SelectionFilter As Integer = 2 Implements IZSelectionMgr.SelectionFilter

        Public ReadOnly Property Count As Integer Implements IZSelectionMgr.Count
            Get
                Return m_items.Count
            End Get
        End Property

        Public Sub GetSelection(lIndex As Integer, ByRef ppiElement As Object, ByRef plFaceId As Integer) Implements IZSelectionMgr.GetSelection
            ppiElement = m_items(lIndex).Key
            plFaceId = m_items(lIndex).Value
        End Sub

        Public Sub AddToSelection(piElement As Object, lFaceId As Integer) Implements IZSelectionMgr.AddToSelection
            If Not m_items.Exists(Function(i) i.Key Is piElement AndAlso i.Value = lFaceId) Then
                m_items.Add(New KeyValuePair(Of Object, Integer)(piElement, lFaceId))
            End If
        End Sub

        Public Sub RemoveAllFromSelection() Implements IZSelectionMgr.RemoveAllFromSelection
            m_items.Clear()
        End Sub
    End Class
End Namespace
