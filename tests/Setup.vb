' What every test starts from: its own Mono store holding two eID certificates, made by the card's
' stand-in script, and the form made in a working folder holding a sign.ini, as the program makes it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One instance is shared by every test class in the Cards collection, so both cards are inserted
''' once for that collection.
''' </summary>
Public Class Cards
    Public Const Jan As String = "71020312345"
    Public Const Anna As String = "80010154321"

    Public Sub New()
        ' A new random config folder gives the store the script fills a place apart from earlier
        ' runs.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        ' Goes four levels up from the test binaries' folder to reach the stubs folder.
        Dim script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "eid-card.sh")
        Insert(script, "Jan Peeters", Jan)
        Insert(script, "Anna Maes", Anna)
    End Sub

    Private Shared Sub Insert(ByVal script As String, ByVal name As String, ByVal serial As String)
        ' The script path and the name are quoted because both may hold spaces. A non-zero exit
        ' code fails the fixture.
        Using card = Process.Start(New ProcessStartInfo("bash", $"""{script}"" ""{name}"" {serial}") With {.UseShellExecute = False})
            card.WaitForExit()
            Assert.Equal(0, card.ExitCode)
        End Using
    End Sub
End Class

<CollectionDefinition("Cards")>
Public Class CardsCollection
    Implements ICollectionFixture(Of Cards)
End Class

Public MustInherit Class FormTest
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own random folder.
    ''' </summary>
    Protected Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected Form As frmMain
    ' Answers every message box and dialog that the form opens, so that none waits for a person.
    Private WithEvents Answer As New Timer With {.Interval = 100, .Enabled = True}
    Protected ChosenFile As String

    Protected Function OpenForm(ByVal serial As String, ByVal operation As String, ByVal source As String, Optional ByVal language As String = "FR", Optional ByVal shown As String = "True") As frmMain
        Directory.CreateDirectory(Folder)
        ' One value per line: the card serial, the operation, the source, the destination file
        ' named signed, the shown flag and the language.
        File.WriteAllLines(Path.Combine(Folder, "sign.ini"), {serial, operation, source, Path.Combine(Folder, "signed"), shown, language})
        Environment.CurrentDirectory = Folder
        Form = New frmMain
        Form.Show()
        Return Form
    End Function

    Protected Function SignErr() As String
        Dim err = Path.Combine(Folder, "sign.err")
        Return If(File.Exists(err), File.ReadAllText(err), Nothing)
    End Function

    Private Sub Answer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Answer.Tick
        ' ToList takes a copy first, because closing a form changes OpenForms while it is being
        ' walked.
        For Each other In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is frmMain).ToList()
            ' Only a form with an editable drop-down gets ChosenFile typed in and accepted. Any
            ' other form, or any form while ChosenFile is Nothing, is closed.
            Dim fileName = other.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            If ChosenFile IsNot Nothing AndAlso fileName IsNot Nothing Then
                fileName.Text = ChosenFile
                other.AcceptButton.PerformClick()
            Else
                other.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answer.Dispose()
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close()
        ' Reset so that the next test starts unlicensed.
        SBUtils.Licensed = False
        Directory.Delete(Folder, True)
    End Sub
End Class
