''' <summary>
''' Checks that the two browse buttons fill the source and destination boxes with the file typed
''' into a dialog, and that choosing a certificate fills the author box.
''' </summary>
<Collection("Cards")>
Public Class BrowseTests
    Inherits FormTest

    <Fact>
    Public Sub BrowsesForTheSourceAndTheDestination()
        OpenForm(Cards.Jan, "PDFSIGN", "pv.pdf")
        ChosenFile = Path.Combine(Folder, "chosen.pdf")
        File.WriteAllText(ChosenFile, "")
        Form.btnBrowseSource.PerformClick()
        Assert.Equal(ChosenFile, Form.tbSource.Text)

        ChosenFile = Path.Combine(Folder, "new.pdf")
        Form.btnBrowseDest.PerformClick()
        Assert.Equal(ChosenFile, Form.tbDest.Text)
    End Sub

    <Fact>
    Public Sub ChoosingACertificateNamesItsSigner()
        OpenForm(Cards.Jan, "PDFSIGN", "pv.pdf")
        Form.cbSystemCerts.SelectedItem = "Anna Maes (Signature)"

        ' The expected author keeps the space that comes before the parenthesis in the
        ' certificate's name.
        Assert.Equal("Anna Maes ", Form.tbAuthor.Text)
    End Sub
End Class
