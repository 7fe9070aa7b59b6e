' Stand-in for the commercial signing library: PDF documents and their signatures (SBPDF),
' handing the work on to PDFsharp.
Namespace SBPDF
    Public Module SBPDFUnit
        ' The fonts of the signature's texts.
        Public Sub Initialize()
            If GlobalFontSettings.FontResolver Is Nothing Then
                GlobalFontSettings.FontResolver = New FailsafeFontResolver()
            End If
        End Sub
    End Module

    Public Enum TSBPDFWidgetBackgroundStyle
        pbsCustom = 1
    End Enum

    Public Class TElPDFDocument
        Private Target As Stream
        Private Pdf As PdfDocument

        Public ReadOnly Property Encrypted As Boolean
        Public ReadOnly Property Signatures As New List(Of TElPDFSignature)

        Public Sub Open(ByVal stream As Stream)
            SBUtils.CheckLicense()
            Target = stream
            Signatures.Clear()
            _Encrypted = False
            Dim copy As New MemoryStream()
            stream.CopyTo(copy)
            copy.Position = 0
            Try
                Pdf = PdfReader.Open(copy, PdfDocumentOpenMode.Modify, AddressOf RefusePassword)
            Catch ex As Exception When Encrypted
                Pdf = Nothing
            End Try
        End Sub

        ' No password is known: an encrypted document opens only far enough to say so.
        Private Sub RefusePassword(ByVal args As PdfPasswordProviderArgs)
            _Encrypted = True
            args.Abort = True
        End Sub

        Public Function AddSignature() As Integer
            Signatures.Add(New TElPDFSignature())
            Return Signatures.Count - 1
        End Function

        Public Sub Close(ByVal save As Boolean)
            If save AndAlso Pdf IsNot Nothing Then
                For Each signature As TElPDFSignature In Signatures
                    signature.Apply(Pdf)
                Next
                Dim signed As New MemoryStream()
                Pdf.Save(signed, False)
                Target.Position = 0
                Target.SetLength(0)
                signed.WriteTo(Target)
                Target.Flush()
            End If
            Pdf = Nothing
        End Sub
    End Class

    Public Class TElPDFSignature
        Implements IAnnotationAppearanceHandler

        Public ReadOnly Property WidgetProps As New TElPDFSignatureWidgetProps
        Public Property Handler As SBPDFSecurity.TElPDFPublicKeySecurityHandler
        Public Property SigningTime As Date
        Public Property Reason As String
        Public Property Invisible As Boolean

        Friend Sub Apply(ByVal pdf As PdfDocument)
            ' A visible signature is a widget on the first page, its lower left corner at OffsetX, OffsetY.
            Dim options As New DigitalSignatureOptions With {
                .Reason = Reason,
                .PageIndex = 0,
                .Rectangle = If(Invisible, New XRect(), New XRect(WidgetProps.OffsetX, WidgetProps.OffsetY, WidgetProps.Width, TextLines().Sum(Function(l) l.Item2 * 1.2) + 4)),
                .AppearanceHandler = If(Invisible, Nothing, Me)}
            DigitalSignatureHandler.ForDocument(pdf, Handler.Signer(), options)
        End Sub

        Private Function TextLines() As List(Of Tuple(Of String, Double))
            Dim p = WidgetProps
            Dim lines As New List(Of Tuple(Of String, Double)) From {
                Tuple.Create(p.Header, CDbl(p.SectionTextFontSize)),
                Tuple.Create(p.SignerCaption, CDbl(p.SectionTitleFontSize)),
                Tuple.Create(p.SignerInfo, CDbl(p.SectionTextFontSize)),
                Tuple.Create(p.AlgorithmCaption, CDbl(p.SectionTitleFontSize)),
                Tuple.Create(p.AlgorithmInfo, CDbl(p.SectionTextFontSize))}
            If p.ShowTimestamp Then
                lines.Add(Tuple.Create(SigningTime.ToString(), CDbl(p.TimestampFontSize)))
            End If
            Return lines
        End Function

        ' Draws in the widget's own space, from its top left corner.
        Public Sub DrawAppearance(ByVal gfx As XGraphics, ByVal rect As XRect) Implements IAnnotationAppearanceHandler.DrawAppearance
            Dim background = WidgetProps.Background
            If WidgetProps.BackgroundStyle = TSBPDFWidgetBackgroundStyle.pbsCustom AndAlso background.Data IsNot Nothing Then
                gfx.DrawImage(XImage.FromStream(New MemoryStream(background.Data)), 0, 0, background.Width, background.Height)
            End If
            Dim y As Double = 2
            For Each line In TextLines()
                gfx.DrawString(If(line.Item1, ""), New XFont("Arial", line.Item2), XBrushes.Black, 2, y, XStringFormats.TopLeft)
                y += line.Item2 * 1.2
            Next
        End Sub
    End Class

    Public Class TElPDFSignatureWidgetProps
        Public Property AutoFontSize As Boolean
        Public Property AutoText As Boolean
        Public Property AutoPos As Boolean
        Public Property AutoSize As Boolean
        Public Property Width As Integer
        Public Property OffsetX As Integer
        Public Property OffsetY As Integer
        Public Property AlgorithmCaption As String
        Public Property AlgorithmInfo As String
        Public Property Header As String
        Public Property SectionTextFontSize As Integer
        Public Property SectionTitleFontSize As Integer
        Public Property ShowOnAllPages As Boolean
        Public Property ShowTimestamp As Boolean
        Public Property SignerCaption As String
        Public Property SignerInfo As String
        Public Property TimestampFontSize As Integer
        Public Property BackgroundStyle As TSBPDFWidgetBackgroundStyle
        Public ReadOnly Property Background As New TElPDFImage
    End Class

    Public Class TElPDFImage
        Public Property Data As Byte()
        Public Property Width As Integer
        Public Property Height As Integer
    End Class
End Namespace
