' Stand-in for the commercial signing library: the public key security handler of PDF signatures (SBPDFSecurity).
' PDFsharp writes the signature dictionary's /Filter itself (/Adobe.PPKLite): CustomName is kept, not written.
Namespace SBPDFSecurity
    Public Module SBPDFSecurityUnit
        ' Nothing to set up: PDFsharp's signer needs no registration.
        Public Sub Initialize()
        End Sub
    End Module

    Public Enum TSBPDFPublicKeySignatureType
        pstPKCS7SHA1 = 1
    End Enum

    Public Class TElPDFPublicKeySecurityHandler
        Public Property CertStorage As SBCustomCertStorage.TElCustomCertStorage
        Public Property SignatureType As TSBPDFPublicKeySignatureType
        Public Property CustomName As String

        ' A PKCS#7 signature with a SHA-1 digest, the only type the form asks for.
        Friend Function Signer() As IDigitalSigner
            Return New PdfSharpDefaultSigner(CertStorage.SigningCertificate(), PdfMessageDigestType.SHA1, Nothing)
        End Function
    End Class
End Namespace
