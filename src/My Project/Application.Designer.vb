Namespace My

    ' The Visual Basic application framework starts the program with FrmMain as its main form;
    ' closing it ends the program.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.InstalledProgramsProject.FrmMain
        End Sub

    End Class

End Namespace
