''' <summary>
''' Does IronCAD's part and no more: makes the IronCAD stand-in from a scene file, creates the add-in
''' and calls its start. Example.exe scene.txt [working folder]; runs until the frame closes.
''' </summary>
Module Example
    <STAThread>
    Sub Main(args As String())
        Dim app As New IronCAD.IronCADApp(args(0), If(args.Length > 1, args(1), Environment.CurrentDirectory))
        AddHandler app.FrameForm.Shown, Sub() Call New BelmeTia.BelmeTia(app).Execute()
        Application.Run(app.FrameForm)
    End Sub
End Module
