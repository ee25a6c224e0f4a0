Imports System.Globalization
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes Uninstall entries into Mono's file-backed registry, HKLM in a temporary folder, and
''' scans them on a FrmMain as the program does. Dispose removes what the test wrote.
''' </summary>
Public MustInherit Class ScanTest
    Implements IDisposable

    Protected Const UninstallKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
    Protected Const Uninstall6432Key As String = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"
    Private Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "ipp-tests-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Temp As String = Path.Combine(Root, Guid.NewGuid().ToString("N"))
    Protected ReadOnly Form As New FrmMain()
    Private ReadOnly m_written As New List(Of Tuple(Of RegistryKey, String))

    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        ' The scan thread formats sizes and dates in this culture.
        CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("fr-FR")
    End Sub

    Protected Sub New()
        Form.Show()
    End Sub

    Protected Sub AddEntry(root As RegistryKey, parent As String, name As String, ParamArray values As Object())
        Using key As RegistryKey = root.CreateSubKey(parent & "\" & name)
            For i As Integer = 0 To values.Length - 1 Step 2
                key.SetValue(values(i), values(i + 1))
            Next
        End Using
        m_written.Add(Tuple.Create(root, parent & "\" & name))
    End Sub

    ''' <summary>A new folder under the test's temporary one, holding a file of the given size.</summary>
    Protected Function NewFolder(name As String, Optional fileName As String = "data.bin", Optional fileLength As Integer = 0) As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Temp, name)).FullName
        File.WriteAllBytes(Path.Combine(folder, fileName), New Byte(fileLength - 1) {})
        Return folder
    End Function

    ''' <summary>Runs Programs.StartScan on the form's list as the button does, until the scan ends.</summary>
    Protected Function Scan() As ScanEventArgs
        Dim programs As New Programs()
        Dim result As ScanEventArgs = Nothing
        AddHandler programs.ScanTerminatedEventHandler, Sub(sender, e) result = e
        programs.StartScan(Form.LvPrograms, Form.ImageList16, Form.ImageList32)
        PumpUntil(Function() result IsNot Nothing)
        Return result
    End Function

    Protected Shared Sub PumpUntil(condition As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            Assert.True(watch.Elapsed.TotalSeconds < 60, "timed out")
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>The row of the program of that display name, as its 14 column texts.</summary>
    Protected Function Row(displayName As String) As String()
        Dim item As ListViewItem = Form.LvPrograms.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = displayName)
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
    End Function

    Protected Function Names() As String()
        Return Form.LvPrograms.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(n) n).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each written In m_written
            written.Item1.DeleteSubKeyTree(written.Item2, False)
        Next
        Form.Dispose()
        If Directory.Exists(Temp) Then Directory.Delete(Temp, True)
    End Sub

End Class
