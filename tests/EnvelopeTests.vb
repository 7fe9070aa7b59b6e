''' <summary>
''' Signs an XML envelope with the form's envelope button and reads the output, a file named signed
''' in the test folder, back as an attached PKCS#7 message. The refusal cases check that no output
''' file appears.
''' </summary>
<Collection("Cards")>
Public Class EnvelopeTests
    Inherits FormTest

    Private Function MakeEnvelope() As String
        Directory.CreateDirectory(Folder)
        Dim source = Path.Combine(Folder, "envelope.xml")
        File.WriteAllText(source, "<enveloppe><pv>PV</pv></enveloppe>")
        Return source
    End Function

    <Fact>
    Public Sub SignsTheEnvelopeInAPkcs7Message()
        SBUtils.Licensed = True
        Dim source = MakeEnvelope()
        OpenForm(Cards.Anna, "XMLSIGN", source)
        Form.btnSignEnv.PerformClick()

        Dim cms As New SignedCms()
        cms.Decode(File.ReadAllBytes(Path.Combine(Folder, "signed")))
        ' Passing True checks the signature alone, not the certificate chain.
        cms.CheckSignature(True)
        ' The content is carried inside the message, so the signature is not detached.
        Assert.Equal(File.ReadAllBytes(source), cms.ContentInfo.Content)
        Assert.Equal("Anna Maes (Signature)", cms.SignerInfos(0).Certificate.GetNameInfo(X509NameType.SimpleName, False))
        Assert.Equal("1.3.14.3.2.26", cms.SignerInfos(0).DigestAlgorithm.Value)
    End Sub

    <Fact>
    Public Sub RefusesAMissingSourceOrNoCertificate()
        SBUtils.Licensed = True
        OpenForm(Cards.Anna, "XMLSIGN", Path.Combine(Folder, "missing.xml"))
        Form.btnSignEnv.PerformClick()
        Assert.False(File.Exists(Path.Combine(Folder, "signed")))
        Assert.Contains("missing.xml", SignErr())

        ' This serial matches neither inserted card, so there is no certificate to sign with.
        OpenForm("00000000000", "XMLSIGN", MakeEnvelope())
        Form.btnSignEnv.PerformClick()
        Assert.False(File.Exists(Path.Combine(Folder, "signed")))
    End Sub

    <Fact>
    Public Sub DoesNotSignWhileTheLibraryIsNotLicensed()
        ' Licensed is False here because Dispose resets it after each test.
        OpenForm(Cards.Anna, "XMLSIGN", MakeEnvelope())
        Form.btnSignEnv.PerformClick()

        Assert.False(File.Exists(Path.Combine(Folder, "signed")))
        Assert.StartsWith("Erreur #", SignErr())
    End Sub
End Class
