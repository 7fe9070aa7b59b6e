''' <summary>
''' Signs a one-page PDF made with PDFsharp through the form's sign button, then checks the signed
''' file by hand. It uses /ByteRange to cut out the signed bytes and the hex signature, verifies the
''' PKCS#7 against them and reads back where the widget sits. The encrypted, no-certificate and
''' unlicensed cases leave no output.
''' </summary>
<Collection("Cards")>
Public Class PdfTests
    Inherits FormTest

    Private Function MakePdf(Optional ByVal password As String = Nothing) As String
        Dim pv As New PdfDocument()
        pv.AddPage()
        If password IsNot Nothing Then
            pv.SecuritySettings.UserPassword = password
            pv.SecuritySettings.OwnerPassword = password
        End If
        Directory.CreateDirectory(Folder)
        Dim source = Path.Combine(Folder, "pv.pdf")
        pv.Save(source)
        Return source
    End Function

    <Fact>
    Public Sub SignsThePvWithAVisiblePkcs7Sha1Signature()
        SBUtils.Licensed = True
        OpenForm(Cards.Jan, "PDFSIGN", MakePdf())
        Dim chosen = Form.cbSystemCerts.SelectedItem
        Form.btnSign.PerformClick()

        Dim signed = File.ReadAllBytes(Path.Combine(Folder, "signed"))
        Dim text = System.Text.Encoding.ASCII.GetString(signed)
        ' The four numbers are the offset and length of the signed part before the signature hex,
        ' then the offset and length of the part after it.
        Dim range = Regex.Match(text, "/ByteRange\s*\[\s*(\d+) (\d+) (\d+) (\d+)").Groups.Cast(Of Group)().Skip(1).Select(Function(g) CInt(g.Value)).ToArray()
        Dim content = signed.Take(range(1)).Concat(signed.Skip(range(2)).Take(range(3))).ToArray()
        ' The hex lies between range(1) and range(2) inside angle brackets. With range(1) = 100
        ' and range(2) = 2102 there are 2000 hex digits, read two at a time into 1000 bytes.
        Dim der = Enumerable.Range(0, (range(2) - range(1) - 2) \ 2).Select(Function(i) Convert.ToByte(text.Substring(range(1) + 1 + 2 * i, 2), 16)).ToArray()
        Dim cms As New SignedCms(New ContentInfo(content), True)
        ' Only the DER message is kept. Its length comes from the header, which is assumed to use
        ' two length bytes after the tag: der(2) = 5 and der(3) = 16 give 4 + 1296 = 1300 bytes.
        cms.Decode(der.Take(4 + der(2) * 256 + der(3)).ToArray())
        cms.CheckSignature(True)
        Assert.Equal(chosen, cms.SignerInfos(0).Certificate.GetNameInfo(X509NameType.SimpleName, False))
        Assert.Equal("1.3.14.3.2.26", cms.SignerInfos(0).DigestAlgorithm.Value)

        Dim widget = PdfReader.Open(Path.Combine(Folder, "signed"), PdfDocumentOpenMode.Import).Pages(0).Annotations(0)
        Assert.Equal("/Widget", widget.Elements.GetName("/Subtype"))
        Assert.Equal(350, widget.Rectangle.X1)
        Assert.Equal(750, widget.Rectangle.Y1)
        Assert.Equal(470, widget.Rectangle.X2)
        Assert.Null(SignErr())
    End Sub

    <Fact>
    Public Sub RefusesAnEncryptedPdfOrNoCertificate()
        SBUtils.Licensed = True
        OpenForm(Cards.Jan, "PDFSIGN", MakePdf("secret"))
        Form.btnSign.PerformClick()
        Assert.False(File.Exists(Path.Combine(Folder, "signed")))
        Assert.Contains("crypté", SignErr())

        OpenForm("00000000000", "PDFSIGN", MakePdf())
        Assert.Equal(-1, Form.cbSystemCerts.SelectedIndex)
        Form.btnSign.PerformClick()
        Assert.False(File.Exists(Path.Combine(Folder, "signed")))
    End Sub

    <Fact>
    Public Sub DoesNotSignWhileTheLibraryIsNotLicensed()
        OpenForm(Cards.Jan, "PDFSIGN", MakePdf())
        Form.btnSign.PerformClick()

        Assert.False(File.Exists(Path.Combine(Folder, "signed")))
        Assert.NotNull(SignErr())
    End Sub
End Class
