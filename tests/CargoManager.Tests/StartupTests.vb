Imports System.IO
Imports System.Text.RegularExpressions

Public Class StartupTests
    Private Shared ReadOnly SettingsFile As String = Path.Combine(Folder, "CargoSettings.Ini")

    ''' <summary>The DataSource dialog's answer: this password, then Connect.</summary>
    Private Shared Function Connect(ByVal password As String, Optional ByVal check As Action(Of DataSource) = Nothing) As Answer
        ' The check runs before the password is typed, so it sees the dialog as it opened. Connect
        ' is posted with BeginInvoke so it runs after this setup returns.
        Return Dialog("DataSource", Sub(f)
                                        Dim d = CType(f, DataSource)
                                        If check IsNot Nothing Then check(d)
                                        d.TxtPassword.Text = password
                                        f.BeginInvoke(Sub() d.CmdConnect.PerformClick())
                                    End Sub)
    End Function

    <Fact>
    Public Sub AnEmptyFileIdAsksForTheFileUntilThePasswordIsRightAndTheNextStartOpensItWithTheSavedPassword()
        ResetData()
        ' The sample's Administrator gets a password, and no company file has been chosen yet.
        Dim sample = Path.Combine(Folder, "CompanyFiles", "CargoSample.json")
        File.WriteAllText(sample, File.ReadAllText(sample).Replace("""Password"":""""", """Password"":""Harbour7"""))
        ' Blanks the APIFileUID value up to the line end, so the start has no company file chosen
        ' and asks for one.
        File.WriteAllText(SettingsFile, Regex.Replace(File.ReadAllText(SettingsFile), "APIFileUID=[^\r\n]*", "APIFileUID="))
        Dim files As String() = Nothing, user = "", label = ""
        ' The first DataSource answer types "harbour7", which differs only in case. The one
        ' expected message is therefore the 401 error, and the dialog comes back for the second
        ' answer with the right password.
        RunJob(Sub(main)
                   label = main.LblUser.Text
                   main.MnuExit.PerformClick()
               End Sub,
               Connect("harbour7", Sub(d)
                                       files = d.LstFiles.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
                                       user = d.TxtUserID.Text
                                   End Sub),
               Connect("Harbour7"))
        Assert.Equal({"Cargo Sample Ltd"}, files)
        Assert.Equal("Administrator", user)
        Assert.Single(Messages)
        Assert.StartsWith("Error 401: The Username or password", Messages(0))
        Assert.Equal("Cargo Sample Ltd", label)
        Dim saved = File.ReadAllText(SettingsFile)
        ' The chosen file's UID is saved as a whole line, and the password is saved in a non-blank
        ' form other than its plain text.
        Assert.Contains("APIFileUID=c4a1f3e2-8b5d-4e7a-9f10-2d6c3b8a5e41" & vbCrLf, saved)
        Assert.Matches("APIPassword=\S+", saved)
        Assert.DoesNotContain("Harbour7", saved)

        ' The next start: a new process knows nothing of the last one but the settings file.
        APIPassword = ""
        ' Clearing these shared values leaves the settings file as the only carrier of the first
        ' run's choices.
        APIFileUID = ""
        GotCompanyInfo = False
        ReportCompany = ""
        Dim shown = "", password = "", selected = -1
        RunJob(Sub(main)
                   label = main.LblUser.Text
                   main.MnuFileOpen.PerformClick()
                   main.MnuMyobFile.PerformClick()
                   shown = main.LblUser.Text & "|" & main.StatusBar1.Panels(1).Text
                   main.MnuExit.PerformClick()
               End Sub,
               Dialog("DataSource", Sub(f)
                                        Dim d = CType(f, DataSource)
                                        password = d.TxtPassword.Text
                                        selected = d.LstFiles.SelectedIndex
                                        Click(f, "CmdCancel")
                                    End Sub),
               Connect("Harbour7"))
        Assert.Empty(Messages)
        Assert.Equal("Cargo Sample Ltd", label)
        ' The dialog comes up with the saved password already in its box and the first file
        ' selected, even though it is then cancelled.
        Assert.Equal("Harbour7", password)
        Assert.Equal(0, selected)
        ' After the cancel and the second Connect, the user label and status panel still show the
        ' sample file.
        Assert.Equal("Cargo Sample Ltd|Local file", shown)
    End Sub
End Class
