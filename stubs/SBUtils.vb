' Stand-in for the commercial signing library: its licence (SBUtils).
' The stand-in can verify no key, so every key is held not valid and the library stays unlicensed,
' as a licence server's stand-in always refuses. Only a test's own call may set Licensed.
Namespace SBUtils
    Public Module SBUtilsUnit
        Private LicenseKey As String
        Friend Licensed As Boolean

        Public Sub SetLicenseKey(ByVal key As String)
            LicenseKey = key
        End Sub

        Friend Sub CheckLicense()
            If Not Licensed Then
                Throw New Exception("The licence key is not valid: the signing library is not licensed.")
            End If
        End Sub
    End Module
End Namespace
