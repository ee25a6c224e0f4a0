Public Class ProgramsTests
    Inherits ScanTest

    <Fact>
    Public Sub UpdatesComponentsAndEntriesWithoutUninstallAreLeftOut()
        Dim folder As String = NewFolder("dup")
        Dim uninstall As String = "/nowhere/uninst.exe"
        AddEntry(Registry.LocalMachine, UninstallKey, "component", "DisplayName", "Composant", "SystemComponent", 1, "UninstallString", uninstall)
        AddEntry(Registry.LocalMachine, UninstallKey, "visible", "DisplayName", "Visible", "SystemComponent", 0, "UninstallString", uninstall)
        AddEntry(Registry.LocalMachine, UninstallKey, "app.kb123", "DisplayName", "Mise à jour", "UninstallString", uninstall)
        AddEntry(Registry.LocalMachine, UninstallKey, "kbnumber", "DisplayName", "Correctif", "KBNumber", "KB1", "UninstallString", uninstall)
        AddEntry(Registry.LocalMachine, UninstallKey, "bundletag", "DisplayName", "Paquet", "BundleTag", "Pack_KB42", "UninstallString", uninstall)
        AddEntry(Registry.LocalMachine, UninstallKey, "device", "DisplayName", "Pilote", "CorrespondingDevice", "usb", "UninstallString", uninstall)
        AddEntry(Registry.LocalMachine, UninstallKey, "{11111111-2222-3333-4444-555555555555}", "UninstallString", uninstall)
        AddEntry(Registry.LocalMachine, UninstallKey, "nouninstall", "DisplayName", "Sans commande")
        AddEntry(Registry.LocalMachine, UninstallKey, "{AAAAAAAA-BBBB-CCCC-DDDD-EEEEEEEEEEEE}", "DisplayName", "Produit MSI")
        AddEntry(Registry.LocalMachine, UninstallKey, "dup", "DisplayName", "Doublon", "InstallLocation", folder, "UninstallString", uninstall)
        AddEntry(Registry.CurrentUser, UninstallKey, "dup", "DisplayName", "Doublon", "InstallLocation", folder, "UninstallString", uninstall)
        AddEntry(Registry.CurrentUser, UninstallKey, "elsewhere", "DisplayName", "Doublon", "InstallLocation", NewFolder("other"), "UninstallString", uninstall)

        Dim result As ScanEventArgs = Scan()

        Assert.Equal({"Doublon", "Doublon", "Produit MSI", "Visible"}, Names())
        Assert.Equal(Form.LvPrograms.Items.Count, result.ProgList.Count)
        Dim msi As String() = Row("Produit MSI")
        Assert.Equal("MsiExec.exe /I " & msi(13), msi(10))
        Assert.True(Utils.IsGUID(msi(13)))
    End Sub

    <Fact>
    Public Sub FolderAndSizeFallBackWhenTheEntryLacksThem()
        Dim sized As String = NewFolder("sized", "a.bin", 524288)
        File.WriteAllBytes(Path.Combine(Directory.CreateDirectory(Path.Combine(sized, "sub")).FullName, "b.bin"), New Byte(524287) {})
        Dim inno As String = NewFolder("inno")
        Dim uninstaller As String = Path.Combine(NewFolder("uninstaller"), "unins000.exe")
        File.WriteAllText(uninstaller, "")
        AddEntry(Registry.LocalMachine, UninstallKey, "nosize", "DisplayName", "Sans taille", "InstallLocation", sized, "UninstallString", "/nowhere/u.exe")
        AddEntry(Registry.LocalMachine, UninstallKey, "temp", "DisplayName", "Temporaire",
                 "InstallLocation", "C:\Users\a\AppData\Local\Temp\setup", "Inno Setup: App Path", inno, "UninstallString", "/nowhere/u.exe")
        AddEntry(Registry.LocalMachine, UninstallKey, "command", "DisplayName", "Commande", "UninstallString", """" & uninstaller & """")
        Dim upperCase As String = Path.Combine(NewFolder("upper"), "UNINS000.EXE")
        File.WriteAllText(upperCase, "")
        AddEntry(Registry.LocalMachine, UninstallKey, "upper", "DisplayName", "Majuscules", "UninstallString", """" & upperCase & """ /SILENT")

        Scan()

        Assert.Equal("1,00 Mo", Row("Sans taille")(2))
        Assert.Equal(New DirectoryInfo(sized).LastWriteTime.ToString("dd/MM/yyyy"), Row("Sans taille")(3))
        Assert.Equal(inno, Row("Temporaire")(1))
        Assert.Equal(Path.GetDirectoryName(uninstaller), Row("Commande")(1))
        Assert.Equal(Path.GetDirectoryName(upperCase), Row("Majuscules")(1))
    End Sub

    <Fact>
    Public Sub AShortcutNamedInTheDisplayNameGivesTheFolder()
        Dim working As String = NewFolder("working")
        Dim target As String = Path.Combine(NewFolder("target"), "editeur.exe")
        File.WriteAllText(target, "")
        Dim links As String = Directory.CreateDirectory(Path.Combine(Temp, "links", "menu")).FullName
        WriteShortcut(Path.Combine(links, "Outil.lnk"), "", working)
        WriteShortcut(Path.Combine(links, "Editeur.lnk"), target, "")
        WriteShortcut(Path.Combine(links, "Installer.lnk"), "", working)
        AddEntry(Registry.LocalMachine, UninstallKey, "outil", "DisplayName", "Outil Pro", "UninstallString", "/nowhere/u.exe")
        AddEntry(Registry.LocalMachine, UninstallKey, "script", "DisplayName", "Outil Script", "UninstallString", "/nowhere/u.cmd")
        AddEntry(Registry.LocalMachine, UninstallKey, "editeur", "DisplayName", "Editeur Texte", "UninstallString", "/nowhere/u.exe", "Publisher", "P")
        AddEntry(Registry.LocalMachine, UninstallKey, "installer", "DisplayName", "Installer Studio", "UninstallString", "/nowhere/u.exe")

        Environment.SetEnvironmentVariable("ProgramData", Path.Combine(Temp, "links"))
        Try
            Scan()
        Finally
            Environment.SetEnvironmentVariable("ProgramData", Nothing)
        End Try

        Assert.Equal(working, Row("Outil Pro")(1))
        Assert.Equal(working, Row("Outil Script")(1))
        Assert.Equal(Path.GetDirectoryName(target), Row("Editeur Texte")(1))
        Assert.Equal("", Row("Installer Studio")(1))
    End Sub

    ''' <summary>
    ''' A Shell Link file: the target as LinkInfo's local base path (its folder) and common path
    ''' suffix (its file name), and the working folder as a Unicode string.
    ''' </summary>
    Private Shared Sub WriteShortcut(file As String, target As String, workingDirectory As String)
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write(&H4C)
            w.Write(New Byte(15) {})
            w.Write(&H80 Or If(target <> "", &H2, 0) Or If(workingDirectory <> "", &H10, 0))
            w.Write(New Byte(51) {})
            If target <> "" Then
                Dim basePath As Byte() = Text.Encoding.Default.GetBytes(Path.GetDirectoryName(target) & "/" & vbNullChar)
                Dim suffix As Byte() = Text.Encoding.Default.GetBytes(Path.GetFileName(target) & vbNullChar)
                For Each field In {&H1C + basePath.Length + suffix.Length, &H1C, 1, 0, &H1C, 0, &H1C + basePath.Length}
                    w.Write(field)
                Next
                w.Write(basePath)
                w.Write(suffix)
            End If
            If workingDirectory <> "" Then
                w.Write(CUShort(workingDirectory.Length))
                w.Write(Text.Encoding.Unicode.GetBytes(workingDirectory))
            End If
        End Using
    End Sub

End Class
