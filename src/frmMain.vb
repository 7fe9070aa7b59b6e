Imports System.IO
Imports System.Xml
Imports SBPDF
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Public Class frmMain

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The library is licensed and both PDF modules are initialized before the document and
        ' security handler objects below are created.
        SBUtils.SetLicenseKey("YOUR-SECUREBLACKBOX-LICENSE-KEY")

        SBPDF.Initialize()

        SBPDFSecurity.Initialize()

        Document = New SBPDF.TElPDFDocument
        PublicKeyHandler = New SBPDFSecurity.TElPDFPublicKeySecurityHandler
        CertStorage = New SBCustomCertStorage.TElMemoryCertStorage
        SystemStore = New SBWinCertStorage.TElWinCertStorage
        Cert = New SBX509.TElX509Certificate
        InterfaceControls = True
        Try
            ' sign.ini is looked up first in the current directory. Only a failure to open it
            ' falls through to the root of drive C, because Lireini catches its own errors.
            Using fichierini = New IO.StreamReader("sign.ini")
                Try
                    Lireini(fichierini)
                    LectureOk = True
                Catch ex As Exception
                End Try
            End Using
        Catch ex As Exception
            ' The second catch handles only the case where neither file can be opened. The source
            ' and destination paths then fall back to fixed files on drive C.
            Try
                Using fichierini2 = New IO.StreamReader("c:\sign.ini")
                    Try
                        Lireini(fichierini2)
                        LectureOk = True
                    Catch ex3 As Exception
                    End Try
                End Using
            Catch ex2 As Exception
                MsgBox("No Ini File, using default parameters")
                tbDest.Text = "c:\filesigned.pdf"
                tbSource.Text = "c:\filetosign.pdf"
                InterfaceControls = True
            End Try
        End Try
        ' A missing language line leaves LangueUser as Nothing, which the VB string comparison
        ' treats as equal to "", so French becomes the default.
        If LangueUser = "" Then
            LangueUser = "FR"
        End If
        ' Each block fills the same set of texts. A code other than FR, NL or DE matches no block
        ' and leaves every message and button label Nothing.
        If UCase(LangueUser) = "FR" Then
            XMLINFOTEXT = "Votre procès verbal signé numériquement, ainsi que les données électorales ont été mises dans une enveloppe électronique." & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Cette enveloppe doit également être signée avant d'être envoyée, afin d'en garantir l'intégrité." & vbLf & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Signataire attendu: " & vbLf
            ' [NOM] is a placeholder that RefreshSystemCertificates replaces with the matched
            ' signer's name.
            XMLINFOTEXT = XMLINFOTEXT & "[NOM]" & vbLf & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Vous avez encore besoin de votre carte d'identité électronique." & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Elle doit se trouver dans le lecteur pour procéder au cryptage de la signature." & vbLf
            '---------------------------------------------
            PDFINFOTEXT = "Votre procès verbal éléctronique a été généré, il est désormais prêt à être signé par :" & vbLf & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "[NOM]" & vbLf & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "Pour ce faire, vous avez besoin de votre carte d'identité électronique." & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "Elle doit se trouver dans le lecteur pour procéder au cryptage de la signature."""
            lblbtnSignXML = "Signer Enveloppe"
            lblbtnSignPDF = "Signer le PV"
            Msg1 = "Procès Verbal signé"
            Msg2 = "Echec lors de la signature"
            Msg3 = "Veuillez sélectionner le certificat signataire."
            Msg4 = "LectureFichier document est crypté et ne peut être signé."
            Msg5 = "J'accepte de signer."
            Msg6 = "Enveloppe signée correctement"
        End If
        If UCase(LangueUser) = "NL" Then
            XMLINFOTEXT = "Uw digitaal ondertekende proces-verbaal en de kiesgegevens werden onder elektronische omslag gestoken." & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Deze omslag moet eveneens ondertekend worden voor de verzending om de integriteit ervan te verzekeren. " & vbLf & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Persoon die geacht wordt te ondertekenen:" & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "[NOM]" & vbLf & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "U hebt uw elektronische identiteitskaart nog nodig ... " & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Deze moet zich in de kaartlezer bevinden zodat de handtekening kan worden ontcijferd."
            '------------------------------------------------------------------
            PDFINFOTEXT = "Uw elektronische proces-verbaal is aangemaakt en is nu klaar om ondertekend te worden door: " & vbLf & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "[NOM]" & vbLf & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "Om dit te doen, hebt u uw elektronische identiteitskaart nodig. " & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "Deze moet zich in de kaartlezer bevinden zodat de handtekening kan worden ontcijferd."
            lblbtnSignXML = "Omslag ondertekenen"
            lblbtnSignPDF = "pv ondertekenen"
            Msg1 = "Proces-verbaal ondertekend "
            Msg2 = "Fout bij de ondertekening"
            Msg3 = "Selecteer het te ondertekenen proces-verbaal "
            Msg4 = "Het document is gecodeerd en kan niet ondertekend worden "
            Msg5 = "Ik aanvaard om te ondertekenen."
            Msg6 = "Omslag correct ondertekend."
        End If
        If UCase(LangueUser) = "DE" Then
            XMLINFOTEXT = "Ihr elektronisch unterschriebenes Protokoll sowie die Wahldaten wurden in einen elektronischen Umschlag getan." & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Dieser Umschlag muss vor dem Versand ebenfalls unterschrieben werden, um dessen Integrität zu garantieren." & vbLf & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Unterzeichner erwartet: " & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "[NOM]" & vbLf & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Sie benötigen noch einmal Ihren elektronischen Ausweis." & vbLf
            XMLINFOTEXT = XMLINFOTEXT & "Legen Sie diesen in das Kartenlesegerät ein und klicken Sie auf den untenstehenden Knopf." & vbLf
            '------------------------------------------------------------------
            PDFINFOTEXT = "Ihr elektronisches Protokoll wurde generiert, und kann nun unterzeichnet werden durch:" & vbLf & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "[NOM]" & vbLf & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "Um dies zu tun, benötigen Sie Ihren elektronischen Ausweis." & vbLf
            PDFINFOTEXT = PDFINFOTEXT & "Führen Sie diesen in das Kartenlesegerät und klicken Sie auf den untenstehenden Knopf."""
            lblbtnSignXML = "Umschlag unterschreiben"
            lblbtnSignPDF = "Unterzeichnen des Protokolls"
            Msg1 = "Das Protokoll ist unterschrieben."
            Msg2 = "Unterschrift fehlgeschlagen"
            Msg3 = "Veuillez sélectionner le certificat signataire."
            Msg4 = "LectureFichier Dokument ist verschlüsselt und kann nicht unterschrieben werden."
            Msg5 = "Ich bin einverstanden zu unterschreiben."
            Msg6 = "Sendung richtig unterschrieben"
        End If

        MsgXML.Text = XMLINFOTEXT
        MsgPDF.Text = PDFINFOTEXT

        ' With the settings group boxes hidden, the user sees only the information text and the
        ' button that matches the operation.
        If InterfaceControls Then
            gbSigProps.Visible = True
            GbChemins.Visible = True
        Else
            gbSigProps.Visible = False
            GbChemins.Visible = False
        End If

        ' The match is case-sensitive, so "pdfsign" falls to Case Else and shows the PDF button
        ' with generic labels.
        Select Case TypeOperation
            Case "PDFSIGN"
                lSource.Text = "Fichier PDF à Signer"
                lDest.Text = "Fichier PDF de destination"
                btnSign.Text = lblbtnSignPDF
                btnSignEnv.Visible = False
                btnSign.Visible = True
                If Not InterfaceControls Then
                    MsgPDF.Visible = True
                End If

            Case "XMLSIGN"
                lSource.Text = "Fichier XML à Signer"
                lDest.Text = "Fichier XML contenant la signature"
                btnSignEnv.Text = lblbtnSignXML
                btnSignEnv.Visible = True
                btnSign.Visible = False
                If Not InterfaceControls Then
                    MsgXML.Visible = True
                End If

            Case Else
                lSource.Text = "Fichier à Signer"
                lDest.Text = "Fichier de destination"
                btnSignEnv.Visible = False
                btnSign.Visible = True
        End Select

        ' This must run after MsgPDF and MsgXML receive their texts, because it substitutes the
        ' signer name into them.
        RefreshSystemCertificates()

        ' These indices rely on the items defined in the designer. cbReason needs at least five
        ' entries.
        cbReason.SelectedIndex = 4
        cbSignatureType.SelectedIndex = 1 'defaulting to visible sig
        souris = Cursors.Default

    End Sub

    Private Sub btnBrowseSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseSource.Click
        If openDialogPDF.ShowDialog() = DialogResult.OK Then
            tbSource.Text = openDialogPDF.FileName
        End If
    End Sub

    Private Sub btnBrowseDest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowseDest.Click
        If saveDialogPDF.ShowDialog() = DialogResult.OK Then
            tbDest.Text = saveDialogPDF.FileName
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Signs the PDF through a temporary copy, so the source file is never modified. The
    ''' destination is written only after the signed copy has been saved successfully.
    ''' </summary>
    Private Sub btnSign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSign.Click
        souris = Cursors.WaitCursor
        Dim strWorkingFile As String = String.Empty
        Dim fileStr As FileStream
        Dim bIsOk As Boolean = False


        ' A negative index means no certificate is listed or selected. Nothing is written to
        ' sign.err in this case, and the form stays open.
        If cbSystemCerts.SelectedIndex < 0 Then
            MessageBox.Show(Msg3)
            Exit Sub
        End If

        Try
            ' GetTempFileName creates an empty file. Copy with overwrite True replaces it with the
            ' source PDF.
            strWorkingFile = IO.Path.GetTempFileName
            IO.File.Copy(tbSource.Text, strWorkingFile, True)

            bIsOk = False

            ' The stream is opened read-write because the document is later closed with changes
            ' saved into this same stream.
            fileStr = New FileStream(strWorkingFile, FileMode.Open, FileAccess.ReadWrite)

            Try

                Document.Open(fileStr)

                Try
                    ' An encrypted PDF is refused. Msg4 goes to sign.err, and the Finally blocks
                    ' still close the document without saving and close the stream.
                    If Document.Encrypted Then
                        MessageBox.Show(Msg4, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        ' Every error file is written next to the destination path, and each new
                        ' write replaces the previous contents.
                        Using sw As New IO.StreamWriter(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err")
                            sw.Write(Msg4)
                            sw.Close()
                        End Using
                        Exit Sub
                    End If
                    Dim iSig As Integer
                    ' AddSignature returns the index of the new entry in Document.Signatures.
                    iSig = Document.AddSignature
                    Dim sig As TElPDFSignature = Document.Signatures(iSig)

                    sig.WidgetProps.AutoFontSize = True
                    sig.WidgetProps.AutoText = False
                    sig.WidgetProps.AutoPos = False
                    sig.WidgetProps.AutoSize = True

                    ' AutoPos is False, so the widget is placed at these fixed offsets. The
                    ' background logo uses the same 120 width.
                    sig.WidgetProps.Width = 120
                    sig.WidgetProps.OffsetX = 350
                    sig.WidgetProps.OffsetY = 750

                    sig.WidgetProps.AlgorithmCaption = "Algorithme:"
                    sig.WidgetProps.AlgorithmInfo = "PKCS7-SHA1"
                    sig.WidgetProps.Header = "Signature"
                    sig.WidgetProps.SectionTextFontSize = 6
                    sig.WidgetProps.SectionTitleFontSize = 4

                    sig.WidgetProps.ShowOnAllPages = False
                    sig.WidgetProps.ShowTimestamp = True
                    sig.WidgetProps.SignerCaption = "Signataire"
                    sig.WidgetProps.SignerInfo = tbAuthor.Text
                    sig.WidgetProps.TimestampFontSize = 4
                    sig.WidgetProps.BackgroundStyle = TSBPDFWidgetBackgroundStyle.pbsCustom
                    sig.WidgetProps.Background.Data = My.Resources.signlogo3
                    sig.WidgetProps.Background.Width = 120
                    sig.WidgetProps.Background.Height = 120

                    ' The handler receives a storage holding only the chosen certificate, and the
                    ' caption text matches the PKCS#7 SHA-1 signature type.
                    sig.Handler = PublicKeyHandler
                    sig.SigningTime = Date.Now
                    sig.Reason = Msg5
                    sig.Invisible = False
                    ' RelationCertListes converts the combo position into the position in
                    ' SystemStore, because non-matching certificates are skipped in the list.
                    Cert = SystemStore.Certificates(RelationCertListes(cbSystemCerts.SelectedIndex))
                    CertStorage.Clear()
                    CertStorage.Add(Cert, True)
                    PublicKeyHandler.CertStorage = CertStorage
                    PublicKeyHandler.SignatureType = SBPDFSecurity.TSBPDFPublicKeySignatureType.pstPKCS7SHA1
                    PublicKeyHandler.CustomName = "Adobe.PPKMS"

                    bIsOk = True
                Finally
                    ' bIsOk is True only if every step above succeeded, so Close saves the
                    ' signature only in that case. An exception during Close reaches the outer
                    ' Catch.
                    Document.Close(bIsOk)
                End Try
            Finally
                fileStr.Close()
            End Try
        Catch ex As Exception
            ' Any failure in opening, configuring or saving ends here. The sign.err written here
            ' is replaced by Msg2 just below.
            MessageBox.Show("Erreur: " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bIsOk = False
            Using sw As New IO.StreamWriter(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err")
                sw.Write("Erreur: " & ex.Message)
                sw.Close()
            End Using

        End Try
        ' Only a fully saved working copy is copied over the destination, and SignOk lets
        ' FormClosed skip writing an error file.
        If bIsOk Then
            File.Copy(strWorkingFile, tbDest.Text, True)
            SignOk = True
            If (InterfaceControls) Then
                MessageBox.Show(Msg1, Msg1, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' On failure, sign.err ends up containing Msg2, which replaces any more specific text
            ' written above.
            MessageBox.Show(Msg2, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Using sw As New IO.StreamWriter(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err")
                sw.Write(Msg2)
                sw.Close()
            End Using

        End If

        ' The temporary copy is removed on both the success and failure paths before the form
        ' closes.
        File.Delete(strWorkingFile)
        souris = Cursors.Default
        Me.Close()
    End Sub


    ''' <summary>
    ''' Loads the personal ("MY") Windows store and fills cbSystemCerts with the certificates whose
    ''' common name contains "Signature". It records each list position's store index and preselects
    ''' the certificate matching CertifSerialNum.
    ''' </summary>
    Private Sub RefreshSystemCertificates()
        Dim TargetPos As Integer
        ' BeginUpdate and EndUpdate group the Clear and Add, so the store list changes once. The
        ' Finally makes sure EndUpdate runs.
        SystemStore.SystemStores.BeginUpdate()
        Try
            SystemStore.SystemStores.Clear()
            SystemStore.SystemStores.Add("MY")

        Finally
            SystemStore.SystemStores.EndUpdate()
        End Try

        cbSystemCerts.Items.Clear()
        store.Open(OpenFlags.ReadOnly)
        For i As Integer = 0 To SystemStore.Count - 1

            ' InStr returns a position, and any nonzero value counts as True. The match is
            ' case-sensitive.
            If InStr(SystemStore.Certificates(i).SubjectName.CommonName, "Signature") Then

                Infos = SystemStore.Certificates(i).SubjectName.SerialNumber
                cbSystemCerts.Items.Add(SystemStore.Certificates(i).SubjectName.CommonName)
                ' An empty CertifSerialNum makes InStr return 1, so every listed certificate
                ' matches. When several match, the last one sets TargetPos and tbAuthor.
                If InStr(Infos, CertifSerialNum) Then
                    IndexSignataire = i
                    TargetPos = cbSystemCerts.Items.Count - 1
                    tbAuthor.Text = Replace(SystemStore.Certificates(i).SubjectName.CommonName, "(Signature)", "")
                    ' After the first match the placeholder is gone, so later matches leave the
                    ' message texts unchanged.
                    MsgPDF.Text = Replace(MsgPDF.Text, "[NOM]", tbAuthor.Text)
                    MsgXML.Text = Replace(MsgXML.Text, "[NOM]", tbAuthor.Text)
                End If
                ' The map has 101 slots, indices 0 to 100. For example, if store entries 0, 3 and
                ' 7 qualify, slots 0, 1 and 2 hold 0, 3 and 7.
                RelationCertListes(cbSystemCerts.Items.Count - 1) = i

            End If

        Next
        ' A non-empty author means a serial match was found. Setting SelectedIndex also fires
        ' cbSystemCerts_SelectedIndexChanged, which rewrites tbAuthor from the list text.
        If tbAuthor.Text <> "" Then
            cbSystemCerts.SelectedIndex = TargetPos
        End If

        store.Close()

    End Sub

    Private Sub saveDialogPDF_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles saveDialogPDF.FileOk

    End Sub

    Private Sub cbSignatureType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSignatureType.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Signs the raw bytes of the source file as a public-key message with SHA-1 and writes the
    ''' result to the destination. The source is read in full and is not parsed.
    ''' </summary>
    Private Sub btnSignEnv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSignEnv.Click
        souris = Cursors.WaitCursor
        Dim messageSigner As SBMessages.TElMessageSigner = New SBMessages.TElMessageSigner()
        Dim res As Integer

        Dim signedMessageLen As Integer
        If cbSystemCerts.SelectedIndex < 0 Then
            MessageBox.Show(Msg3)
            Exit Sub
        End If
        ' Uses the same combo-to-store mapping as the PDF path. The single certificate serves as
        ' both the signing storage and the recipient list.
        Cert = SystemStore.Certificates(RelationCertListes(cbSystemCerts.SelectedIndex))
        CertStorage.Clear()
        CertStorage.Add(Cert, True)
        messageSigner.CertStorage = CertStorage
        messageSigner.RecipientCerts = CertStorage
        messageSigner.HashAlgorithm = SBConstants.SB_ALGORITHM_DGST_SHA1


        Dim buf() As Byte = ReadSource()
        ' ReadSource has already reported the error and written sign.err. Exiting here leaves the
        ' form open.
        If buf Is Nothing Then Exit Sub

        Cursor = Cursors.WaitCursor

        Dim signedMessage() As Byte = Nothing
        messageSigner.SignatureType = SBMessages.TSBMessageSignatureType.mstPublicKey

        ' The first call receives no buffer and only sets signedMessageLen to the size required.
        ' The second call fills a buffer of exactly that size.
        messageSigner.Sign(buf, signedMessage, signedMessageLen, False)
        signedMessage = New Byte(signedMessageLen - 1) {}
        res = messageSigner.Sign(buf, signedMessage, signedMessageLen, False)
        ' Zero means success, and any other value is the library's error code, which is shown and
        ' written to sign.err.
        If res = 0 Then
            WriteDestination(signedMessage, signedMessageLen)
            ' SignOk is set by WriteDestination, so the confirmation appears only if the file was
            ' actually written and the interface is enabled.
            If SignOk And InterfaceControls Then
                MsgBox(Msg6)
            End If
        Else
            MsgBox("Erreur #" & res.ToString & " lors de la signature")
            Using sw As New IO.StreamWriter(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err")
                sw.Write("Erreur #" & res.ToString & " lors de la signature")
                sw.Close()
            End Using
        End If

        Cursor = Cursors.Default
        souris = Cursors.Default
        Me.Close()

    End Sub
    ''' <summary>
    ''' Returns the whole source file as a byte array, or Nothing after showing the error and
    ''' writing it to sign.err.
    ''' </summary>
    Private Function ReadSource() As Byte()
        Dim sourceStream As FileStream = Nothing
        Dim buf() As Byte
        Try
            Dim fi As New FileInfo(tbSource.Text)
            ' The array size comes from the file length. For example, a 1024-byte file gives New
            ' Byte(1023), and an empty file gives a zero-length array.
            buf = New Byte(fi.Length - 1) {}
            sourceStream = New FileStream(tbSource.Text, FileMode.Open)
            sourceStream.Read(buf, 0, buf.Length)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Signature", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Using sw As New IO.StreamWriter(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err")
                sw.Write(ex.Message)
                sw.Close()
            End Using
            Return Nothing
        Finally
            If Not (sourceStream Is Nothing) Then
                sourceStream.Close()
            End If
        End Try
        Return buf
    End Function
    ''' <summary>
    ''' Writes the first size bytes of buf to the destination and sets SignOk only if the write and
    ''' flush succeed.
    ''' </summary>
    Private Sub WriteDestination(ByVal buf() As Byte, ByVal size As Integer)
        Dim destStream As FileStream = Nothing
        Try
            ' FileMode.Create creates the file, or truncates an existing one, so the old contents
            ' are never kept.
            destStream = New FileStream(tbDest.Text, FileMode.Create)
            destStream.Write(buf, 0, size)
            destStream.Flush()
            SignOk = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Signature", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Using sw As New IO.StreamWriter(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err")
                sw.Write(ex.Message)
                sw.Close()
            End Using
        Finally
            If Not destStream Is Nothing Then
                destStream.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' When the form closes without a successful signature, an interruption notice is written only
    ''' if no sign.err exists. A more specific error written earlier is therefore kept.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not SignOk Then

            If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err") = False Then
                Using sw As New IO.StreamWriter(My.Computer.FileSystem.GetParentPath(tbDest.Text) & "\sign.err")
                    sw.Write("Fenêtre fermée, process interrompu")
                    sw.Close()
                End Using
            End If

        End If
        souris = Cursors.Default
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub openDialogPDF_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles openDialogPDF.FileOk

    End Sub

    ''' <summary>
    ''' Reads the settings lines in a fixed order: certificate serial, operation type, source path,
    ''' destination path, interface flag and language. Any exception, such as an interface line that
    ''' cannot convert to Boolean, falls back to showing the full interface.
    ''' </summary>
    Private Sub Lireini(ByVal fichierini As IO.StreamReader)
        Try

            ' Spaces are removed and the text is upper-cased before it is compared inside the
            ' certificate subject serial number.
            CertifSerialNum = Replace(fichierini.ReadLine, " ", "")
            CertifSerialNum = UCase(CertifSerialNum)
            If CertifSerialNum = "" Then
                LectureOk = False
                InterfaceControls = False
            End If

            ' The operation value is compared exactly against "PDFSIGN" and "XMLSIGN" in the
            ' constructor.
            TypeOperation = fichierini.ReadLine
            If TypeOperation = "" Then
                LectureOk = False
                InterfaceControls = False
            End If

            tbSource.Text = fichierini.ReadLine
            If tbSource.Text = "" Then
                LectureOk = False
                InterfaceControls = False
            End If

            tbDest.Text = fichierini.ReadLine
            If tbDest.Text = "" Then
                LectureOk = False
                InterfaceControls = False
            End If

            openDialogPDF.InitialDirectory = tbSource.Text
            saveDialogPDF.InitialDirectory = tbSource.Text


            ' The fifth line is converted implicitly to Boolean and replaces any False set by the
            ' empty-field checks above.
            InterfaceControls = fichierini.ReadLine
            LangueUser = fichierini.ReadLine

        Catch ex As Exception
            ' Fields read before the failing line keep their values, and only the interface flag
            ' is reset.
            MsgBox("Probleme de contenu du fichier ini. Certains paramètres seront par défaut.")
            LectureOk = False
            InterfaceControls = True
        End Try
        ' Closing the reader here happens before the constructor's Using block disposes it again.
        fichierini.Close()
    End Sub

    ''' <summary>
    ''' Removes the "(Signature)" suffix text, so a list entry "X (Signature)" gives the author "X "
    ''' with a trailing space.
    ''' </summary>
    Private Sub cbSystemCerts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSystemCerts.SelectedIndexChanged
        tbAuthor.Text = Replace(cbSystemCerts.SelectedItem.ToString, "(Signature)", "")
    End Sub

    ''' <summary>
    ''' Localized information texts with a [NOM] placeholder, filled in by the constructor.
    ''' </summary>
    Private XMLINFOTEXT As String
    Private PDFINFOTEXT As String

    ''' <summary>
    ''' Msg1 confirms a PDF signature and Msg2 reports a failed one. Msg3 asks for a certificate,
    ''' Msg4 refuses an encrypted PDF, Msg5 is the signature reason and Msg6 confirms the envelope
    ''' signature.
    ''' </summary>
    Private Msg1 As String
    Private Msg2 As String
    Private Msg3 As String
    Private Msg4 As String
    Private Msg5 As String
    Private Msg6 As String

    Private lblbtnSignXML As String
    Private lblbtnSignPDF As String

    'Document PDF à signer
    Private Document As TElPDFDocument

    Private PublicKeyHandler As SBPDFSecurity.TElPDFPublicKeySecurityHandler 'Security Handler.

    Private PdfWidgetProp As TElPDFSignatureWidgetProps

    Private CertStorage As SBCustomCertStorage.TElMemoryCertStorage 'Storage that will hold our certificate
    Private SystemStore As SBWinCertStorage.TElWinCertStorage
    Private Cert As SBX509.TElX509Certificate

    Private signatureprops As TElPDFSignatureWidgetProps

    ''' <summary>
    ''' Maps a cbSystemCerts position to an index in SystemStore. It is sized for at most 101 listed
    ''' certificates.
    ''' </summary>
    Private RelationCertListes(100) As Integer
    Private store As New X509Store
    Private Collect As New X509Certificate2Collection
    Private certif As New X509Certificate2
    Private Infos As String
    Private LectureFichier As String
    ''' <summary>
    ''' Upper-cased serial text without spaces, read from the first settings line and searched for
    ''' in each certificate's subject serial number.
    ''' </summary>
    Private CertifSerialNum As String
    Private TypeOperation As String
    Private IndexSignataire As Integer
    ''' <summary>
    ''' True shows the path and signature group boxes and the success message boxes. False shows
    ''' only the localized information text.
    ''' </summary>
    Private InterfaceControls As Boolean
    Private LangueUser As String
    Private LectureOk As Boolean

    Private souris As Cursor = Cursors.AppStarting

End Class
