' Shows a DWG or DXF drawing inside a Windows Forms control. The drawing is loaded with WW.Cad,
' turned into GDI drawables and painted through one model-to-screen matrix. Every view change
' edits the zoom factor or the pixel pan, then calls CalculateTo2DTransform, which rebuilds that
' matrix on the GDIGraphics3D before Invalidate leads to OnPaint. View changes include the zoom
' buttons, the wheel, middle-button panning, window zoom, resizing and fitting. WinZoom belongs to
' the viewer and receives its mouse events while it is armed; on release it hands back screen
' corners to ApplyZoomWindow. An optional origin marker is added to the model as a point and drawn
' as screen-space X/Y arrows.
Imports WW.Cad.Model
Imports WW.Cad.Drawing
Imports WW.Cad.Drawing.GDI
Imports WW.Cad.Model.Entities
Imports WW.Math
Imports System.Drawing.Drawing2D

Public Class GARSAVIKCtrlCADViewer

    ''' <summary>
    ''' The model being shown. OpenCADFile replaces the whole object, so a reference taken earlier
    ''' from the DxfModel property no longer matches the display after a reload.
    ''' </summary>
    Private m_cModel As DxfModel
    ''' <summary>
    ''' Renderer holding the drawables and the To2DTransform that OnPaint and the point-conversion
    ''' helpers read; a new instance is created on each successful file open.
    ''' </summary>
    Private m_cGDIGraphics3D As GDIGraphics3D
    ''' <summary>
    ''' Extents of the current drawables, which the fit step maps into the client area; before any
    ''' file is opened this is a 1000 by 1000 placeholder square.
    ''' </summary>
    Private m_cModelBounds As Bounds3D
    ''' <summary>
    ''' Extra model transform multiplied after the view matrix and passed to BoundingBox; the shown
    ''' code never changes it from Identity.
    ''' </summary>
    Private m_cModelTransform As Matrix4D = Matrix4D.Identity
    ''' <summary>
    ''' A value of 1.0 means fitted to the window. Each step multiplies or divides it by 1.1, so
    ''' three ZoomUp calls give 1.331.
    ''' </summary>
    Private m_dZoomFactor As Double = 1.0
    Private m_bMouseDown As Boolean
    ''' <summary>
    ''' Pan offset in screen pixels, applied after the zoom so that dragging moves the picture
    ''' one-to-one with the mouse.
    ''' </summary>
    Private m_cVecTranslation As Vector3D = Vector3D.Zero
    Private m_cWinZoom As WinZoom
    ''' <summary>
    ''' Last mouse position used for panning; it is updated on every pan move so each move adds only
    ''' its own delta.
    ''' </summary>
    Private m_cPointMouseClickLocation As Point
    Private m_strCADFile As String
    ''' <summary>
    ''' Zero renders model space; any other value renders the model's active layout, matching the
    ''' indices PopulateComboLayout fills.
    ''' </summary>
    Private m_iLayoutToDisplay As Integer
    Private m_bShowOrigin As Boolean
    ''' <summary>
    ''' Point entity at 0,0 created on each file load; ShowOrigin adds it to or removes it from the
    ''' model's entities.
    ''' </summary>
    Private m_cDXFPointOrigin As DxfPoint
    ''' <summary>
    ''' Pixel sizes for the origin marker: axis length, arrow-head length and centre-dot diameter.
    ''' </summary>
    Private m_iLenAx As Integer = 60
    Private m_iLenArrow As Integer = 15
    Private m_iDiamCentre As Integer = 5

    Public Sub New()
        InitializeComponent()
        ' The control paints everything itself into a double buffer without a separate background
        ' erase, so redraws during zoom and pan do not flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.DoubleBuffer Or _
                 ControlStyles.UserMouse Or _
                 ControlStyles.UserPaint, True)
        UpdateStyles()
        DoubleBuffered = True
        Dim cGraphicsConfig As New GraphicsConfig(BackColor)
        cGraphicsConfig.FixedForegroundColor = CType(System.Drawing.Color.White, WW.Drawing.ArgbColor)
        cGraphicsConfig.NoOfArcLineSegments = 400
        cGraphicsConfig.NoOfSplineLineSegments = 400
        m_cGDIGraphics3D = New GDIGraphics3D(GraphicsConfig.BlackBackgroundCorrectForBackColor)
        m_cModel = New DxfModel()
        ' Placeholder extents so the transform can be built before any drawing is loaded.
        m_cModelBounds = New Bounds3D(0, 0, 0, 1000, 1000, 0)
        m_cGDIGraphics3D.CreateDrawables(m_cModel)
        m_cWinZoom = New WinZoom(Me)
        ' Runs after the renderer exists because CalculateTo2DTransform stores its matrix only
        ' when m_cGDIGraphics3D is set.
        CalculateTo2DTransform()
    End Sub

    Public ReadOnly Property DxfModel() As DxfModel
        Get
            Return m_cModel
        End Get
    End Property

    ''' <summary>
    ''' With no file loaded the stored path is Nothing, which VB compares equal to an empty string,
    ''' so OpenCADFile returns at once.
    ''' </summary>
    Public Sub ReloadDrawing()
        OpenCADFile(m_strCADFile)
    End Sub
    ''' <summary>
    ''' Indicates the CAD file associated with the GARSAVIKCtrlCADViewer
    ''' </summary>
    Public Property CADFile() As String
        Get
            Return m_strCADFile
        End Get
        Set(ByVal value As String)
            'Load file
            If OpenCADFile(value) Then
                ' The path is stored only after a successful load, so after a failure the property
                ' still reports the previous file.
                m_strCADFile = value
            End If

        End Set
    End Property

    Public Property ShowOrigin As Boolean
        Get
            Return m_bShowOrigin
        End Get
        Set(value As Boolean)
            m_bShowOrigin = value
            ' Before any file is opened the origin point does not exist yet. In that case only the
            ' flag changes, and OnPaint still draws the screen arrows.
            If (m_cDXFPointOrigin IsNot Nothing) Then

                m_cDXFPointOrigin.Visible = m_bShowOrigin
                If (m_bShowOrigin = True) Then
                    m_cModel.Entities.Add(m_cDXFPointOrigin)
                Else
                    m_cModel.Entities.Remove(m_cDXFPointOrigin)
                End If
                ' The drawables are rebuilt for the layout on display, as UpdateDrawing does.
                If m_iLayoutToDisplay = 0 Then
                    m_cGDIGraphics3D.CreateDrawables(m_cModel)
                Else
                    m_cGDIGraphics3D.CreateDrawables(m_cModel, m_cModel.ActiveLayout, Nothing)
                End If
                ' Extents are recomputed from scratch because adding or removing the point at 0,0
                ' can change them.
                m_cModelBounds = New Bounds3D()
                m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
                CalculateTo2DTransform()
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears pan and zoom so the next matrix maps the model extents exactly into the client area
    ''' minus its margin.
    ''' </summary>
    Public Sub FitToScreen()
        m_cVecTranslation = Vector3D.Zero
        m_dZoomFactor = 1.0
        ' Extents are refreshed only when the model has entities; an empty model keeps the bounds
        ' it already had.
        If m_cModel.Entities.Count > 0 Then m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
        If Not m_cModel Is Nothing Then
            Dim oTransform As Matrix4D = CalculateTo2DTransform()
            m_cGDIGraphics3D.To2DTransform = oTransform

            Invalidate()
        End If
    End Sub

#Region "Operations: Zoom in / Zoom out / Zoom window"

    ''' <summary>
    ''' Zoom pivots on the client centre, because CalculateTo2DTransform applies the scale about
    ''' that point.
    ''' </summary>
    Public Sub ZoomUp()
        m_dZoomFactor *= 1.1
        ApplyZoom()
    End Sub

    Public Sub ZoomDown()
        m_dZoomFactor /= 1.1
        ApplyZoom()
    End Sub

    ''' <summary>
    ''' Only arms the window zoom; the rectangle itself is made by the next press, drag and release.
    ''' </summary>
    Public Sub ZoomWindow()
        m_cWinZoom.IsActive = True
    End Sub

    Private Sub ApplyZoom()
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Zooms so that the dragged screen rectangle fills the window, with the rectangle's centre
    ''' moved to the client centre.
    ''' </summary>
    Private Sub ApplyZoomWindow()
        Dim vec As Vector2D = m_cWinZoom.Corner2 - m_cWinZoom.Corner1
        ' A zero-width or zero-height rectangle is ignored; this also avoids dividing by zero
        ' below.
        If MathUtil.AreApproxEqual(vec.X, 0) Or MathUtil.AreApproxEqual(vec.Y, 0) Then
            Return
        End If

        Dim transform2D As Matrix4D = CalculateTo2DTransform()

        ' The smaller ratio keeps the whole rectangle visible. For an 800x600 client and a 200x100
        ' rectangle, min(4, 6) = 4 multiplies the zoom by 4.
        Dim zoomFactor As Double = Math.Min(ClientSize.Width / vec.X, ClientSize.Height / vec.Y)
        m_dZoomFactor *= zoomFactor

        Dim windowPoint As Point3D = CType(m_cWinZoom.Corner1 + 0.5 * vec, Point3D)

        ' The old matrix maps the rectangle's centre back to a model point before the zoom factor
        ' takes effect.
        Dim modelPoint As Point3D = transform2D.GetInverse().Transform(windowPoint)
        ' Builds the matrix with the new zoom so the code can find where that model point now
        ' lands on screen.
        Dim t As Matrix4D = CalculateTo2DTransform()
        t.TransformTo2D(modelPoint)
        Dim v As Point3D = t.Transform(modelPoint)
        ' Shifts the pan by the gap between the client centre and that landing point, which puts
        ' the point at the centre.
        m_cVecTranslation += New Point3D(0.5D * ClientSize.Width, 0.5D * ClientSize.Height, 0) - v

        CalculateTo2DTransform()
        Invalidate()
    End Sub


#End Region

#Region "Operations: Change Color Map"

    ''' <summary>
    ''' Recolours every top-level entity and then every block in the table. It recurses into the
    ''' blocks of inserts and dimensions, and also sets the dimension-style line colours of leaders.
    ''' Drawables are not rebuilt here, so the caller must call UpdateDrawing to see the change.
    ''' </summary>
    Public Sub ConvertAllElementsToColor(cColor As System.Drawing.Color)
        For i As Integer = 0 To m_cModel.Entities.Count - 1
            Dim ent As DxfEntity = m_cModel.Entities(i)
            ent.Color = EntityColor.CreateFromRgb(cColor.ToArgb)
            Debug.Print(ent.EntityType)
            ' The type string decides which cast is made; any other type keeps only the entity
            ' colour set above.
            If ent.EntityType = "INSERT" Then
                Dim cInsert As DxfInsert = CType(ent, DxfInsert)
                ApplyColorToBlock(cInsert.Block, cColor)
            ElseIf ent.EntityType = "DIMENSION" Then
                Dim cDimension As DxfDimension = CType(ent, DxfDimension)
                Dim cDxfBlock As WW.Cad.Model.Tables.DxfBlock = cDimension.Block
                ApplyColorToBlock(cDxfBlock, cColor)
            ElseIf ent.EntityType = "LEADER" Then
                Dim cLeader As DxfLeader = CType(ent, DxfLeader)

                cLeader.Color = EntityColor.CreateFromRgb(cColor.ToArgb)

                cLeader.DimensionStyle.DimensionLineColor = WW.Cad.Model.Color.CreateFrom(cColor)
                cLeader.DimensionStyle.ExtensionLineColor = WW.Cad.Model.Color.CreateFrom(cColor)
            End If
        Next
        For i As Integer = 0 To m_cModel.Blocks.Count - 1
            Dim cBlock As WW.Cad.Model.Tables.DxfBlock = m_cModel.Blocks(i)
            ApplyColorToBlock(cBlock, cColor)
        Next
    End Sub

    ''' <summary>
    ''' Recolours the block's entities and follows nested inserts to any depth.
    ''' </summary>
    Private Sub ApplyColorToBlock(cBlock As WW.Cad.Model.Tables.DxfBlock, cColor As System.Drawing.Color)
        For i As Integer = 0 To cBlock.Entities.Count - 1
            Dim ent As DxfEntity = cBlock.Entities(i)
            Debug.Print(ent.EntityType)
            ent.Color = EntityColor.CreateFromRgb(cColor.ToArgb)
            If ent.EntityType = "INSERT" Then
                Dim cchild As DxfInsert = CType(ent, DxfInsert)
                ApplyColorToBlock(cchild.Block, cColor)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the drawables for the chosen layout, recomputes extents and refits the matrix; call
    ''' it after changing the model.
    ''' </summary>
    Public Sub UpdateDrawing()
        ' The header code page is set to a fixed value each time, before the drawables are built.
        m_cModel.Header.DrawingCodePage = CType(950, DrawingCodePage)
        ' Layout 0 builds from model space; any other index builds from the active layout, passing
        ' Nothing as the third argument.
        If m_iLayoutToDisplay = 0 Then
            m_cGDIGraphics3D.CreateDrawables(m_cModel)
            m_cModelBounds = New Bounds3D()
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
            CalculateTo2DTransform()
            Invalidate()
        Else
            m_cGDIGraphics3D.CreateDrawables(m_cModel, m_cModel.ActiveLayout, Nothing)
            m_cModelBounds = New Bounds3D()
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
            CalculateTo2DTransform()
            Invalidate()
        End If
        Invalidate()
    End Sub

    ''' <summary>
    ''' The index follows PopulateComboLayout's order: 0 for Model and 1 for Paper Space.
    ''' </summary>
    Public Sub UpdateLayout(iLayoutIndex As Integer)
        m_iLayoutToDisplay = iLayoutIndex
        UpdateDrawing()
    End Sub

    ''' <summary>
    ''' Always offers Model; Paper Space is offered only when the active layout has entities. Any
    ''' exception is swallowed, which can leave the combo partly filled.
    ''' </summary>
    Public Sub PopulateComboLayout(cCombo As ToolStripComboBox)
        Try
            cCombo.Items.Clear()
            cCombo.Items.Add("Model")
            If Not m_cModel.ActiveLayout Is Nothing Then
                If m_cModel.ActiveLayout.Entities.Count > 0 Then
                    cCombo.Items.Add("Paper Space")
                End If
            End If
            cCombo.SelectedIndex = 0
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Generals Utils"

    ''' <summary>
    ''' Screen to model: the inverse of the stored matrix, which includes m_cModelTransform, is
    ''' applied and Z is dropped.
    ''' </summary>
    Public Function ConvertVideoPoint2Model(cScreenSpaceCoordinates As Point2D) As Point2D
        Dim cReverseMatrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()
        Return cReverseMatrix4D.TransformTo2D(cScreenSpaceCoordinates)
    End Function

    ''' <summary>
    ''' Same mapping for an integer screen point, widened to PointF first.
    ''' </summary>
    Public Function ConvertVideoPoint2Model(cScreenSpaceCoordinates As Point) As Point2D
        Dim cReverseMatrix4D = m_cGDIGraphics3D.To2DTransform.GetInverse()
        Return cReverseMatrix4D.TransformTo2D(CType(cScreenSpaceCoordinates, PointF))
    End Function

    ''' <summary>
    ''' Model to screen pixels through the current matrix; WinZoom uses this to redraw its rectangle
    ''' after view changes.
    ''' </summary>
    Public Function ConvertModelPoint2Video(cModelPoint As Point2D) As Point
        Dim cReverseMatrix4D = m_cGDIGraphics3D.To2DTransform
        Return cReverseMatrix4D.Transform(cModelPoint)
    End Function

#End Region

    ''' <summary>
    ''' The fit and the zoom pivot both depend on client size, so the matrix is rebuilt on every
    ''' resize.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        CalculateTo2DTransform()
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Antialiasing applies both to the drawables and to the origin marker drawn afterwards.
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality

        Try
            m_cGDIGraphics3D.Draw(e.Graphics, ClientRectangle)

            If m_bShowOrigin = True Then
                Dim cBlue As New Pen(System.Drawing.Color.Blue)
                Dim cRed As New Pen(System.Drawing.Color.Red)
                Dim cGreen As New Pen(System.Drawing.Color.Green)

                Dim cBlueBrush As New SolidBrush(System.Drawing.Color.Blue)
                Dim cFont As New Font("Arial", 12)

                Dim cRedBrush As New SolidBrush(System.Drawing.Color.Red)
                Dim cGreenBrush As New SolidBrush(System.Drawing.Color.Green)

                ' Screen position of model 0,0; the transform is reset so that the marker sizes
                ' are in plain pixels.
                Dim pointOrigin As Point = ConvertModelPoint2Video(New WW.Math.Point2D(0, 0))
                e.Graphics.ResetTransform()
                ' The dot is centred on the origin by offsetting it half its diameter in each
                ' direction.
                e.Graphics.FillEllipse(cBlueBrush, CInt(pointOrigin.X - (m_iDiamCentre / 2)), CInt(pointOrigin.Y - (m_iDiamCentre / 2)), m_iDiamCentre, m_iDiamCentre)
                e.Graphics.DrawLine(cRed, pointOrigin.X, pointOrigin.Y, pointOrigin.X + m_iLenAx, pointOrigin.Y)
                ' The arrow-head strokes run m_iLenArrow pixels back along the axis and 3 pixels
                ' to either side.
                e.Graphics.DrawLine(cRed, pointOrigin.X + m_iLenAx, pointOrigin.Y, pointOrigin.X + m_iLenAx - m_iLenArrow, pointOrigin.Y + 3)
                e.Graphics.DrawLine(cRed, pointOrigin.X + m_iLenAx, pointOrigin.Y, pointOrigin.X + m_iLenAx - m_iLenArrow, pointOrigin.Y - 3)
                e.Graphics.DrawString("X", cFont, cRedBrush, pointOrigin.X + m_iLenAx + 3, pointOrigin.Y - 9)

                ' The Y arrow goes up the screen (negative Y) because the fit maps model Y upward.
                e.Graphics.DrawLine(cGreen, pointOrigin.X, pointOrigin.Y, pointOrigin.X, pointOrigin.Y - m_iLenAx)
                e.Graphics.DrawLine(cGreen, pointOrigin.X, pointOrigin.Y - m_iLenAx, pointOrigin.X + 3, pointOrigin.Y - m_iLenAx + m_iLenArrow)
                e.Graphics.DrawLine(cGreen, pointOrigin.X, pointOrigin.Y - m_iLenAx, pointOrigin.X - 3, pointOrigin.Y - m_iLenAx + m_iLenArrow)
                e.Graphics.DrawString("Y", cFont, cGreenBrush, pointOrigin.X - 9, pointOrigin.Y - m_iLenAx - 20)
                cBlue.Dispose() : cRed.Dispose() : cGreen.Dispose() : cFont.Dispose()
                cBlueBrush.Dispose() : cRedBrush.Dispose() : cGreenBrush.Dispose()
            End If

            ' The rubber band is painted last so that it appears over the drawing; any paint error
            ' is swallowed and leaves the frame as drawn so far.
            If m_cWinZoom.IsActive Then
                m_cWinZoom.ProcessOnPaint(e.Graphics)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The press position is recorded for any button; panning later reads it only while the middle
    ''' button is held.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)

        m_cPointMouseClickLocation = e.Location
        m_bMouseDown = True
        ' While window zoom is armed, the press starts the rectangle at this point.
        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessMouseButtonDown(e)
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' ProcessMouseButtonUp disarms WinZoom, so each ZoomWindow call yields one rectangle.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        m_bMouseDown = False
        If m_cWinZoom.IsActive Then
            If m_cWinZoom.ProcessMouseButtonUp(e) Then
                ApplyZoomWindow()
            Else
                Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A double click restores the fitted view.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        FitToScreen()
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If m_cWinZoom.IsActive Then
            m_cWinZoom.ProcessMouseMove(e)
            Invalidate()
        Else
            ' Panning needs the middle button held and a press seen by this control.
            If e.Button = Windows.Forms.MouseButtons.Middle Then
                If Not m_bMouseDown Then
                    Return
                End If

                Invalidate()

                ' Delta since the last move: going from (100,100) to (110,95) adds (10,-5) pixels
                ' to the pan.
                Dim iX As Integer = e.X - m_cPointMouseClickLocation.X
                Dim iY As Integer = e.Y - m_cPointMouseClickLocation.Y
                m_cVecTranslation += New Vector3D(iX, iY, 0)
                CalculateTo2DTransform()
                Invalidate()
                m_cPointMouseClickLocation = e.Location
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zooms about the cursor, so the model point under the mouse stays under it.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)

        ' The matrix from before the zoom is used to find the model point under the cursor.
        Dim oTransform2D As Matrix4D = CalculateTo2DTransform()
        Dim iWheelDirection As Integer = Math.Sign(e.Delta)
        ' A negative wheel delta zooms in and a positive one zooms out.
        If iWheelDirection < 0 Then
            m_dZoomFactor *= 1.1
        ElseIf iWheelDirection > 0 Then
            m_dZoomFactor /= 1.1
        End If

        Dim cMouseWheelPoint As New Point3D(e.X, e.Y, 0)

        Dim inverse As Matrix4D = oTransform2D.GetInverse()
        Dim pointBeforeZoom As Point3D = inverse.Transform(cMouseWheelPoint)

        ' The same model point, run through the zoomed matrix, may have moved on screen.
        Dim oTransform2DAfterZoom As Matrix4D = CalculateTo2DTransform()
        Dim afterZoom As Point3D = oTransform2DAfterZoom.Transform(pointBeforeZoom)
        ' The pan is corrected by the drift. If the cursor is at (400,300) and the point landed at
        ' (420,310), the pan changes by (-20,-10).
        m_cVecTranslation += cMouseWheelPoint - afterZoom

        CalculateTo2DTransform()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Builds the view matrix, read right to left. GetScaleTransform maps the model extents into
    ''' the client area inset by 5 pixels, with the low corner at the bottom so model Y points up.
    ''' Zoom then scales about the client centre, and the pixel pan is applied last. The renderer
    ''' receives this matrix times m_cModelTransform; callers receive it without that factor.
    ''' </summary>
    Private Function CalculateTo2DTransform() As Matrix4D
        Dim to2DTransform As Matrix4D
        Dim dMargin As Double = 5
        Dim to2DTransformDecal As Matrix4D = Matrix4D.Identity


        If m_cGDIGraphics3D IsNot Nothing Then


            If (m_cModel IsNot Nothing) And (m_cModelBounds IsNot Nothing) Then

                ' Half the client size is the pivot for the zoom scaling.
                Dim height As Double = ClientSize.Height / 2
                Dim width As Double = ClientSize.Width / 2
                to2DTransformDecal = Transformation4D.Translation(m_cVecTranslation) * _
                    Transformation4D.Translation(width, height, 0) * _
                    Transformation4D.Scaling(m_dZoomFactor) * _
                    Transformation4D.Translation(-width, -height, 0) * _
                    WW.Cad.Base.DxfUtil.GetScaleTransform(m_cModelBounds.Corner1, m_cModelBounds.Corner2, m_cModelBounds.Center, _
                      New Point3D(dMargin, ClientSize.Height - dMargin, 0), _
                      New Point3D(ClientSize.Width - dMargin, dMargin, 0), _
                        New WW.Math.Point3D(ClientSize.Width / 2, ClientSize.Height / 2, 0))

                ' This stored product is what Draw and the point-conversion helpers use.
                m_cGDIGraphics3D.To2DTransform = to2DTransformDecal * m_cModelTransform
                to2DTransform = to2DTransformDecal
            End If
        End If
        Return to2DTransform
    End Function

    ''' <summary>
    ''' Loads a file into a fresh model and renderer, refits the view and returns whether it
    ''' succeeded.
    ''' </summary>
    Private Function OpenCADFile(ByVal strFile As String) As Boolean
        Dim bRet As Boolean = False
        ' An empty path (or Nothing) is rejected without touching the current drawing.
        If strFile = "" Then
            Return False
        End If

        Try
            Dim strExt As String = System.IO.Path.GetExtension(strFile)
            Dim strPath As String = System.IO.Path.GetDirectoryName(strFile)
            ' The extension check ignores case; any extension other than .dwg goes to the DXF
            ' reader.
            If String.Compare(strExt, ".dwg", True) = 0 Then
                m_cModel = WW.Cad.IO.DwgReader.Read(strFile)
            Else
                m_cModel = WW.Cad.IO.DxfReader.Read(strFile)
            End If

            ' External references are resolved relative to the drawing's own folder.
            m_cModel.LoadExternalReferences(strPath)

            ' Update of the DxfModelToDrawablesMapping
            Dim cGraphicsConfig As New GraphicsConfig(BackColor)
            cGraphicsConfig.NoOfArcLineSegments = 400
            cGraphicsConfig.NoOfSplineLineSegments = 400
            cGraphicsConfig.CorrectColorForBackgroundColor = True
            ' The new renderer is configured to correct entity colours against the control's
            ' background colour.
            m_cGDIGraphics3D = New GDIGraphics3D(cGraphicsConfig)

            m_cGDIGraphics3D.CreateDrawables(m_cModel)
            ' Extents are measured before the origin point is added, so the fit covers only the
            ' drawing itself.
            m_cModelBounds = New Bounds3D()
            m_cGDIGraphics3D.BoundingBox(m_cModelBounds, m_cModelTransform)
            CalculateTo2DTransform()

            'GARSAVIK : Add Point to show the origin 
            m_cDXFPointOrigin = New DxfPoint(New Point3D(0, 0, 0))

            ' A new origin point is made for each model. When it is shown it is added after the
            ' fit, and the drawables are rebuilt below so that it gets painted.
            If (m_bShowOrigin = True) Then
                m_cModel.Entities.Add(m_cDXFPointOrigin)
            End If

            'Redraw 
            m_cGDIGraphics3D.CreateDrawables(m_cModel)
            Invalidate()

            bRet = True
        Catch e As Exception
            ' A load error shows the message; the caller keeps the drawing it had.
            MessageBox.Show("Error: " & e.Message, "IxlaNix", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            bRet = False
        End Try
        Return bRet
    End Function

End Class

''' <summary>
''' Rubber-band state for window zoom. IsActive means armed, and m_bOnDrawing covers the span from
''' press to release. Both are reset on release.
''' </summary>
Public Class WinZoom
    Private m_cViewer As GARSAVIKCtrlCADViewer
    ''' <summary>
    ''' The press point and the current point, both in model coordinates, so the rectangle stays on
    ''' the same part of the drawing if the view changes during the drag.
    ''' </summary>
    Private m_cP0 As Point2D
    Private m_cP1 As Point2D
    Private m_bIsActive As Boolean
    Private m_bOnDrawing As Boolean

    Public Sub New(cViewer As GARSAVIKCtrlCADViewer)
        m_cViewer = cViewer
    End Sub

    Public Property IsActive() As Boolean
        Get
            Return m_bIsActive
        End Get
        Set(value As Boolean)
            m_bIsActive = value
        End Set
    End Property

    ''' <summary>
    ''' Signed pixel sizes from release, which are negative when the drag went up or left.
    ''' </summary>
    Private m_dWidth As Double
    Public ReadOnly Property Width() As Double
        Get
            Return m_dWidth
        End Get
    End Property

    Private m_dHeight As Double
    Public ReadOnly Property Height() As Double
        Get
            Return m_dHeight
        End Get
    End Property

    Public ReadOnly Property Origin() As Point
        Get
            Return m_cP0
        End Get
    End Property

    ''' <summary>
    ''' Screen-pixel corners from release: Corner1 holds the minimum X and Y, Corner2 the maximum,
    ''' whatever the drag direction.
    ''' </summary>
    Private m_corner1 As Point2D
    Public ReadOnly Property Corner1() As Point2D
        Get
            Return m_corner1
        End Get
    End Property

    Private m_corner2 As Point2D
    Public ReadOnly Property Corner2() As Point2D
        Get
            Return m_corner2
        End Get
    End Property

    ''' <summary>
    ''' Paints only while armed, while dragging and once the rectangle is non-empty.
    ''' </summary>
    Public Sub ProcessOnPaint(g As Graphics)
        If Not m_bIsActive Then
            Return
        End If

        If Not m_bOnDrawing Then
            Return
        End If

        If m_cP0 = m_cP1 Then
            Return
        End If

        Draw(g)
    End Sub

    Private Sub Draw(g As Graphics)
        Dim pen As New Pen(brush:=System.Drawing.Brushes.MidnightBlue, width:=-1.0F)
        pen.DashStyle = DashStyle.Dot
        ' The corners are converted with the current matrix on every paint.
        Dim start As Point = m_cViewer.ConvertModelPoint2Video(m_cP0)
        Dim finish As Point = m_cViewer.ConvertModelPoint2Video(m_cP1)
        g.DrawLine(pen, start.X, start.Y, finish.X, start.Y)
        g.DrawLine(pen, finish.X, start.Y, finish.X, finish.Y)
        g.DrawLine(pen, finish.X, finish.Y, start.X, finish.Y)
        g.DrawLine(pen, start.X, finish.Y, start.X, start.Y)
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Start and current point are made equal, so nothing is painted until the mouse moves.
    ''' </summary>
    Public Function ProcessMouseButtonDown(e As MouseEventArgs) As Boolean
        m_cP0 = m_cViewer.ConvertVideoPoint2Model(e.Location)
        m_cP1 = m_cP0
        m_bOnDrawing = True
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when a drag was in progress. The viewer then calls ApplyZoomWindow;
    ''' otherwise it just repaints.
    ''' </summary>
    Public Function ProcessMouseButtonUp(e As MouseEventArgs) As Boolean

        If m_bOnDrawing Then
            m_cP1 = m_cViewer.ConvertVideoPoint2Model(e.Location)
            Dim point1 As Point = m_cViewer.ConvertModelPoint2Video(m_cP0)
            Dim point2 As Point = m_cViewer.ConvertModelPoint2Video(m_cP1)
            m_dWidth = point2.X - point1.X
            m_dHeight = point2.Y - point1.Y
            m_corner1 = New Point2D(Math.Min(point1.X, point2.X), Math.Min(point1.Y, point2.Y))
            m_corner2 = New Point2D(Math.Max(point1.X, point2.X), Math.Max(point1.Y, point2.Y))
            ' Disarms after one rectangle; ZoomWindow must be called again for another.
            m_bIsActive = False
            m_bOnDrawing = False
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Tracks the current corner only while dragging; the return value is always True and the
    ''' viewer ignores it.
    ''' </summary>
    Public Function ProcessMouseMove(e As MouseEventArgs) As Boolean
        If m_bOnDrawing Then
            m_cP1 = m_cViewer.ConvertVideoPoint2Model(e.Location)
        End If

        Return True

    End Function

End Class
