' Stand-in for the commercial signing library: an X.509 certificate (SBX509), over an X509Certificate2.
Namespace SBX509
    Public Class TElX509Certificate
        Friend Certificate As X509Certificate2

        Public Sub New()
        End Sub

        Friend Sub New(ByVal certificate As X509Certificate2)
            Me.Certificate = certificate
        End Sub

        Public ReadOnly Property SubjectName As TElSubjectName
            Get
                Return New TElSubjectName With {
                    .CommonName = Certificate.GetNameInfo(X509NameType.SimpleName, False),
                    .SerialNumber = Certificate.SubjectName.Format(True).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).
                        Where(Function(part) part.StartsWith("SERIALNUMBER=")).Select(Function(part) part.Substring(13)).FirstOrDefault()}
            End Get
        End Property
    End Class

    Public Class TElSubjectName
        Public Property CommonName As String
        Public Property SerialNumber As String
    End Class
End Namespace
