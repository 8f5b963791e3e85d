' Stand-in for the IPROMain licence library (IPROLic) used by IxlaNix's Program.vb and
' dlgCADViewer.vb. There is no licence server here, so the check always refuses.
Namespace IPROMain
    Public Class IPROLic
        ' Error code meaning "no licence server / no valid licence".
        Private Const NoLicense As Long = 1

        Public ReadOnly Property IsIronCADAddinVersion As Boolean
            Get
                Return False
            End Get
        End Property

        Public Property SilentMode As Boolean

        ''' <summary>Always refuses: the result equals LicError, so result - LicError is 0, never the
        ''' accepted value. Shows nothing, whatever SilentMode is.</summary>
        Public Function verifyIPROOrICStoneCutLicense(ByRef LicError As Long) As Long
            LicError = NoLicense
            Return LicError
        End Function

        Public Sub showInformations(licFile As String, title As String, version As String)
            MessageBox.Show("Licence file: " & licFile & vbCrLf &
                            "Product: " & title & vbCrLf &
                            "Version: " & version & vbCrLf & vbCrLf &
                            "This product is not licensed.",
                            title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class
End Namespace
