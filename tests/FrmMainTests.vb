Public Class FrmMainTests
    Inherits ScanTest

    <Fact>
    Public Sub StartShowsTheDetailsViewWithItsColumnsAndTheSetupIcon()
        Application.DoEvents()

        Assert.Equal("Détails", Form.CbxView.Text)
        Assert.Equal(View.Details, Form.LvPrograms.View)
        Assert.Equal(14, Form.LvPrograms.Columns.Count)
        Assert.Equal(1, Form.ImageList16.Images.Count)
        Assert.Equal(1, Form.ImageList32.Images.Count)
    End Sub

    <Fact>
    Public Sub EachViewEntrySetsTheListView()
        Dim views As View() = {View.LargeIcon, View.Details, View.SmallIcon, View.List, View.Tile}
        Dim entries As String() = {"Larges icônes", "Détails", "Petites icônes", "Liste", "Tuiles"}

        For i As Integer = 0 To entries.Length - 1
            Form.CbxView.SelectedItem = entries(i)
            Assert.Equal(views(i), Form.LvPrograms.View)
        Next
    End Sub

    <Fact>
    Public Sub AnalyzeListsEachViewInItsGroupAndTellsTheEnd()
        Dim folder As String = NewFolder("machine", "app.ico", 16)
        Dim dll As String = Path.Combine(NewFolder("wow"), "app.dll")
        File.WriteAllText(dll, "")
        AddEntry(Registry.LocalMachine, UninstallKey, "appmachine",
                 "DisplayName", "Appli Machine", "InstallLocation", folder, "EstimatedSize", 2048,
                 "InstallDate", "20150312", "DisplayVersion", "1.2", "Publisher", "Éditeur",
                 "HelpLink", "help", "HelpTelephone", "0102", "URLUpdateInfo", "update", "URLInfoAbout", "about",
                 "UninstallString", folder & "/uninst.exe", "DisplayIcon", """" & folder & "/app.ico,0""")
        AddEntry(Registry.CurrentUser, UninstallKey, "appuser", "DisplayName", "Appli Utilisateur", "UninstallString", "/nowhere/u.exe")
        AddEntry(Registry.LocalMachine, Uninstall6432Key, "appwow", "DisplayName", "Appli 32", "UninstallString", "/nowhere/w.exe", "DisplayIcon", dll, "Publisher", "P")

        Form.BtnAnalyze.PerformClick()
        Assert.False(Form.BtnAnalyze.Enabled)
        ' The closing message box is modal; closing it lets the form go on.
        Dim box As Form = Nothing
        PumpUntil(Function()
                      box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = "Scan terminé")
                      Return box IsNot Nothing
                  End Function)
        box.Invoke(New MethodInvoker(AddressOf box.Close))
        PumpUntil(Function() Form.BtnAnalyze.Enabled)

        Assert.Equal({"Appli 32", "Appli Machine", "Appli Utilisateur"}, Names())
        Assert.Equal({"Appli Machine", folder, "2,00 Mo", "12/03/2015", "1.2", "Éditeur", "help", "0102", "update", "about",
                      folder & "/uninst.exe", "x64", Registry.LocalMachine.OpenSubKey(UninstallKey).ToString(), "appmachine"}, Row("Appli Machine"))
        Assert.Equal({"x64", Registry.CurrentUser.OpenSubKey(UninstallKey).ToString()}, Row("Appli Utilisateur").Skip(11).Take(2))
        Assert.Equal({"x86", Registry.LocalMachine.OpenSubKey(Uninstall6432Key).ToString()}, Row("Appli 32").Skip(11).Take(2))
        Dim groups = Form.LvPrograms.Items.Cast(Of ListViewItem)().ToDictionary(Function(i) i.Text, Function(i) i.Group.Header)
        Assert.Equal("Programmes x64 bits", groups("Appli Machine"))
        Assert.Equal("Programmes x64 bits", groups("Appli Utilisateur"))
        Assert.Equal("Programmes x32 bits", groups("Appli 32"))
        Assert.All(Form.LvPrograms.Items.Cast(Of ListViewItem)(), Sub(i) Assert.Equal(0, i.ImageIndex))
    End Sub

End Class
