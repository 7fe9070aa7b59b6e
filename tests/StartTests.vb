''' <summary>
''' Checks what the form shows right after reading sign.ini, and the sign.err it leaves when it is
''' closed without signing.
''' </summary>
<Collection("Cards")>
Public Class StartTests
    Inherits FormTest

    <Fact>
    Public Sub StartsFromSignIniWithTheExpectedSignerPreselected()
        ' With language NL and shown set to False, only the envelope button and the message
        ' appear; the paths and signature settings stay hidden.
        OpenForm(Cards.Anna, "XMLSIGN", "envelope.xml", "NL", "False")

        Assert.Equal("Omslag ondertekenen", Form.btnSignEnv.Text)
        Assert.True(Form.btnSignEnv.Visible)
        Assert.False(Form.btnSign.Visible)
        Assert.False(Form.GbChemins.Visible)
        Assert.False(Form.gbSigProps.Visible)
        Assert.True(Form.MsgXML.Visible)
        Assert.StartsWith("Uw digitaal ondertekende proces-verbaal", Form.MsgXML.Text)
        Assert.Contains("Anna Maes", Form.MsgXML.Text)
        Assert.DoesNotContain("[NOM]", Form.MsgXML.Text)
        Assert.Equal("Anna Maes (Signature)", Form.cbSystemCerts.SelectedItem)
        Assert.Equal(2, Form.cbSystemCerts.Items.Count)
    End Sub

    <Fact>
    Public Sub ClosingWithoutSigningLeavesSignErr()
        OpenForm(Cards.Jan, "PDFSIGN", "pv.pdf")
        Form.Close()

        ' No language is given, so the French default text is written.
        Assert.Equal("Fenêtre fermée, process interrompu", SignErr())
    End Sub
End Class
