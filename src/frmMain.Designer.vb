<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnSignEnv As System.Windows.Forms.Button
    Friend WithEvents btnBrowseDest As System.Windows.Forms.Button
    Friend WithEvents btnBrowseSource As System.Windows.Forms.Button
    Friend WithEvents saveDialogPDF As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tbDest As System.Windows.Forms.TextBox
    Friend WithEvents tbSource As System.Windows.Forms.TextBox
    Friend WithEvents lDest As System.Windows.Forms.Label
    Friend WithEvents lSource As System.Windows.Forms.Label
    Friend WithEvents openDialogPDF As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents openDialogCert As System.Windows.Forms.OpenFileDialog

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnBrowseDest = New System.Windows.Forms.Button
        Me.btnBrowseSource = New System.Windows.Forms.Button
        Me.saveDialogPDF = New System.Windows.Forms.SaveFileDialog
        Me.tbDest = New System.Windows.Forms.TextBox
        Me.tbSource = New System.Windows.Forms.TextBox
        Me.lDest = New System.Windows.Forms.Label
        Me.lSource = New System.Windows.Forms.Label
        Me.openDialogPDF = New System.Windows.Forms.OpenFileDialog
        Me.btnCancel = New System.Windows.Forms.Button
        Me.openDialogCert = New System.Windows.Forms.OpenFileDialog
        Me.btnSign = New System.Windows.Forms.Button
        Me.btnSignEnv = New System.Windows.Forms.Button
        Me.lSignatureType = New System.Windows.Forms.Label
        Me.cbSignatureType = New System.Windows.Forms.ComboBox
        Me.lAuthor = New System.Windows.Forms.Label
        Me.tbAuthor = New System.Windows.Forms.TextBox
        Me.lReason = New System.Windows.Forms.Label
        Me.cbReason = New System.Windows.Forms.ComboBox
        Me.cbSystemCerts = New System.Windows.Forms.ComboBox
        Me.gbSigProps = New System.Windows.Forms.GroupBox
        Me.GbChemins = New System.Windows.Forms.GroupBox
        Me.MsgXML = New System.Windows.Forms.Label
        Me.MsgPDF = New System.Windows.Forms.Label
        Me.gbSigProps.SuspendLayout()
        Me.GbChemins.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnBrowseDest
        '
        Me.btnBrowseDest.Location = New System.Drawing.Point(308, 94)
        Me.btnBrowseDest.Name = "btnBrowseDest"
        Me.btnBrowseDest.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseDest.TabIndex = 14
        Me.btnBrowseDest.Text = "Browse..."
        '
        'btnBrowseSource
        '
        Me.btnBrowseSource.Location = New System.Drawing.Point(308, 46)
        Me.btnBrowseSource.Name = "btnBrowseSource"
        Me.btnBrowseSource.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowseSource.TabIndex = 13
        Me.btnBrowseSource.Text = "Browse..."
        '
        'saveDialogPDF
        '
        Me.saveDialogPDF.Filter = "PDF document (*.pdf)|*.pdf|All files (*.*)|*.*"
        Me.saveDialogPDF.InitialDirectory = "."
        '
        'tbDest
        '
        Me.tbDest.Location = New System.Drawing.Point(4, 94)
        Me.tbDest.Name = "tbDest"
        Me.tbDest.Size = New System.Drawing.Size(296, 21)
        Me.tbDest.TabIndex = 12
        '
        'tbSource
        '
        Me.tbSource.Location = New System.Drawing.Point(4, 46)
        Me.tbSource.Name = "tbSource"
        Me.tbSource.Size = New System.Drawing.Size(296, 21)
        Me.tbSource.TabIndex = 11
        '
        'lDest
        '
        Me.lDest.BackColor = System.Drawing.Color.Transparent
        Me.lDest.Location = New System.Drawing.Point(4, 78)
        Me.lDest.Name = "lDest"
        Me.lDest.Size = New System.Drawing.Size(136, 16)
        Me.lDest.TabIndex = 10
        Me.lDest.Text = "Destination PV signé :"
        '
        'lSource
        '
        Me.lSource.BackColor = System.Drawing.Color.Transparent
        Me.lSource.Location = New System.Drawing.Point(4, 30)
        Me.lSource.Name = "lSource"
        Me.lSource.Size = New System.Drawing.Size(100, 16)
        Me.lSource.TabIndex = 9
        Me.lSource.Text = "PV PDF à signer :"
        '
        'openDialogPDF
        '
        Me.openDialogPDF.Filter = "PDF document (*.pdf)|*.pdf|All files (*.*)|*.*"
        Me.openDialogPDF.InitialDirectory = "."
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(294, 394)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Visible = False
        '
        'openDialogCert
        '
        Me.openDialogCert.Filter = "PKCS#12 certificate (*.pfx)|*.pfx|All files (*.*)|*.*"
        Me.openDialogCert.InitialDirectory = "."
        '
        'btnSign
        '
        Me.btnSign.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSign.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnSign.Location = New System.Drawing.Point(129, 379)
        Me.btnSign.Name = "btnSign"
        Me.btnSign.Size = New System.Drawing.Size(128, 38)
        Me.btnSign.TabIndex = 16
        Me.btnSign.Text = "Signer"
        '
        'btnSignEnv
        '
        Me.btnSignEnv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnSignEnv.Location = New System.Drawing.Point(129, 379)
        Me.btnSignEnv.Name = "btnSignEnv"
        Me.btnSignEnv.Size = New System.Drawing.Size(128, 38)
        Me.btnSignEnv.TabIndex = 18
        Me.btnSignEnv.Text = "Sign Type"
        Me.btnSignEnv.UseVisualStyleBackColor = True
        '
        'lSignatureType
        '
        Me.lSignatureType.Location = New System.Drawing.Point(19, 77)
        Me.lSignatureType.Name = "lSignatureType"
        Me.lSignatureType.Size = New System.Drawing.Size(160, 16)
        Me.lSignatureType.TabIndex = 5
        Me.lSignatureType.Text = "Signature type:"
        '
        'cbSignatureType
        '
        Me.cbSignatureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSignatureType.Items.AddRange(New Object() {"Invisible document signature", "Visible document signature", "Certification (MDP) signature"})
        Me.cbSignatureType.Location = New System.Drawing.Point(19, 93)
        Me.cbSignatureType.Name = "cbSignatureType"
        Me.cbSignatureType.Size = New System.Drawing.Size(344, 21)
        Me.cbSignatureType.TabIndex = 6
        '
        'lAuthor
        '
        Me.lAuthor.Location = New System.Drawing.Point(19, 131)
        Me.lAuthor.Name = "lAuthor"
        Me.lAuthor.Size = New System.Drawing.Size(100, 16)
        Me.lAuthor.TabIndex = 7
        Me.lAuthor.Text = "Nom du Signataire du PV:"
        '
        'tbAuthor
        '
        Me.tbAuthor.Location = New System.Drawing.Point(19, 147)
        Me.tbAuthor.Name = "tbAuthor"
        Me.tbAuthor.Size = New System.Drawing.Size(272, 21)
        Me.tbAuthor.TabIndex = 8
        '
        'lReason
        '
        Me.lReason.Location = New System.Drawing.Point(19, 179)
        Me.lReason.Name = "lReason"
        Me.lReason.Size = New System.Drawing.Size(160, 16)
        Me.lReason.TabIndex = 9
        Me.lReason.Text = "Raison de la signature :"
        '
        'cbReason
        '
        Me.cbReason.Items.AddRange(New Object() {"Je suis l'auteur du document", "J'accepte d'apposer ma signature sur le présent document", "J'ai relu ce document", "J'atteste de l'exactitude et l'intégrité de ce document", "Je donne mon approbation à ce document"})
        Me.cbReason.Location = New System.Drawing.Point(19, 195)
        Me.cbReason.Name = "cbReason"
        Me.cbReason.Size = New System.Drawing.Size(344, 21)
        Me.cbReason.TabIndex = 10
        Me.cbReason.Text = "<none>"
        '
        'cbSystemCerts
        '
        Me.cbSystemCerts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSystemCerts.Location = New System.Drawing.Point(19, 40)
        Me.cbSystemCerts.Name = "cbSystemCerts"
        Me.cbSystemCerts.Size = New System.Drawing.Size(328, 21)
        Me.cbSystemCerts.TabIndex = 13
        '
        'gbSigProps
        '
        Me.gbSigProps.BackColor = System.Drawing.Color.Transparent
        Me.gbSigProps.Controls.Add(Me.cbSystemCerts)
        Me.gbSigProps.Controls.Add(Me.cbReason)
        Me.gbSigProps.Controls.Add(Me.lReason)
        Me.gbSigProps.Controls.Add(Me.tbAuthor)
        Me.gbSigProps.Controls.Add(Me.lAuthor)
        Me.gbSigProps.Controls.Add(Me.cbSignatureType)
        Me.gbSigProps.Controls.Add(Me.lSignatureType)
        Me.gbSigProps.Location = New System.Drawing.Point(12, 142)
        Me.gbSigProps.Name = "gbSigProps"
        Me.gbSigProps.Size = New System.Drawing.Size(391, 231)
        Me.gbSigProps.TabIndex = 15
        Me.gbSigProps.TabStop = False
        Me.gbSigProps.Text = "Propriétés de la signature"
        '
        'GbChemins
        '
        Me.GbChemins.BackColor = System.Drawing.Color.Transparent
        Me.GbChemins.Controls.Add(Me.tbDest)
        Me.GbChemins.Controls.Add(Me.tbSource)
        Me.GbChemins.Controls.Add(Me.lDest)
        Me.GbChemins.Controls.Add(Me.lSource)
        Me.GbChemins.Controls.Add(Me.btnBrowseDest)
        Me.GbChemins.Controls.Add(Me.btnBrowseSource)
        Me.GbChemins.Location = New System.Drawing.Point(12, 12)
        Me.GbChemins.Name = "GbChemins"
        Me.GbChemins.Size = New System.Drawing.Size(391, 121)
        Me.GbChemins.TabIndex = 19
        Me.GbChemins.TabStop = False
        Me.GbChemins.Text = "Fichiers à signer"
        '
        'MsgXML
        '
        Me.MsgXML.AutoEllipsis = True
        Me.MsgXML.BackColor = System.Drawing.Color.Transparent
        Me.MsgXML.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MsgXML.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.MsgXML.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.MsgXML.ForeColor = System.Drawing.Color.Black
        Me.MsgXML.Location = New System.Drawing.Point(58, 10)
        Me.MsgXML.Name = "MsgXML"
        Me.MsgXML.Size = New System.Drawing.Size(287, 325)
        Me.MsgXML.TabIndex = 21
        Me.MsgXML.Text = resources.GetString("MsgXML.Text")
        Me.MsgXML.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MsgXML.Visible = False
        '
        'MsgPDF
        '
        Me.MsgPDF.AutoEllipsis = True
        Me.MsgPDF.BackColor = System.Drawing.Color.Transparent
        Me.MsgPDF.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MsgPDF.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.MsgPDF.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.MsgPDF.ForeColor = System.Drawing.Color.Black
        Me.MsgPDF.Location = New System.Drawing.Point(58, 12)
        Me.MsgPDF.Name = "MsgPDF"
        Me.MsgPDF.Size = New System.Drawing.Size(287, 325)
        Me.MsgPDF.TabIndex = 20
        Me.MsgPDF.Text = resources.GetString("MsgPDF.Text")
        Me.MsgPDF.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MsgPDF.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackgroundImage = Global.ZalnoTor.My.Resources.Resources.pen
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(419, 439)
        Me.Controls.Add(Me.GbChemins)
        Me.Controls.Add(Me.btnSignEnv)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSign)
        Me.Controls.Add(Me.gbSigProps)
        Me.Controls.Add(Me.MsgXML)
        Me.Controls.Add(Me.MsgPDF)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Peltanex PDF Signature Release 3.1"
        Me.gbSigProps.ResumeLayout(False)
        Me.gbSigProps.PerformLayout()
        Me.GbChemins.ResumeLayout(False)
        Me.GbChemins.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private SignOk As Boolean = False
    Friend WithEvents btnSign As System.Windows.Forms.Button
    Friend WithEvents lSignatureType As System.Windows.Forms.Label
    Friend WithEvents cbSignatureType As System.Windows.Forms.ComboBox
    Friend WithEvents lAuthor As System.Windows.Forms.Label
    Friend WithEvents tbAuthor As System.Windows.Forms.TextBox
    Friend WithEvents lReason As System.Windows.Forms.Label
    Friend WithEvents cbReason As System.Windows.Forms.ComboBox
    Friend WithEvents cbSystemCerts As System.Windows.Forms.ComboBox
    Friend WithEvents gbSigProps As System.Windows.Forms.GroupBox
    Friend WithEvents GbChemins As System.Windows.Forms.GroupBox
    Friend WithEvents MsgPDF As System.Windows.Forms.Label
    Friend WithEvents MsgXML As System.Windows.Forms.Label
    Private MemoryCertStorage As SBCustomCertStorage.TElMemoryCertStorage

End Class
