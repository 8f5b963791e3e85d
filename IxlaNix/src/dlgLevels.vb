' Shows the viewer's layers in a three-column grid (name, visibility checkbox, colour) and writes
' each edit straight back to the matching DxfLayer, redrawing the viewer afterwards. Load fills
' one row per layer, so a row index is also an index into DxfModel.Layers. A single colour picker
' floats over whichever colour cell is clicked and recolours the layer whose row it holds in its
' Tag. A separate toggle and picker recolour every element at once and save their state with
' SaveSetting so Load can restore it.
Imports System.ComponentModel
Imports IxlaNix.HighDpiHelper
Imports Infragistics
Imports WW.Cad.Base
Imports WW.Cad.Model
Imports WW.Cad.Model.Tables


Public Class dlgLevels
    ''' <summary>
    ''' Set while the code changes picker values itself; only the per-layer picker's ColorChanged
    ''' handler checks it, so those changes do not recolour a layer.
    ''' </summary>
    Dim bOnInit As Boolean
    Dim m_cCADViewerCtrl As GARSAVIKCtrlCADViewer

    ''' <summary>
    ''' Load reads this viewer's DxfModel, so the property must be assigned before the form is
    ''' shown.
    ''' </summary>
    Public WriteOnly Property IxlaNix() As GARSAVIKCtrlCADViewer
        Set(value As GARSAVIKCtrlCADViewer)
            m_cCADViewerCtrl = value
        End Set
    End Property

    Private Sub dlgLevels_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Infragistics.Win.DpiUtilities.MaxInfragisticsDpiAwareness = Infragistics.Win.InfragisticsDpiAwareness.PerMonitorV2
        ' Adjust control images for current dpi scale
        Try
            ' A failure while rescaling images is ignored so the dialog still opens.
            AdjustControlImagesDpiScale(Me)
        Catch ex As Exception

        End Try
        bOnInit = True
        initGridLevels()
        ' Adds all rows in one call and then fills them by index, keeping row i paired with
        ' Layers.Item(i).
        GridLevels.Rows.Add(m_cCADViewerCtrl.DxfModel.Layers.Count)
        For i As Integer = 0 To m_cCADViewerCtrl.DxfModel.Layers.Count - 1
            Dim cLayer As DxfLayer = m_cCADViewerCtrl.DxfModel.Layers.Item(i)
            GridLevels.Rows(i).Cells(0).Value = cLayer.Name
            GridLevels.Rows(i).Cells(1).Value = cLayer.Enabled
            Try
                ' Indexed colours are resolved through the classic indexed palette; if conversion
                ' throws, the cell keeps its default background.
                Dim iRGB As Integer = cLayer.Color.ToArgb(DxfIndexedColorSet.AcadClassicIndexedColors)
                GridLevels.Rows(i).Cells(2).Style.BackColor = System.Drawing.Color.FromArgb(iRGB)
            Catch ex As Exception

            End Try
        Next

        'load last color
        ToggleColorElms.Checked = CBool(GetSetting("IxlaNix", "Settings", "ConvertElementsColor", 0))

        ' Expected format is "A;R;G;B;Name", as ColorPickerElms_ColorChanged writes it. For
        ' example "255;255;0;0;Red" gives FromArgb(255, 255, 0, 0) and the picker text "Red". Val
        ' turns a non-numeric field into 0.
        Dim sColorRange As String = GetSetting("IxlaNix", "Settings", "ConvertElementsToColor", "")
        If sColorRange <> "" Then
            Dim sColorARGB As String() = Split(sColorRange, ";")
            Dim A As Integer = Val(sColorARGB(0))
            Dim R As Integer = Val(sColorARGB(1))
            Dim G As Integer = Val(sColorARGB(2))
            Dim B As Integer = Val(sColorARGB(3))
            Dim c As System.Drawing.Color = System.Drawing.Color.FromArgb(A, R, G, B)
            ColorPickerElms.Color = c
            If sColorARGB.Length > 4 Then
                If sColorARGB(4) <> "" Then
                    ColorPickerElms.Text = sColorARGB(4)
                End If
            End If
        End If
        bOnInit = False
    End Sub

    ''' <summary>
    ''' The floating picker was placed using the cell rectangle at click time, so it is hidden once
    ''' resizing could move that cell.
    ''' </summary>
    Private Sub dlgLevels_ResizeBegin(sender As Object, e As EventArgs) Handles MyBase.ResizeBegin
        ColorPickerLevel.Visible = False
        GridLevels.ClearSelection()
    End Sub

    ''' <summary>
    ''' Scrolling moves the cells under the picker, so it is hidden for the same reason as on
    ''' resize.
    ''' </summary>
    Private Sub GridLevels_Scroll(sender As Object, e As ScrollEventArgs) Handles GridLevels.Scroll
        ColorPickerLevel.Visible = False
        GridLevels.ClearSelection()
    End Sub

    Private Sub GridLevels_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridLevels.CellContentClick
        If e.ColumnIndex = 1 Then
            If e.RowIndex >= 0 Then
                GridLevels.CurrentCell = GridLevels.Rows(e.RowIndex).Cells(e.ColumnIndex)
                ' EditedFormattedValue gives the checkbox state including the uncommitted click,
                ' whereas Value would still hold the state before it.
                Dim b As Boolean = CBool(GridLevels.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue)
                Dim layer As DxfLayer = m_cCADViewerCtrl.DxfModel.Layers.Item(e.RowIndex)
                layer.Enabled = b
                m_cCADViewerCtrl.UpdateDrawing()
            End If
        End If
    End Sub


    Private Sub GridLevels_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles GridLevels.CellClick
        ColorPickerLevel.Visible = False
        If e.RowIndex >= 0 Then
            If e.ColumnIndex = 2 Then
                ' The rectangle is relative to the grid. The picker is moved to the grid's parent,
                ' so the grid's Left and Top are added. Example: grid Left 10, rect.Right 300,
                ' width 100 gives Left = 10 + 300 - 100 - 1 = 209.
                Dim rect As Rectangle = GridLevels.GetCellDisplayRectangle(2, e.RowIndex, True)
                ColorPickerLevel.Parent = GridLevels.Parent
                ColorPickerLevel.BringToFront()
                ColorPickerLevel.Width = rect.Width
                ColorPickerLevel.Left = GridLevels.Left + rect.Right - ColorPickerLevel.Width - 1
                ColorPickerLevel.Top = GridLevels.Top + rect.Top
                ' Tag tells ColorChanged which layer to recolour. Showing the cell's colour in the
                ' picker raises ColorChanged too, which bOnInit makes it ignore.
                ColorPickerLevel.Tag = e.RowIndex

                bOnInit = True
                ColorPickerLevel.Color = GridLevels.Rows(e.RowIndex).Cells(2).Style.BackColor
                bOnInit = False
                ColorPickerLevel.Visible = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Applies the current checkbox cell's edited state to its layer on each grid invalidation, not
    ''' only on clicks. This means UpdateDrawing runs on every repaint while a visibility cell is
    ''' current.
    ''' </summary>
    Private Sub GridLevels_Invalidated(sender As Object, e As InvalidateEventArgs) Handles GridLevels.Invalidated
        If GridLevels.CurrentCell IsNot Nothing Then
            If GridLevels.CurrentCell.ColumnIndex = 1 Then
                If GridLevels.CurrentCell.RowIndex >= 0 Then
                    Dim b As Boolean = CBool(GridLevels.Rows(GridLevels.CurrentCell.RowIndex).Cells(GridLevels.CurrentCell.ColumnIndex).EditedFormattedValue)
                    Dim layer As DxfLayer = m_cCADViewerCtrl.DxfModel.Layers.Item(GridLevels.CurrentCell.RowIndex)
                    layer.Enabled = b
                    m_cCADViewerCtrl.UpdateDrawing()
                End If
            End If
        End If
    End Sub

    Private Sub ColorPickerLevel_ColorChanged(sender As Object, e As EventArgs) Handles ColorPickerLevel.ColorChanged
        If bOnInit Then Exit Sub
        ' Row index stored by GridLevels_CellClick, used directly as the layer index.
        Dim iIndex As Integer = CInt(ColorPickerLevel.Tag)
        Dim cLayer As DxfLayer = m_cCADViewerCtrl.DxfModel.Layers.Item(iIndex)
        ' Replaces the layer colour, indexed or not, with an RGB colour built from the picked
        ' value.
        cLayer.Color = WW.Cad.Model.Color.CreateFromRgb(ColorPickerLevel.Color.ToArgb)
        GridLevels.Rows(iIndex).Cells(2).Style.BackColor = ColorPickerLevel.Color
        m_cCADViewerCtrl.UpdateDrawing()
    End Sub

    Private Sub ToggleColorElms_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleColorElms.CheckedChanged
        ' Saving happens on every change, including when Load sets Checked from the stored value.
        SaveSetting("IxlaNix", "Settings", "ConvertElementsColor", CStr(Val(ToggleColorElms.Checked)))

        If ToggleColorElms.Checked Then
            m_cCADViewerCtrl.ConvertAllElementsToColor(ColorPickerElms.Color)
        Else
            ' Turning the toggle off undoes the conversion by reloading the drawing rather than
            ' restoring each colour.
            ResetAllElementColors()
        End If
        m_cCADViewerCtrl.UpdateDrawing()
    End Sub

    Private Sub ColorPickerElms_ColorChanged(sender As Object, e As EventArgs) Handles ColorPickerElms.ColorChanged
        SaveSetting("IxlaNix", "Settings", "ConvertElementsToColor", CStr(ColorPickerElms.Color.A) & ";" &
                    CStr(ColorPickerElms.Color.R) & ";" & CStr(ColorPickerElms.Color.G) & ";" &
                    CStr(ColorPickerElms.Color.B) & ";" & ColorPickerElms.Color.Name)
        If ToggleColorElms.Checked Then
            m_cCADViewerCtrl.ConvertAllElementsToColor(ColorPickerElms.Color)
            m_cCADViewerCtrl.UpdateDrawing()
        End If
    End Sub


    Private Sub ResetAllElementColors()
        ' The reload also discards layer visibility and colour edits made here, so the loop below
        ' rewrites the existing rows by index from the model as reloaded.
        m_cCADViewerCtrl.ReloadDrawing()

        For i As Integer = 0 To m_cCADViewerCtrl.DxfModel.Layers.Count - 1
            Dim cLayer As DxfLayer = m_cCADViewerCtrl.DxfModel.Layers.Item(i)
            GridLevels.Rows(i).Cells(0).Value = cLayer.Name
            GridLevels.Rows(i).Cells(1).Value = cLayer.Enabled
            ' The layer's own colour, indexed or RGB, as on load.
            Dim c As WW.Cad.Model.Color = cLayer.Color
            Try
                ' Unlike Load, no palette is passed to ToArgb; if it throws, the cell keeps its
                ' previous colour.
                GridLevels.Rows(i).Cells(2).Style.BackColor = System.Drawing.Color.FromArgb(c.ToArgb)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Builds the columns in the fixed order the handlers rely on: cell 0 name, 1 visibility
    ''' checkbox, 2 colour.
    ''' </summary>
    Private Sub initGridLevels()
        With GridLevels
            .Columns.Clear()
            .Columns.Add("Name", My.Resources.SN_NAME)
            .Columns.Add(New DataGridViewCheckBoxColumn())

            .Columns.Add("Color", My.Resources.SN_COLOR)
            .ColumnHeadersVisible = True
            .RowHeadersVisible = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(0).ReadOnly = True
            ' Name and colour are read-only, so a colour is changed only through the floating
            ' picker.
            .Columns(2).ReadOnly = True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            ' EditOnEnter puts a cell into edit mode as soon as it becomes current, which the
            ' checkbox handlers' use of EditedFormattedValue depends on.
            .EditMode = DataGridViewEditMode.EditOnEnter
            ' Names are set after the columns are added; the checkbox column was added without one
            ' and gets its name here.
            .Columns(0).Name = My.Resources.SN_NAME
            .Columns(1).Name = My.Resources.SN_VISIBLE
            .Columns(2).Name = My.Resources.SN_COLOR
            .Rows.Clear()
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .ClearSelection()
            .Refresh()

        End With
    End Sub

End Class
