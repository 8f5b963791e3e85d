Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>The viewer's features through Program, dlgCADViewer and its dialogs, then the rules they rest on.
''' Plan's model extents are (0,0)-(200,100); see Ui.Plan.</summary>
Public Class ViewerTests
    ''' <summary>
    ''' Used as the button in every left-button Mouse call; inside this class, Left means this field
    ''' and nothing else.
    ''' </summary>
    Private ReadOnly Left As MouseButtons = MouseButtons.Left

    ''' <summary>
    ''' Program.Main runs its viewer in a loop until it closes, so every check happens in a
    ''' WhenShown timer callback, which closes the viewer so Main can return; the label is only
    ''' compared after that.
    ''' </summary>
    <Fact> Sub StartWithAPathShowsItFitted_WithoutOneCancelEnds()
        Ui.Run(Sub()
                   ' Deleting the stored IxlaNix settings first keeps saved bounds or colours from
                   ' an earlier test from changing the fit or the colours checked here.
                   ResetSettings()
                   Dim label As String = Nothing
                   ' The timer polls every 50 ms and acts once, on the first visible viewer form,
                   ' then disposes itself.
                   WhenShown(Function(f) TypeOf f Is dlgCADViewer,
                             Sub(f)
                                 Dim v = DirectCast(f, dlgCADViewer)
                                 label = v.tsLabel.Text
                                 AssertFitted(v.IproCtrlCADViewer, 200, 100)
                                 v.Close()
                             End Sub)
                   ' If no viewer ever appears, this call blocks until the 30 s watchdog closes
                   ' every window and Run rethrows a TimeoutException.
                   Program.Main({Plan})
                   Assert.Equal(Plan, label)

                   ' No argument: a file dialog asks; its Cancel ends the program (a viewer would hang until the watchdog).
                   Dim asked As Form = Nothing
                   ' Any visible form is accepted because the first one to open is the dialog; the
                   ' assertions after Main prove it was not a viewer.
                   WhenShown(Function(f) True, Sub(f)
                                                   asked = f
                                                   ' Find searches the control tree depth first; if no
                                                   ' Cancel button exists, PerformClick on Nothing
                                                   ' throws, and WhenShown records that as the failure
                                                   ' and closes all windows.
                                                   Find(Of Button)(f, Function(b) b.Text = "Cancel").PerformClick()
                                               End Sub)
                   Program.Main({})
                   Assert.NotNull(asked)
                   Assert.IsNotType(Of dlgCADViewer)(asked)
               End Sub)
    End Sub

    <Fact> Sub OpenAnotherDrawingShowsItFittedWithItsLayouts()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer
                   Dim open = Sub(file As String)
                                  ' The filter skips the viewer itself and any message box, so
                                  ' only the open dialog gets the path typed into its editable
                                  ' combo box.
                                  WhenShown(Function(f) f IsNot v AndAlso Not IsMessageBox(f),
                                            Sub(f)
                                                Find(Of ComboBox)(f, Function(x) x.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                                Find(Of Button)(f, Function(x) x.Text = "Open").PerformClick()
                                            End Sub)
                                  ' The callback is armed before this click because the dialog is
                                  ' modal: the click returns only after the dialog has closed.
                                  v.tsBtnFileOpen.PerformClick()
                              End Sub
                   open(Detail)
                   Assert.Equal(Detail, c.CADFile)
                   ' Detail has no paper-space entity, so Model is the only entry, unlike Plan's
                   ' two.
                   Assert.Equal({"Model"}, v.tsComboLayout.Items.Cast(Of String)())
                   ' 50 by 40 is the extent of Detail's single line from (0,0) to (50,40).
                   AssertFitted(c, 50, 40)

                   ' A drawing that fails to load is reported and the viewer keeps the one it shows.
                   Dim dwg = Path.ChangeExtension(Detail, ".dwg")
                   ' An empty file with this extension fails to load. MessageOf arms a timer that
                   ' reads the error box inside its modal loop and closes it.
                   File.WriteAllText(dwg, "")
                   ' MessageText joins every private string field of the box with "|", so Contains
                   ' is used rather than Equal.
                   Assert.Contains("DWG", MessageOf(Sub() open(dwg)))
                   Assert.Equal(Detail, c.CADFile)
                   AssertFitted(c, 50, 40)
               End Sub)
    End Sub

    <Fact> Sub ZoomButtonsWheelPanWindowAndDoubleClick()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer, s = c.ClientSize
                   ' span is the pixel width of Plan's 200 model units, so span() / s0 measures
                   ' the zoom factor whatever the client size.
                   Dim span = Function() Px(c, 200, 0).X - Px(c, 0, 0).X
                   Dim s0 = span()
                   ' The model point under the client centre is recorded so the next check can
                   ' show that zooming keeps it on that pixel.
                   Dim mc = c.ConvertVideoPoint2Model(New Point(s.Width \ 2, s.Height \ 2))
                   v.tsZoomUp.PerformClick()
                   ' One zoom step scales by about 1.1, and the following zoom-down must bring the
                   ' scale back to within 1%.
                   Assert.InRange(span() / s0, 1.09, 1.11)
                   Assert.Equal(New Point(s.Width \ 2, s.Height \ 2), c.ConvertModelPoint2Video(mc)) ' about the client centre
                   v.tsZoomDown.PerformClick()
                   Assert.InRange(span() / s0, 0.99, 1.01)
                   ' Zooming in first and then fitting proves that Fit resets both scale and
                   ' offset.
                   v.tsZoomUp.PerformClick() : v.tsFitView.PerformClick()
                   AssertFitted(c, 200, 100)

                   ' Wheel toward the user zooms in about the cursor: the model point under it stays put.
                   Dim m = c.ConvertVideoPoint2Model(New Point(300, 120))
                   ' A delta of -120 is one notch toward the user; the model point m must map back
                   ' to exactly (300,120).
                   Mouse(c, "OnMouseWheel", MouseButtons.None, 300, 120, -120)
                   Assert.InRange(span() / s0, 1.09, 1.11)
                   Assert.Equal(New Point(300, 120), c.ConvertModelPoint2Video(m))

                   ' Middle button drag pans by the mouse motion.
                   Dim o = Px(c, 0, 0)
                   ' Down at (50,50), then moves to (70,45) and (80,40): the total motion is +30 x
                   ' and -10 y. With two moves, a pan built from each step's delta must still add
                   ' up to that total.
                   Mouse(c, "OnMouseDown", MouseButtons.Middle, 50, 50)
                   Mouse(c, "OnMouseMove", MouseButtons.Middle, 70, 45)
                   Mouse(c, "OnMouseMove", MouseButtons.Middle, 80, 40)
                   Mouse(c, "OnMouseUp", MouseButtons.Middle, 80, 40)
                   Assert.Equal(New Point(o.X + 30, o.Y - 10), Px(c, 0, 0))

                   ' Zoom window: the window's centre comes to the client's centre, its size fills the client.
                   v.tsFitView.PerformClick()
                   ' (400,250) is the centre of the window dragged from (300,200) to (500,300).
                   m = c.ConvertVideoPoint2Model(New Point(400, 250))
                   v.tsZoomWin.PerformClick()
                   Mouse(c, "OnMouseDown", Left, 300, 200)
                   Mouse(c, "OnMouseMove", Left, 500, 300)
                   Mouse(c, "OnMouseUp", Left, 500, 300)
                   Dim p = c.ConvertModelPoint2Video(m)
                   Assert.InRange(p.X - s.Width / 2, -1, 1)
                   Assert.InRange(p.Y - s.Height / 2, -1, 1)
                   ' The window is 200x100 px, so filling the client multiplies the fitted scale
                   ' by min(W/200, H/100). For example, a 600x400 client gives min(3, 4) = 3.
                   Assert.InRange(span() / s0, Math.Min(s.Width / 200, s.Height / 100) * 0.99, Math.Min(s.Width / 200, s.Height / 100) * 1.01)

                   ' A double click at any point is expected to fit the whole model again.
                   Mouse(c, "OnMouseDoubleClick", Left, 10, 10)
                   AssertFitted(c, 200, 100)
               End Sub)
    End Sub

    <Fact> Sub LayoutComboOffersPaperSpaceAndShowsIt()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer
                   ' Plan's LINE with group 67 set to 1 lies in paper space, which adds the second
                   ' entry.
                   Assert.Equal({"Model", "Paper Space"}, v.tsComboLayout.Items.Cast(Of String)())
                   v.tsComboLayout.SelectedIndex = 1
                   ' The paper-space line runs from (0,0) to (400,300), so that layout fits to 400
                   ' by 300.
                   AssertFitted(c, 400, 300)
                   v.tsShowOrigin.PerformClick() ' the origin toggle keeps Paper Space shown
                   AssertFitted(c, 400, 300)
                   v.tsComboLayout.SelectedIndex = 0
                   AssertFitted(c, 200, 100)
               End Sub)
    End Sub

    <Fact> Sub ShowOriginDrawsAxesAtModelZero()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer, bg = c.BackColor
                   ' onX and onY are 7x7 squares 30 px out along each axis from the pixel of the
                   ' model origin.
                   Dim o = Px(c, 0, 0), onX = Around(New Point(o.X + 30, o.Y)), onY = Around(New Point(o.X, o.Y - 30))
                   v.tsShowOrigin.PerformClick()
                   ' Snap paints off-screen by calling OnPaint directly, so no window message has
                   ' to arrive before the pixels are read.
                   Dim b = Snap(c)
                   ' Count accepts pixels that are at least 40% of the ink colour over the
                   ' background, so anti-aliased axis pixels are counted too.
                   Assert.True(Count(b, Color.Red, bg, onX) > 0, "red X axis")
                   Assert.True(Count(b, Color.Green, bg, onY) > 0, "green Y axis")
                   v.tsShowOrigin.PerformClick()
                   b = Snap(c)
                   Assert.Equal(0, Count(b, Color.Red, bg, onX) + Count(b, Color.Green, bg, onY))
               End Sub)
    End Sub

    <Fact> Sub LevelsToggleAndRecolourLayers_AndConvertAllElements()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer, bg = c.BackColor
                   Dim d As New dlgLevels With {.IxlaNix = c}
                   d.Show() : Pump()
                   ' The columns are name, visible and colour (see
                   ' LevelRows_AreTheLayersInOrder_AlsoAfterAReload), and row 0 is layer 0.
                   ClickCell(d.GridLevels, 2, 0) ' a click alone recolours nothing: layer 0 stays ACI 7, dark on the light background
                   Assert.True(Count(Snap(c), Color.Black, bg) > 0)
                   Assert.True(Count(Snap(c), Color.Red, bg) > 0)
                   ClickCell(d.GridLevels, 1, 1) ' RED's visible box off: the insert on RED is no longer painted
                   Assert.Equal(0, Count(Snap(c), Color.Red, bg))

                   ' GREEN is ACI 3, which is painted as Color.Lime (00FF00) rather than
                   ' Color.Green (008000), so Lime is counted below.
                   ClickCell(d.GridLevels, 2, 2) ' GREEN's colour cell opens the picker; blue is picked
                   d.ColorPickerLevel.Color = Color.Blue
                   Dim b = Snap(c)
                   Assert.Equal(0, Count(b, Color.Lime, bg))
                   Assert.True(Count(b, Color.Blue, bg) > 0)

                   ' The picker colour is set before the toggle, so turning conversion on uses
                   ' magenta straight away.
                   d.ColorPickerElms.Color = Color.Magenta
                   d.ToggleColorElms.Checked = True
                   b = Snap(c)
                   Assert.Equal(0, Count(b, Color.Blue, bg) + Count(b, Color.Black, bg))
                   Assert.True(Count(b, Color.Magenta, bg) > 0)
                   ' Conversion on is stored as "-1" and off as "0", and the colour as
                   ' A;R;G;B;Name.
                   Assert.Equal("-1", GetSetting("IxlaNix", "Settings", "ConvertElementsColor"))
                   Assert.Equal("255;255;0;255;Magenta", GetSetting("IxlaNix", "Settings", "ConvertElementsToColor"))

                   d.ToggleColorElms.Checked = False ' the drawing's own colours come back
                   b = Snap(c)
                   Assert.Equal(0, Count(b, Color.Magenta, bg))
                   ' Lime, not the blue picked for GREEN earlier: turning conversion off also
                   ' drops that per-layer change.
                   Assert.True(Count(b, Color.Lime, bg) > 0)
                   Assert.Equal("0", GetSetting("IxlaNix", "Settings", "ConvertElementsColor"))
               End Sub)
    End Sub

    <Fact> Sub SettingsOkSavesAndIsApplied_CancelChangesNothing()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer
                   ' drive fills in the modal dialog (background, conversion toggle, blue target
                   ' colour), then presses Ok or Cancel from inside its loop.
                   Dim drive = Sub(back As Color, convert As Boolean, ok As Boolean)
                                   WhenShown(Function(f) TypeOf f Is dlgSettings,
                                             Sub(f)
                                                 Dim s = DirectCast(f, dlgSettings)
                                                 s.ColorPickerBackground.Color = back
                                                 s.ToggleColorElms.Checked = convert
                                                 s.ColorPickerElms.Color = Color.Blue
                                                 If ok Then s.btnOk.PerformClick() Else s.btnCancel.PerformClick()
                                             End Sub)
                                   v.tsBtnSettings.PerformClick()
                               End Sub
                   drive(Color.LightYellow, True, True)
                   ' The colours are compared with ToArgb because a named Color and an unnamed one
                   ' with the same value are not Equal.
                   Assert.Equal(Color.LightYellow.ToArgb(), c.BackColor.ToArgb())
                   Dim b = Snap(c)
                   Assert.True(Count(b, Color.Blue, c.BackColor) > 0)
                   ' With conversion on, neither RED's colour nor GREEN's may remain.
                   Assert.Equal(0, Count(b, Color.Red, c.BackColor) + Count(b, Color.Lime, c.BackColor))
                   ' LightYellow is stored as alpha 255, red 255, green 255, blue 224, followed by
                   ' its name.
                   Assert.Equal("255;255;255;224;LightYellow", GetSetting("IxlaNix", "Settings", "BackgroundColor"))

                   ' Cancel with a different background and with conversion off: the background,
                   ' the stored string and the converted drawing must all stay as they were.
                   drive(Color.DimGray, False, False)
                   Assert.Equal(Color.LightYellow.ToArgb(), c.BackColor.ToArgb())
                   Assert.Equal("255;255;255;224;LightYellow", GetSetting("IxlaNix", "Settings", "BackgroundColor"))
                   ' No red means conversion is still on after the cancelled dialog.
                   Assert.Equal(0, Count(Snap(c), Color.Red, c.BackColor))
               End Sub)
    End Sub

    <Fact> Sub InfoTellsTheProductIsNotLicensed()
        Ui.Run(Sub()
                   Dim v = Viewer(Plan)
                   ' AddressOf passes the button's click as the action that MessageOf runs once
                   ' its timer is armed.
                   Assert.Contains("not licensed", MessageOf(AddressOf v.tsBtnInfo.PerformClick))
               End Sub)
    End Sub

    ''' <summary>IronCAD.exe is a shell script here; MONO_IOMAP=all lets the code's "folder\IronCAD.exe" find it.
    ''' Without IronCAD the .dxf itself is started, which nothing opens on this machine: an error box.</summary>
    <Fact> Sub RunsIronCadFromTheRegistryFolder_ElseTheFile_ErrorsInABox()
        ' The whole key tree is deleted before and after the run, so the first click takes the
        ' file-start path and no directory entry is left behind for later runs.
        Const key = "Software\IronCAD"
        Dim dir = Path.Combine(Path.GetTempPath(), "ixlanix tests", "ironcad"), marker = Path.Combine(dir, "args")
        Directory.CreateDirectory(dir)
        File.Delete(marker)
        ' The script writes its first argument into marker with no trailing newline, so the
        ' content can equal Plan exactly.
        File.WriteAllText(Path.Combine(dir, "IronCAD.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > '" & marker & "'" & vbLf)
        ' chmod makes the script executable so it can be started as a program.
        Process.Start("chmod", "+x """ & Path.Combine(dir, "IronCAD.exe") & """").WaitForExit()
        Try
            Registry.CurrentUser.DeleteSubKeyTree(key, False)
            Ui.Run(Sub()
                       Dim v = Viewer(Plan)
                       Assert.Contains("Error Running Application", MessageOf(AddressOf v.tsBtrRunAssociatedApp.PerformClick))

                       ' With ThreadFile pointing at dir, the second click should start the script
                       ' there with Plan as its argument.
                       Using k = Registry.CurrentUser.CreateSubKey("Software\IronCAD\InnovationSuite\Directories")
                           k.SetValue("ThreadFile", dir)
                       End Using
                       ' No box is armed for this click: success shows no box, and any box would
                       ' stay open until the watchdog failed the run.
                       v.tsBtrRunAssociatedApp.PerformClick()
                   End Sub)
            ' The script runs as a separate process, so marker is polled for up to 100 x 50 ms = 5
            ' s.
            For i = 1 To 100
                If File.Exists(marker) Then Exit For
                Threading.Thread.Sleep(50)
            Next
            Assert.Equal(Plan, File.ReadAllText(marker))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree(key, False)
        End Try
    End Sub

    <Fact> Sub WindowBoundsSavedOnCloseRestoredOnStart()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), r As New Rectangle(30, 40, 640, 480)
                   ' Pump lets the new bounds reach the form before Close saves them.
                   v.Bounds = r : Pump()
                   v.Close() : Pump()
                   ' A second viewer reads the saved bounds on start; the earlier ResetSettings
                   ' ensures they come from this close.
                   Assert.Equal(r, Viewer(Plan).Bounds)
               End Sub)
    End Sub

    <Fact> Sub ZoomWindow_DragDirectionDoesNotMatter_ZeroSizeDoesNothing()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer
                   ' Each drag refits and re-arms zoom window, so every result starts from the
                   ' same fitted view and the results compare directly.
                   Dim drag = Function(x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer)
                                  v.tsFitView.PerformClick() : v.tsZoomWin.PerformClick()
                                  Mouse(c, "OnMouseDown", Left, x0, y0)
                                  Mouse(c, "OnMouseMove", Left, x1, y1)
                                  Mouse(c, "OnMouseUp", Left, x1, y1)
                                  Return {Px(c, 0, 0), Px(c, 200, 100)}
                              End Function
                   Dim view = drag(300, 200, 500, 300)
                   ' Opposite corners and the other diagonal select the same 200x100 px rectangle,
                   ' so the view must be identical.
                   Assert.Equal(view, drag(500, 300, 300, 200))
                   Assert.Equal(view, drag(500, 200, 300, 300))
                   ' A zero-height window, like a plain click below, must leave the fitted view
                   ' untouched.
                   drag(300, 200, 500, 200) ' no height
                   AssertFitted(c, 200, 100)
                   drag(300, 200, 300, 200) ' a click
                   AssertFitted(c, 200, 100)
               End Sub)
    End Sub

    ''' <summary>"A;R;G;B[;Name]" strings: read by the viewer and dlgSettings in that order, the name optional and
    ''' shown as the picker's text; the one dlgLevels writes is read back by the viewer.</summary>
    <Fact> Sub ColourSettings_AreARGBStringsSharedByTheViewerAndBothDialogs()
        Ui.Run(Sub()
                   ResetSettings()
                   ' Four fields and no name: the viewer must still read red 10, green 20, blue
                   ' 30.
                   SaveSetting("IxlaNix", "Settings", "BackgroundColor", "255;10;20;30")
                   SaveSetting("IxlaNix", "Settings", "ConvertElementsToColor", "255;0;0;255;MyBlue")
                   Dim v = Viewer(Plan), c = v.IproCtrlCADViewer
                   Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), c.BackColor.ToArgb())
                   ' dlgSettings reads the same stored strings into its pickers; the stored name
                   ' becomes the picker's text.
                   Dim s As New dlgSettings()
                   s.Show() : Pump()
                   Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), s.ColorPickerBackground.Color.ToArgb())
                   Assert.Equal(Color.Blue.ToArgb(), s.ColorPickerElms.Color.ToArgb())
                   Assert.Equal("MyBlue", s.ColorPickerElms.Text)
                   s.Close()

                   Dim d As New dlgLevels With {.IxlaNix = c}
                   d.Show() : Pump()
                   ' A colour built from numbers has no name, so the saved string ends with its
                   ' hex ARGB: c8 = 200, 64 = 100.
                   d.ColorPickerElms.Color = Color.FromArgb(255, 200, 100, 0)
                   d.Close()
                   Assert.Equal("255;200;100;0;ffc86400", GetSetting("IxlaNix", "Settings", "ConvertElementsToColor"))
                   ' Turning conversion on through the setting lets a fresh viewer show that it
                   ' reads the string dlgLevels wrote.
                   SaveSetting("IxlaNix", "Settings", "ConvertElementsColor", "-1")
                   Dim w = Viewer(Plan).IproCtrlCADViewer
                   ' Ink of (200,100,0) in the new viewer proves the colour was read back.
                   Assert.True(Count(Snap(w), Color.FromArgb(200, 100, 0), w.BackColor) > 0)
               End Sub)
    End Sub

    ''' <summary>Row i is layer i (name, visible, palette colour), on opening and after the colours are reloaded.</summary>
    <Fact> Sub LevelRows_AreTheLayersInOrder_AlsoAfterAReload()
        Ui.Run(Sub()
                   ResetSettings()
                   Dim c = Viewer(Plan).IproCtrlCADViewer
                   Dim d As New dlgLevels With {.IxlaNix = c}
                   d.Show() : Pump()
                   ' Each row becomes name, visible flag and the hex of the colour cell's
                   ' background, the same shape that layers() builds from the model.
                   Dim rows = Function() d.GridLevels.Rows.Cast(Of DataGridViewRow)().
                                  Select(Function(r) $"{r.Cells(0).Value} {r.Cells(1).Value} {r.Cells(2).Style.BackColor.ToArgb():X}")
                   ' OFF is disabled because Plan gives it a negative colour number (-5), and ACI
                   ' 5 lists as blue. Layer 0's ACI 7 lists as white even though it is painted
                   ' dark on the light background.
                   Dim want = {"0 True FFFFFFFF", "RED True FFFF0000", "GREEN True FF00FF00", "OFF False FF0000FF"}
                   Dim layers = Function() c.DxfModel.Layers.Select(Function(l) $"{l.Name} {l.Enabled} {l.Color.ToArgb():X}")
                   Assert.Equal(want, rows())
                   Assert.Equal(want, layers())
                   ClickCell(d.GridLevels, 2, 2) ' GREEN recoloured, then convert on and off: the drawing is reloaded
                   d.ColorPickerLevel.Color = Color.Blue
                   ' After the recolour, the grid and the model must still agree row for row.
                   Assert.Equal(rows(), layers())
                   ' Turning conversion on and then off reloads the drawing, so the rows must be
                   ' rebuilt in layer order with the file's colours.
                   d.ToggleColorElms.Checked = True
                   d.ToggleColorElms.Checked = False
                   Assert.Equal(want, rows())
                   Assert.Equal(want, layers())
               End Sub)
    End Sub
End Class
