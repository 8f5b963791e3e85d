Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports IPROMain
Imports System.Resources

''' <summary>
''' Starts the CAD viewer. It takes the file path from a single command-line argument, or else from
''' an open-file dialog. It then runs a license check unless this is the add-in version, and shows
''' dlgCADViewer modally with that path. GetAppFolder walks the current user's registry to find an
''' application directory and falls back to a fixed folder when none is stored.
''' </summary>
Module Program
    <STAThread>
    Public Sub Main(args As String())

        ' Every Regex in this app domain that is built without its own timeout gets a default
        ' timeout of ten seconds.
        AppDomain.CurrentDomain.SetData("REGEX_DEFAULT_MATCH_TIMEOUT", TimeSpan.FromMilliseconds(10000))

        ' Both calls must come before any window is created, because
        ' SetCompatibleTextRenderingDefault throws once a form exists.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

#Region "REGISTER"

        Dim CADFile As String = Nothing

        ' Only exactly one argument is used as the path. With zero or several arguments the dialog
        ' opens, and cancelling it ends Main before any license work.
        If args.Length <> 1 Then
            Dim oDialog As New OpenFileDialog
            oDialog.Filter = "AutoCad files (*.dwg, *.dxf)|*.dxf;*.dwg"
            If oDialog.ShowDialog() = DialogResult.OK Then
                CADFile = oDialog.FileName
            Else
                Return
            End If
        Else
            CADFile = args(0)
        End If


        Dim IPROLic As New IPROMain.IPROLic()
        Dim LicError As Long = 0
        Dim IxlaNixVerifyValue As Long = 0
        Dim IxlaNixVerified As Boolean = False
        IxlaNixVerifyValue = 0


        If Not IPROLic.IsIronCADAddinVersion Then
            IPROLic.SilentMode = False
        End If

        ' The add-in version counts as verified without a check. Otherwise it counts as verified
        ' only when the returned value minus the error code equals the fixed constant.
        If Not (IPROLic.IsIronCADAddinVersion) Then
            IxlaNixVerifyValue = IPROLic.verifyIPROOrICStoneCutLicense(LicError)
            If (IxlaNixVerifyValue - LicError <> 15061985) Then

                IxlaNixVerified = False

            Else
                IxlaNixVerified = True
            End If
        Else
            IxlaNixVerified = True
        End If

        ' ShowDialog blocks until the viewer closes, and Main returns right after.
        Dim dlg As New dlgCADViewer()
        dlg.CADFile = CADFile
        dlg.ShowDialog()
#End Region



    End Sub


    Private Function GetAppFolder() As String

        ' A missing key at any level leaves sDir as Nothing.
        Dim subKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim sDir As String = Nothing
        If subKey IsNot Nothing Then
            subKey = subKey.OpenSubKey("Prirevo")
            If subKey IsNot Nothing Then
                subKey = subKey.OpenSubKey("IronPROXT")
                If subKey IsNot Nothing Then
                    sDir = CType(subKey.GetValue("ApplDir"), String)
                End If
            End If
        End If
        ' In Visual Basic, Nothing compares equal to "", so both a missing key and an empty
        ' ApplDir value fall back to the default folder.
        If sDir = "" Then
            sDir = "C:\IronPROXT\"
        End If
        Return sDir
    End Function
End Module
