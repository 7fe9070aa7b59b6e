' Stand-in for the commercial signing library: PKCS#7 signed messages (SBMessages, SBConstants),
' handing the signing on to System.Security's SignedCms.
Namespace SBConstants
    Public Module SBConstantsUnit
        Public Const SB_ALGORITHM_DGST_SHA1 As Integer = 1
    End Module
End Namespace

Namespace SBMessages
    Public Enum TSBMessageSignatureType
        mstPublicKey = 1
    End Enum

    Public Class TElMessageSigner
        Private Const SB_MESSAGE_ERROR_NOT_LICENSED As Integer = 1
        Private Const SB_MESSAGE_ERROR_NO_DATA As Integer = 2
        Private Const SB_MESSAGE_ERROR_NO_SIGNER As Integer = 3
        Private Const SB_MESSAGE_ERROR_BUFFER_TOO_SMALL As Integer = 4
        Private Const SB_MESSAGE_ERROR_SIGNING_FAILED As Integer = 5

        Public Property CertStorage As SBCustomCertStorage.TElCustomCertStorage
        Public Property RecipientCerts As SBCustomCertStorage.TElCustomCertStorage
        Public Property HashAlgorithm As Integer
        Public Property SignatureType As TSBMessageSignatureType

        ' Writes the DER SignedData into output; when output is missing or too small, tells the size needed.
        Public Function Sign(ByVal input() As Byte, ByVal output() As Byte, ByRef size As Integer, ByVal detached As Boolean) As Integer
            If Not SBUtils.Licensed Then Return SB_MESSAGE_ERROR_NOT_LICENSED
            If input Is Nothing Then Return SB_MESSAGE_ERROR_NO_DATA
            Dim certificate = CertStorage.SigningCertificate()
            If certificate Is Nothing Then Return SB_MESSAGE_ERROR_NO_SIGNER
            Dim message As New SignedCms(New ContentInfo(input), detached)
            Dim signer As New CmsSigner(certificate) With {
                .DigestAlgorithm = New Oid("1.3.14.3.2.26"),
                .IncludeOption = X509IncludeOption.EndCertOnly}
            For i As Integer = 0 To RecipientCerts.Count - 1
                signer.Certificates.Add(RecipientCerts.Certificates(i).Certificate)
            Next
            Dim encoded() As Byte
            Try
                message.ComputeSignature(signer)
                encoded = message.Encode()
            Catch ex As CryptographicException
                Return SB_MESSAGE_ERROR_SIGNING_FAILED
            End Try
            size = encoded.Length
            If output Is Nothing OrElse output.Length < size Then Return SB_MESSAGE_ERROR_BUFFER_TOO_SMALL
            Buffer.BlockCopy(encoded, 0, output, 0, size)
            Return 0
        End Function
    End Class
End Namespace
