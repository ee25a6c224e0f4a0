' Scans the Windows uninstall registry keys on a background thread and reports each installed
' program both as a list view row and as a string array kept in ReturnedProgramsList. StartScan
' launches GetInstalledPrograms, which first collects every .lnk file under the Start Menu and
' ProgramData folders. It then walks the machine key, the user key and, on 64-bit systems, the
' Wow6432Node key through GetItem. GetItem filters entries and fills in missing folders, sizes,
' dates and icons from registry values, shortcuts and the file system, then hands each row to
' UpdateStatus, which moves onto the list view's UI thread. When all keys are read,
' ScanTerminatedEventHandler is raised on the worker thread with the accumulated list.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading

Public Class Programs

    ''' <summary>
    ''' Decides the architecture label: entries from the two plain uninstall keys are tagged x64
    ''' when this is true and x86 otherwise. Wow6432Node entries, read only when it is true, are
    ''' tagged x86.
    ''' </summary>
    Private m_is64bitOS As Boolean = Environment.Is64BitOperatingSystem
    ''' <summary>
    ''' Full paths of the .lnk files found before the registry walk. It is appended to at the start
    ''' of each scan and never cleared, so a second StartScan on the same instance holds repeated
    ''' entries.
    ''' </summary>
    Private m_startMenuShortcuts As List(Of String)
    Private m_programDataFolder As String = Environment.ExpandEnvironmentVariables("%ProgramData%")
    Private m_startMenuFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
    Private m_userTempFolder As String = Environment.ExpandEnvironmentVariables("%TEMP%")

    Private Const m_uninstallKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
    Private Const m_uninstall6432Key As String = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"

    ''' <summary>
    ''' One 14-element row per accepted program: 0 name, 1 install folder, 2 size, 3 install date, 4
    ''' version, 5 publisher, 6 help link, 7 help phone, 8 update URL, 9 about URL, 10 uninstall
    ''' command, 11 x64 or x86, 12 root key path, 13 subkey name. It is written on the worker thread
    ''' and also read there by isDuplicate.
    ''' </summary>
    Public ReturnedProgramsList As List(Of String())

    Public Sub New()
        m_startMenuShortcuts = New List(Of String)()
        ReturnedProgramsList = New List(Of String())()
    End Sub

    Private m_installedProgramsThread As Thread

    Public Sub StartScan(lv As ListViewEx, imgList16 As ImageList, imgList32 As ImageList)
        ' The lambda captures the list view and both image lists so the worker can pass them down
        ' to GetItem. Being a background thread, it does not keep the process alive if the form
        ' closes mid-scan.
        m_installedProgramsThread = New Thread(New ThreadStart(Sub() GetInstalledPrograms(lv, imgList16, imgList32)))
        m_installedProgramsThread.IsBackground = True
        m_installedProgramsThread.Start()
    End Sub

    ''' <summary>
    ''' Shortcuts must be gathered first because GetItem matches display names against them. Each
    ''' root key is read in its own Try, so a missing or unreadable key only skips that root.
    ''' </summary>
    Private Sub GetInstalledPrograms(lv As ListViewEx, imgList16 As ImageList, imgList32 As ImageList)
        Me.GetStartMenuShortcut()

        Try
            Using uninstallKey As RegistryKey = Registry.LocalMachine.OpenSubKey(m_uninstallKey)
                If uninstallKey IsNot Nothing Then Me.GetItem(uninstallKey, m_is64bitOS, lv, imgList16, imgList32)
            End Using
        Catch ex As Exception
        End Try

        Try
            Using uninstallKey As RegistryKey = Registry.CurrentUser.OpenSubKey(m_uninstallKey)
                If uninstallKey IsNot Nothing Then Me.GetItem(uninstallKey, m_is64bitOS, lv, imgList16, imgList32)
            End Using
        Catch ex As Exception
        End Try

        If (m_is64bitOS) Then

            Try
                Using reg6432Key As RegistryKey = Registry.LocalMachine.OpenSubKey(m_uninstall6432Key)
                    ' Not m_is64bitOS is False inside this branch, so each entry from Wow6432Node
                    ' is labelled x86.
                    If reg6432Key IsNot Nothing Then Me.GetItem(reg6432Key, Not m_is64bitOS, lv, imgList16, imgList32)
                End Using
            Catch ex As Exception
            End Try

        End If
        ' Raised from the worker thread, so handlers that touch controls must marshal to the UI
        ' themselves. The event argument carries the same list instance the scan filled.
        RaiseEvent ScanTerminatedEventHandler(Me, New ScanEventArgs(ReturnedProgramsList))
    End Sub

#Region "Members"

    Public Delegate Sub OnScanTerminated(sender As Object, e As ScanEventArgs)
    Public Event ScanTerminatedEventHandler As OnScanTerminated

    ''' <summary>
    ''' Lets UpdateStatus re-invoke itself on the thread that owns the list view.
    ''' </summary>
    Private Delegate Sub UpdateStatusDelegate(ByVal lv As ListView, items As String(), icon As Icon, filefolderDefaultIcon As Icon, imgList16 As ImageList, imgList32 As ImageList)
#End Region

    ''' <summary>
    ''' Walks each subkey of one uninstall root and builds a row for it. It drops system components,
    ''' GUID-only names, updates, bundle components, entries without an uninstall command, and rows
    ''' whose name and location repeat an earlier one. An exception not caught by an inner Try
    ''' reaches the outer handler and ends the loop for the remaining subkeys of this root.
    ''' </summary>
    Private Sub GetItem(uninstallKey As RegistryKey, is64Program As Boolean, lv As ListViewEx, imgList16 As ImageList, imgList32 As ImageList)

        Try
            For Each sk_name In uninstallKey.GetSubKeyNames()
                ' A missing value yields the -2 default, so only an explicit 1 marks a component
                ' to skip.
                Dim bIsComponent As Boolean = Utils.GetDWORDValue(uninstallKey, sk_name, "SystemComponent", -2) = 1 'If null => Not a component

                If Not bIsComponent Then
                    Dim strIconPath As String = ""
                    Dim bmpIcon As Icon = Nothing
                    Dim bmpFilefolderDefaultIcon As Icon = Nothing
                    Dim items(13) As String
                    Dim sub_key As RegistryKey = uninstallKey.OpenSubKey(sk_name)
                    ' Subkeys with no values are skipped. When DisplayName is absent the subkey
                    ' name stands in, and if that name is a GUID the entry is dropped just below.
                    If sub_key.GetValueNames().Length > 0 Then

                        items(0) = Utils.GetSZValue(sub_key, "DisplayName", "")
                        If items(0) = "" Then
                            items(0) = sk_name
                        End If

                        If Not (Utils.IsGUID(items(0))) Then

                            'Updates, Security updates
                            Dim bIsUpdateOrSecurityUpdate As Boolean = (sk_name.ToLower.Contains(".kb") OrElse Utils.GetSZValue(sub_key, "KBNumber", "") <> "") OrElse Utils.GetSZValue(sub_key, "BundleTag", "").ToLower().Contains("_kb")

                            'Bundle componant
                            Dim bIsBundleComponant As Boolean = Utils.GetSZValue(sub_key, "CorrespondingDevice", "") <> ""

                            If Not bIsUpdateOrSecurityUpdate AndAlso Not bIsBundleComponant Then

                                'Uninstall string
                                items(10) = Utils.GetSZValue(sub_key, "UninstallString", "")
                                ' A GUID-named key without an uninstall command gets an MSI
                                ' command built from the key name, so such entries are kept.
                                If items(10) = "" AndAlso Utils.IsGUID(sk_name) Then items(10) = "MsiExec.exe /I " & sk_name

                                ' Entries that still have no uninstall command are never listed.
                                If (items(10) <> "") Then

                                    'Shortcut informations
                                    Dim shortcut As ShellShortcut = Nothing

                                    'Install Location
                                    Try
                                        items(1) = Utils.GetSZValue(sub_key, "InstallLocation", "").Trim(""""c)

                                        ' Locations under a temp folder are discarded so the
                                        ' fallbacks below can pick a lasting folder.
                                        If items(1) <> "" AndAlso items(1).ToLower.Contains("appdata\local\temp\") Then items(1) = ""

                                        Dim strShortcutFilePath As String = GetShortcutByDisplayName(items(0))
                                        If strShortcutFilePath <> "" Then shortcut = New ShellShortcut(strShortcutFilePath)

                                        ' Fallbacks are tried in order and the first that yields
                                        ' an existing path wins. Later ones, including the
                                        ' shortcut and GetAppDirectory, run only when all earlier
                                        ' ones fail.
                                        If items(1) = "" Then
                                            If Directory.Exists(Utils.GetSZValue(sub_key, "Inno Setup: App Path", "")) Then
                                                items(1) = Utils.GetSZValue(sub_key, "Inno Setup: App Path", "")

                                            ElseIf File.Exists(Utils.GetSZValue(sub_key, "BundleCachePath", "")) Then
                                                items(1) = New FileInfo(Utils.GetSZValue(sub_key, "BundleCachePath", "")).Directory.FullName

                                            ElseIf File.Exists(items(10).Trim(""""c)) Then
                                                items(1) = New FileInfo(items(10).Trim(""""c)).Directory.FullName

                                            ElseIf sk_name.ToLower.EndsWith(".sdb") Then
                                                ' For compatibility database entries, the sdbinst
                                                ' prefix is stripped from the uninstall command and
                                                ' the remaining file path gives the folder.
                                                items(1) = New FileInfo(items(10).Replace(Environment.ExpandEnvironmentVariables("%windir%\system32\sdbinst.exe -u "), String.Empty).Trim(""""c)).Directory.FullName

                                            ElseIf items(10).Trim(""""c).IndexOf(".exe", StringComparison.OrdinalIgnoreCase) >= 0 AndAlso File.Exists(items(10).Trim(""""c).Substring(0, items(10).Trim(""""c).IndexOf(".exe", StringComparison.OrdinalIgnoreCase) + 4)) Then
                                                items(1) = New FileInfo(items(10).Trim(""""c).Substring(0, items(10).Trim(""""c).IndexOf(".exe", StringComparison.OrdinalIgnoreCase) + 4)).Directory.FullName

                                            ElseIf shortcut IsNot Nothing AndAlso Directory.Exists(shortcut.WorkingDirectory) Then
                                                items(1) = shortcut.WorkingDirectory

                                            ElseIf shortcut IsNot Nothing AndAlso File.Exists(shortcut.Path) Then
                                                items(1) = Path.GetDirectoryName(shortcut.Path)


                                            ElseIf Not Utils.IsGUID(sk_name) AndAlso GetAppDirectory(items(10)) <> "" Then
                                                items(1) = GetAppDirectory(items(10))

                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' Errors while locating the folder are shown, and the
                                        ' entry still continues with whatever items(1) holds.
                                        MsgBox(ex.ToString)
                                    End Try

                                    ' The check uses the name and location found so far, compared
                                    ' exactly and case-sensitively. The same program seen under
                                    ' both HKLM and HKCU is therefore listed once when both values
                                    ' agree.
                                    If Not isDuplicate(items(0), items(1)) Then

                                        'Size
                                        Dim size As Integer = Utils.GetDWORDValue(sub_key, "", "EstimatedSize", -2)
                                        ' A missing or non-positive EstimatedSize falls back to
                                        ' measuring the install folder, when that folder exists.
                                        items(2) = If(size > 0, Utils.GetFormatedKBfromSize(size, GetLengthResult.Mb), "")
                                        If items(2) = "" AndAlso Directory.Exists(items(1)) Then items(2) = Utils.GetFormatedKBfromDirectory(items(1))

                                        'Set Install date
                                        items(3) = Utils.GetSZValue(sub_key, "InstallDate", "")
                                        If (items(3) <> "") Then
                                            Try
                                                ' Only an eight-digit year-month-day value parses.
                                                ' On failure the raw registry text stays in
                                                ' items(3).
                                                items(3) = DateTime.ParseExact(items(3), "yyyyMMdd", System.Globalization.CultureInfo.InstalledUICulture).ToShortDateString()
                                            Catch ex As Exception
                                            End Try
                                        End If

                                        'Folder date info
                                        If items(3) = "" AndAlso Directory.Exists(items(1)) Then
                                            ' When no date is known, the install folder's last
                                            ' write date is used. After that, the uninstaller's
                                            ' folder date is tried below.
                                            Try
                                                Dim di As New DirectoryInfo(items(1))
                                                items(3) = di.LastWriteTime.Date.ToShortDateString()

                                            Catch ex As Exception
                                            End Try
                                        End If

                                        'Folder date info
                                        If items(3) = "" AndAlso items(10) <> "" Then
                                            ' Last date fallback: the folder holding the uninstall
                                            ' executable, taken only when the unquoted command is
                                            ' itself an existing file.
                                            If File.Exists(items(10).Trim(""""c)) Then
                                                Try
                                                    Dim fi As New FileInfo(items(10).Trim(""""c))
                                                    items(3) = fi.Directory.LastWriteTime.Date.ToShortDateString()

                                                Catch ex As Exception
                                                End Try
                                            End If
                                        End If

                                        'Other infos
                                        items(4) = Utils.GetSZValue(sub_key, "DisplayVersion", "")
                                        items(5) = Utils.GetSZValue(sub_key, "Publisher", "")
                                        items(6) = Utils.GetSZValue(sub_key, "HelpLink", "")
                                        items(7) = Utils.GetSZValue(sub_key, "HelpTelephone", "")
                                        items(8) = Utils.GetSZValue(sub_key, "URLUpdateInfo", "")
                                        items(9) = Utils.GetSZValue(sub_key, "URLInfoAbout", "")
                                        ' is64Program comes from the caller, so this reflects
                                        ' which key the entry was read from, not the binary
                                        ' itself.
                                        items(11) = If(is64Program, "x64", "x86")

                                        'Reg infos
                                        items(12) = uninstallKey.ToString()
                                        ' Root key path and subkey name together locate the
                                        ' registry entry this row came from.
                                        items(13) = sk_name

                                        'Get icon path & icon
                                        Try
                                            ' Icon sources are tried in order: DisplayIcon, the
                                            ' MSI product icon for GUID-named keys, the matching
                                            ' shortcut's icon or target, then the largest exe in
                                            ' the install folder.
                                            Dim DisplayIconPath As String = Utils.GetSZValue(sub_key, "DisplayIcon", "")

                                            If DisplayIconPath <> "" Then
                                                'Trim leading and/or trailing quotes from the string and split on comma because the display icon can be in this form:"C:\Program Files\Tagen\Toll2006\FreeTime.bmp,1"
                                                If DisplayIconPath.StartsWith("""") AndAlso DisplayIconPath.EndsWith("""") Then DisplayIconPath = DisplayIconPath.Trim(""""c)

                                                ' Drops any ",index" suffix. For "C:\App\app.exe",0
                                                ' the ends do not both hold quotes, so the split
                                                ' gives "C:\App\app.exe" and the trim gives
                                                ' C:\App\app.exe. The path is kept only if that file
                                                ' exists.
                                                Dim splitIconPath = DisplayIconPath.Split(","c)
                                                DisplayIconPath = splitIconPath(0).Trim(""""c)

                                                If File.Exists(DisplayIconPath) Then strIconPath = DisplayIconPath
                                            End If

                                            If strIconPath = "" AndAlso Utils.IsGUID(items(13)) Then strIconPath = GetClassIDIconPath(items(13))

                                            If shortcut IsNot Nothing Then
                                                If strIconPath = "" AndAlso shortcut.IconPath <> "" Then strIconPath = shortcut.IconPath

                                                If strIconPath = "" AndAlso shortcut.Path <> "" Then strIconPath = shortcut.Path

                                            End If

                                            ' GetExeIconPath throws if the folder cannot be
                                            ' listed; the handler below reports it.
                                            If strIconPath = "" AndAlso Directory.Exists(items(1)) Then strIconPath = GetExeIconPath(items(1))

                                        Catch ex As Exception
                                            MsgBox(ex.ToString)
                                        End Try


                                        If strIconPath <> "" Then
                                            Try
                                                ' The comparison is lowercased, so any casing of the
                                                ' Windows Installer cache folder matches. A comma
                                                ' can still be present here because only DisplayIcon
                                                ' values had it stripped; product icon and shortcut
                                                ' paths arrive as found.
                                                If strIconPath.ToLower.StartsWith("c:\windows\installer\") Then
                                                    If strIconPath.Contains(",") Then

                                                        Dim icoPath As String = strIconPath.Split(","c)(0).Trim(""""c)
                                                        If File.Exists(icoPath) Then

                                                            Dim i As String = strIconPath.Split(","c)(1)
                                                            ' A non-numeric index falls back to 0.
                                                            Dim icoIndex As Integer = If(IsNumeric(i), CInt(i), 0)
                                                            bmpFilefolderDefaultIcon = Utils.ExtractIconFromExe(icoPath, icoIndex, IconSize.LargeIcon)
                                                            bmpIcon = Utils.ExtractIconFromExe(icoPath, icoIndex, IconSize.SmallIcon)
                                                            strIconPath = icoPath
                                                        End If

                                                    Else
                                                        ' Cached .exe and .ico files are read directly.
                                                        If strIconPath.ToLower.EndsWith(".exe") OrElse strIconPath.ToLower.EndsWith(".ico") Then
                                                            bmpFilefolderDefaultIcon = Utils.ExtractFileFolderDefaultIcon(strIconPath, IconSize.LargeIcon)
                                                            bmpIcon = Utils.ExtractFileFolderDefaultIcon(strIconPath, IconSize.SmallIcon)

                                                        Else
                                                            ' Other cached files get a copy beside them with
                                                            ' ".ico" appended, so foo.bmp becomes foo.bmp.ico.
                                                            ' The copy is created once, reused on later scans,
                                                            ' and the icon is read from it.
                                                            Dim DirPath = New FileInfo(strIconPath).Directory.FullName
                                                            Dim newIconPath = Path.Combine(DirPath, Path.GetFileName(strIconPath) & ".ico")
                                                            If Not File.Exists(newIconPath) Then FileIO.FileSystem.CopyFile(strIconPath, newIconPath)
                                                            bmpFilefolderDefaultIcon = Utils.ExtractFileFolderDefaultIcon(newIconPath, IconSize.LargeIcon)
                                                            bmpIcon = Utils.ExtractFileFolderDefaultIcon(newIconPath, IconSize.SmallIcon)
                                                        End If
                                                    End If


                                                Else
                                                    ' Paths outside the cache may hold environment
                                                    ' variables, which are expanded before the file type
                                                    ' is checked.
                                                    strIconPath = Environment.ExpandEnvironmentVariables(strIconPath)
                                                    If strIconPath.ToLower.EndsWith("shell32.dll") Then
                                                        ' shell32.dll icons are left unset, so UpdateStatus
                                                        ' falls back to image 0.
                                                        bmpFilefolderDefaultIcon = Nothing
                                                        bmpIcon = Nothing

                                                    ElseIf strIconPath.ToLower.EndsWith(".dll") Then
                                                        bmpFilefolderDefaultIcon = Utils.ExtractIconFromExe(strIconPath, 0, IconSize.LargeIcon)
                                                        bmpIcon = Utils.ExtractIconFromExe(strIconPath, 0, CType(-1, IconSize))
                                                    Else
                                                        bmpFilefolderDefaultIcon = Utils.ExtractFileFolderDefaultIcon(strIconPath, IconSize.LargeIcon)
                                                        bmpIcon = Utils.ExtractFileFolderDefaultIcon(strIconPath, CType(-1, IconSize))
                                                    End If
                                                End If

                                                'Publisher
                                                If items(5) = "" Then items(5) = FileVersionInfo.GetVersionInfo(strIconPath).CompanyName
                                            Catch ex As Exception
                                                MsgBox(ex.ToString)
                                            End Try
                                        End If
                                        ' The row is stored before being shown, so later
                                        ' isDuplicate checks see it.
                                        ReturnedProgramsList.Add(items)

                                        UpdateStatus(lv, items, bmpIcon, bmpFilefolderDefaultIcon, imgList16, imgList32)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    sub_key.Close()
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs first on the worker thread and calls itself again through Invoke on the control's
    ''' thread, blocking the worker until the row is added.
    ''' </summary>
    Private Sub UpdateStatus(lv As ListViewEx, items As String(), icon As Icon, filefolderDefaultIcon As Icon, imgList16 As ImageList, imgList32 As ImageList)
        ' An ObjectDisposedException is swallowed so the worker keeps going. Other exceptions
        ' reach GetItem's outer handler and end that root's loop.
        Try
            If lv.InvokeRequired Then
                lv.Invoke(New UpdateStatusDelegate(AddressOf UpdateStatus), New Object() {lv, items, icon, filefolderDefaultIcon, imgList16, imgList32})

            Else
                Dim lvItem As ListViewItem = New ListViewItem(items)

                ' Both icons are added together so the two image lists keep matching positions,
                ' and the item points at the last one. Rows lacking either icon use image 0.
                If icon IsNot Nothing AndAlso filefolderDefaultIcon IsNot Nothing Then
                    imgList16.Images.Add(icon)
                    imgList32.Images.Add(filefolderDefaultIcon)
                    lvItem.ImageIndex = imgList32.Images.Count - 1
                Else
                    lvItem.ImageIndex = 0
                End If

                ' SetLvGroups finds or creates the group by name.
                SetLvGroups(items(11), lv, lvItem)
                lv.Items.Add(lvItem)
            End If

        Catch ex As ObjectDisposedException

        End Try
    End Sub

    ''' <summary>
    ''' Any architecture text other than "x86" goes to the x64 group. The group is created on first
    ''' use with Name equal to Header, which lets the string indexer below find it by name.
    ''' </summary>
    Private Sub SetLvGroups(arch As String, lv As ListViewEx, listViewItem As ListViewItem)
        Dim lvg As ListViewGroup
        Dim group_name As String = If(arch = "x86", "Programmes x32 bits", "Programmes x64 bits")

        'Add groups
        If Not lv.Groups.Cast(Of ListViewGroup)().Any(Function(f) f.Header = group_name) Then
            lvg = New ListViewGroup() With {.Header = group_name, .Name = group_name, .HeaderAlignment = HorizontalAlignment.Center}
            lv.Groups.Add(lvg)
        End If

        'Add item to group
        listViewItem.Group = lv.Groups(group_name)
    End Sub

    ''' <summary>
    ''' Compares against every stored row, so the cost grows with the list.
    ''' </summary>
    Private Function isDuplicate(DisplayName As String, InstallLocation As String) As Boolean
        Return ReturnedProgramsList.Any(Function(f) f(0) = DisplayName AndAlso f(1) = InstallLocation)
    End Function

    ''' <summary>
    ''' Derives an install folder from an uninstall command. It returns "" for MSI commands, for
    ''' text it cannot parse, and for results outside a drive-rooted, non-system folder. Any
    ''' exception, including an InStr position too large for a Byte, also yields "".
    ''' </summary>
    Private Function GetAppDirectory(strUninstaller As String) As String
        Try
            ' Everything is lowercased first, so the returned path is lowercase too.
            strUninstaller = strUninstaller.ToLower()

            If Not strUninstaller.Contains("msiexec") Then

                'Expanding path variables
                strUninstaller = Environment.ExpandEnvironmentVariables(strUninstaller)

                If strUninstaller <> "" Then

                    Dim strFullPath As String

                    If strUninstaller.Split(""""c).Length > 1 Then
                        strFullPath = strUninstaller.Split(""""c)(1)

                    Else
                        If strUninstaller.Contains("exe"" /") Then
                            ' InStr positions are 1-based while Substring indexes are 0-based,
                            ' which the offsets below account for.
                            Dim byPosition As Byte = InStr(strUninstaller, "exe"" /")

                            strFullPath = strUninstaller.Substring(1, byPosition + 3)

                        ElseIf strUninstaller.Contains("exe /") Then

                            ' For c:\app\setup.exe /u, InStr finds "exe /" at 14, and Substring(0,
                            ' 16) keeps c:\app\setup.exe.
                            Dim byPosition As Byte = InStr(strUninstaller, "exe /")

                            strFullPath = strUninstaller.Substring(0, byPosition + 2)

                        ElseIf strUninstaller.Contains("exe ") Then

                            ' Keeps the text after "exe ". Then, as in the example below, it
                            ' starts that text at the drive letter when ":\" appears.
                            Dim byPosition As Byte = InStr(strUninstaller, "exe ")

                            strFullPath = strUninstaller.Substring(byPosition + 3, strUninstaller.Length - byPosition - 3)


                            'c:\progra~1\tracem~1\traceMate\traceMate /u
                            If strFullPath.Contains(":\") Then
                                byPosition = InStr(strFullPath, ":\")
                                ' byPosition - 2 is the 0-based index of the drive letter before
                                ' ":\".
                                strFullPath = strFullPath.Substring(byPosition - 2)
                            End If

                        Else
                            strFullPath = strUninstaller
                        End If
                    End If

                    strFullPath = Path.GetDirectoryName(strFullPath)

                    ' ":\" at position 2 requires a drive-letter root. "\windows" or "\program
                    ' files\common files" right after the drive rejects shared system folders.
                    If InStr(strFullPath, "\windows") <> 3 AndAlso InStr(strFullPath, "\program files\common files") <> 3 AndAlso InStr(strFullPath, ":\") = 2 Then
                        Return strFullPath
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

#Region "Shortcuts info"

    Private Sub GetStartMenuShortcut()
        ' Covers the current user's Start Menu and the whole ProgramData tree, which includes the
        ' common Start Menu.
        GetEachDirFiles(m_startMenuFolder, "*.lnk")
        GetEachDirFiles(m_programDataFolder, "*.lnk")
    End Sub

    ''' <summary>
    ''' Recurses depth-first. An exception such as denied access silently abandons the rest of that
    ''' directory, while files already added stay in the list.
    ''' </summary>
    Private Sub GetEachDirFiles(DirPath As String, Pattern As String)
        Try
            For Each file In Directory.GetFiles(DirPath, Pattern)
                m_startMenuShortcuts.Add(file)
            Next

            For Each folder_path In Directory.GetDirectories(DirPath)
                ' The condition only skips a folder that is hidden, a reparse point and a system
                ' folder all at once; every other folder is descended into.
                If Not ((New DirectoryInfo(folder_path).Attributes).HasFlag(FileAttributes.Hidden) AndAlso (New DirectoryInfo(folder_path).Attributes).HasFlag(FileAttributes.ReparsePoint)) OrElse Not (New DirectoryInfo(folder_path).Attributes).HasFlag(FileAttributes.System) Then
                    GetEachDirFiles(folder_path, Pattern)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first collected shortcut whose lowercase file name, without extension, appears
    ''' inside the display name, skipping names containing "install". For display name "Foo Editor
    ''' 2", Foo Editor.lnk matches, and collection order decides between several matches.
    ''' </summary>
    Private Function GetShortcutByDisplayName(DisplayName As String) As String
        If DisplayName <> "" Then
            Try
                For Each Shortcut As String In m_startMenuShortcuts
                    Try
                        Dim lnkFileName As String = Path.GetFileNameWithoutExtension(Shortcut).ToLower()
                        DisplayName = DisplayName.ToLower()

                        If Not lnkFileName.Contains("install") AndAlso DisplayName.Contains(lnkFileName) Then
                            Return Shortcut
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        End If

        Return ""
    End Function

#Region "Icon path"

    ''' <summary>
    ''' Looks through five MSI product roots for a ProductIcon whose path contains the given key
    ''' name, ignoring case, and returns the first hit. All opened roots are closed in Finally
    ''' whatever happens.
    ''' </summary>
    Private Function GetClassIDIconPath(classID As String) As String
        Dim productsKeys As RegistryKey() = New RegistryKey() {Registry.ClassesRoot.OpenSubKey("Installer\Products"), Registry.LocalMachine.OpenSubKey("Software\Microsoft\Installer\Products"), Registry.CurrentUser.OpenSubKey("Software\Microsoft\Installer\Products"), Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\Installer\Products"), Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\Installer\Products")}
        Dim icoPath As String

        Try
            ' The bound 4 matches the five keys in productsKeys. Any failure, such as an
            ' unopenable product subkey, ends the search and returns "".
            For i As Byte = 0 To 4
                If productsKeys(i) IsNot Nothing AndAlso productsKeys(i).GetSubKeyNames().Length > 0 Then
                    For Each strID In productsKeys(i).GetSubKeyNames()
                        Using product As RegistryKey = productsKeys(i).OpenSubKey(strID)
                            icoPath = product.GetValue("ProductIcon", "")
                        End Using

                        If icoPath <> "" AndAlso icoPath.ToLower.Contains(classID.ToLower) Then Return icoPath
                    Next
                End If
            Next
        Catch ex As Exception

        Finally
            For Each key In productsKeys
                key?.Close()
            Next
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Searches only the folder's top level and picks the largest .exe. Files whose size cannot be
    ''' read score 0 and are excluded.
    ''' </summary>
    Private Function GetExeIconPath(IconPath As String) As String

        Dim exes As IEnumerable(Of String) = Directory.EnumerateFiles(IconPath, "*.exe")
        ' The sequence is lazy, so Count and First each enumerate the folder and read file lengths
        ' again.
        Dim exeBiggest As IEnumerable(Of FileInfo) = exes.Select(Function(fi) New With {.fi = fi, .len = getLength(New FileInfo(fi))}).Where(Function(e) e.len > 0).OrderByDescending(Function(e) e.len).Select(Function(e) New FileInfo(e.fi))

        If exeBiggest.Count() <> 0 Then
            Return exeBiggest.First().FullName
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returning 0 instead of throwing lets the filter in GetExeIconPath drop unreadable files.
    ''' </summary>
    Private Function getLength(ByVal fi As FileInfo) As Long
        Try
            Return fi.Length
        Catch ex As Exception
            Return 0
        End Try

    End Function

#End Region
#End Region

End Class
