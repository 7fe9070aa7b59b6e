' Stand-in for the commercial signing library: certificate storages (SBCustomCertStorage, SBWinCertStorage).
Namespace SBCustomCertStorage
    Public Class TElCustomCertStorage
        Protected List As New List(Of TElX509Certificate)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property Certificates(ByVal index As Integer) As TElX509Certificate
            Get
                Return List(index)
            End Get
        End Property

        ' The signer: the first certificate that comes with its private key.
        Friend Function SigningCertificate() As X509Certificate2
            Return List.Select(Function(c) c.Certificate).FirstOrDefault(Function(c) c.HasPrivateKey)
        End Function
    End Class

    Public Class TElMemoryCertStorage
        Inherits TElCustomCertStorage

        Public Sub Clear()
            List.Clear()
        End Sub

        Public Sub Add(ByVal certificate As TElX509Certificate, ByVal copyPrivateKey As Boolean)
            If copyPrivateKey Then
                List.Add(certificate)
            Else
                List.Add(New TElX509Certificate(New X509Certificate2(certificate.Certificate.RawData)))
            End If
        End Sub
    End Class
End Namespace

Namespace SBWinCertStorage
    ' The current user's system stores named in SystemStores, read again at EndUpdate.
    Public Class TElWinCertStorage
        Inherits SBCustomCertStorage.TElCustomCertStorage

        Public ReadOnly Property SystemStores As New TElStringList(AddressOf Reload)

        Private Sub Reload()
            List.Clear()
            For Each name As String In SystemStores
                Dim store As New X509Store(name, StoreLocation.CurrentUser)
                store.Open(OpenFlags.ReadOnly)
                For Each certificate As X509Certificate2 In store.Certificates
                    List.Add(New TElX509Certificate(certificate))
                Next
                store.Close()
            Next
        End Sub
    End Class

    Public Class TElStringList
        Inherits List(Of String)
        Private ReadOnly Changed As Action

        Friend Sub New(ByVal changed As Action)
            Me.Changed = changed
        End Sub

        Public Sub BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            Changed()
        End Sub
    End Class
End Namespace
