Imports Infragistics.Win
''' <summary>
''' Edits and stores the viewer's settings with the registry-backed GetSetting and SaveSetting,
''' under application "IxlaNix" and section "Settings". Load reads a background colour, a flag for
''' converting element colours and the target element colour into the controls. Colours are stored
''' as "A;R;G;B;Name" strings. OK writes the controls back through ApplyChanges before closing,
''' while Cancel closes without writing. Either way, FormClosing records the window position.
''' </summary>
Public Class dlgSettings

    Private Sub dlgSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '' <Infragistics DPI Implementation>

        '' Specify the maximum resolution your application will support.
        Infragistics.Win.DpiUtilities.MaxInfragisticsDpiAwareness = Infragistics.Win.InfragisticsDpiAwareness.PerMonitorV2
        '' AdjustControlImagesDpiScale() scales imagery on PerMonitorV2 DPI-aware forms.
        Try
            ' Any failure in DPI image scaling is swallowed so the dialog still loads.
            HighDpiHelper.AdjustControlImagesDpiScale(Me)
        Catch ex As Exception
        End Try
        '' </Infragistics DPI Implementation>
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim sValue As String
        ' GetSetting returns "" for a missing key, so the picker keeps its designer colour.
        sValue = GetSetting("IxlaNix", "Settings", "BackgroundColor")
        If sValue <> "" Then
            ' For example, "255;0;128;255;Blue" gives A=255, R=0, G=128 and B=255, and the text
            ' "Blue". Val reads only a leading number, so a non-numeric field becomes 0. The
            ' string needs at least four fields.
            Dim sValues() As String = Split(sValue, ";")
            Dim SetBackgroundColorA As Integer = CInt(Val(sValues(0)))
            Dim SetBackgroundColorR As Integer = CInt(Val(sValues(1)))
            Dim SetBackgroundColorG As Integer = CInt(Val(sValues(2)))
            Dim SetBackgroundColorB As Integer = CInt(Val(sValues(3)))
            Dim SetBackgroundColor = Color.FromArgb(SetBackgroundColorA, SetBackgroundColorR, SetBackgroundColorG, SetBackgroundColorB)
            Me.ColorPickerBackground.Color = SetBackgroundColor
            ' The fifth field, the colour name, is optional and is applied only when present and
            ' non-empty.
            If sValues.Length > 4 Then
                If sValues(4) <> "" Then
                    Me.ColorPickerBackground.Text = sValues(4)
                End If
            End If
        End If

        ' The default 0 gives False. Stored values are "-1" or "0" (see ApplyChanges), and these
        ' convert back to True and False.
        Me.ToggleColorElms.Checked = CType(GetSetting("IxlaNix", "Settings", "ConvertElementsColor", 0), Boolean)

        sValue = GetSetting("IxlaNix", "Settings", "ConvertElementsToColor")
        If sValue <> "" Then
            Dim sValues() As String = Split(sValue, ";")
            Dim ConvertElementsToColorA As Integer = CInt(Val(sValues(0)))
            Dim ConvertElementsToColorR As Integer = CInt(Val(sValues(1)))
            Dim ConvertElementsToColorG As Integer = CInt(Val(sValues(2)))
            Dim ConvertElementsToColorB As Integer = CInt(Val(sValues(3)))
            Dim ConvertElementsToColor = Color.FromArgb(ConvertElementsToColorA, ConvertElementsToColorR, ConvertElementsToColorG, ConvertElementsToColorB)
            Me.ColorPickerElms.Color = ConvertElementsToColor
            If sValues.Length > 4 Then
                If sValues(4) <> "" Then
                    Me.ColorPickerElms.Text = sValues(4)
                End If
            End If
        End If
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub dlgSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, whether through OK, Cancel or the window's close button.
        SaveSetting("IxlaNix", "Settings", "Top", CType(Me.Top, String))
        SaveSetting("IxlaNix", "Settings", "Left", CType(Me.Left, String))
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ApplyChanges()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub ApplyChanges()

        ' Color.Name gives a known name such as "Red", or for an unnamed colour its ARGB hex, such
        ' as "ff102030". Load then shows this as the picker's text.
        SaveSetting("IxlaNix", "Settings", "BackgroundColor", CType(ColorPickerBackground.Color.A, String) & ";" & CType(ColorPickerBackground.Color.R, String) & ";" & CType(ColorPickerBackground.Color.G, String) & ";" & CType(ColorPickerBackground.Color.B, String) & ";" & ColorPickerBackground.Color.Name)

        ' Val(True) is -1 and Val(False) is 0, so the flag is stored as "-1" or "0".
        SaveSetting("IxlaNix", "Settings", "ConvertElementsColor", CType(Val(Me.ToggleColorElms.Checked), String))

        SaveSetting("IxlaNix", "Settings", "ConvertElementsToColor", CType(Me.ColorPickerElms.Color.A, String) & ";" & CType(Me.ColorPickerElms.Color.R, String) & ";" & CType(Me.ColorPickerElms.Color.G, String) & ";" & CType(Me.ColorPickerElms.Color.B, String) & ";" & Me.ColorPickerElms.Color.Name)


    End Sub

End Class
