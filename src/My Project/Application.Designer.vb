Namespace My

    ' The Visual Basic application framework starts the program with FrmMain as its main form;
    ' closing it ends the program. The list's groups and theme need visual styles.
    Partial Friend Class MyApplication

        Public Sub New()
            Me.EnableVisualStyles = True
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.InstalledProgramsProject.FrmMain
        End Sub

    End Class

End Namespace
