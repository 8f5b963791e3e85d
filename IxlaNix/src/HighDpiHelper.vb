''' <summary>
''' Scales the images of a form's controls and tool strip items by the screen's DPI over 96. Shared by
''' IxlaNix and BelmeTia (one file, compiled into both).
''' </summary>
Module HighDpiHelper

    Public Sub AdjustControlImagesDpiScale(cControl As Control)
        Dim dScale As Double
        Using g As Graphics = cControl.CreateGraphics()
            dScale = g.DpiX / 96.0
        End Using
        If dScale = 1.0 Then Return
        ScaleImages(cControl, dScale)
    End Sub

    Private Function ScaleImage(cImage As Image, dScale As Double) As Image
        If cImage Is Nothing Then Return Nothing
        Return New Bitmap(cImage, CInt(cImage.Width * dScale), CInt(cImage.Height * dScale))
    End Function

    Private Sub ScaleImages(cControl As Control, dScale As Double)
        If TypeOf cControl Is ButtonBase Then
            CType(cControl, ButtonBase).Image = ScaleImage(CType(cControl, ButtonBase).Image, dScale)
        ElseIf TypeOf cControl Is PictureBox Then
            CType(cControl, PictureBox).Image = ScaleImage(CType(cControl, PictureBox).Image, dScale)
        ElseIf TypeOf cControl Is ToolStrip Then
            For Each cItem As ToolStripItem In CType(cControl, ToolStrip).Items
                cItem.Image = ScaleImage(cItem.Image, dScale)
            Next
        End If
        For Each cChild As Control In cControl.Controls
            ScaleImages(cChild, dScale)
        Next
    End Sub

End Module
