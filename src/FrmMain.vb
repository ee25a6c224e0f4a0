''' <summary>
''' Main window that starts a scan of installed programs and reports when it ends. Clicking the
''' analyze button disables it and hands the list view and both image lists to a Programs scan. When
''' the scan raises its termination event, ButtonStatus re-enables the button, switching to the
''' button's thread if needed, and a message shows how many entries were collected. The combo box
''' sets the list view's display mode from its selected index.
''' </summary>
Public Class FrmMain

    Private m_Programs As Programs
    Private Delegate Sub UpdateButtonDelegate(ByVal state As Boolean)
    

    Public Sub New()
        
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        LvPrograms.MultiSelect = False
        m_Programs = New Programs()
        ' Attached before any scan can start, so the button is always re-enabled when a scan ends.
        AddHandler m_Programs.ScanTerminatedEventHandler, AddressOf ScanTerminated
        ImageList16.Images.Add (My.Resources.Resources.setup16) 
        ImageList32.Images.Add (My.Resources.Resources.setup32) 
        ' Index 1 maps to View.Details through the handler below.
        CbxView.SelectedIndex = 1
        
    End Sub

    Private Sub BtnAnalyze_Click (sender As System.Object, e As System.EventArgs) Handles BtnAnalyze.Click
        ' Stays disabled until ScanTerminated, which prevents a second scan from overlapping.
        BtnAnalyze.Enabled = False
        m_Programs.StartScan(Me.LvPrograms, Me.ImageList16, Me.ImageList32)
    End Sub

    Private Sub ScanTerminated (sender As Object, e As ScanEventArgs)
        ButtonStatus (True)
        MessageBox.Show (e.ProgList.Count.ToString () & " programmes installés.", "Scan terminé", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub ButtonStatus (ByVal state As Boolean)
        If BtnAnalyze.InvokeRequired Then
            ' Calls this same method again on the button's thread, where the Else branch runs.
            BtnAnalyze.Invoke (New UpdateButtonDelegate (AddressOf ButtonStatus), state)
        Else
            BtnAnalyze.Enabled = state
        End If
    End Sub

    Private Sub CbxView_SelectedIndexChanged (sender As Object, e As EventArgs) Handles CbxView.SelectedIndexChanged
        ' The order of the combo items must follow the View enum values, for example 0 for
        ' LargeIcon and 3 for List.
        LvPrograms.View = CType(CbxView.SelectedIndex, View)
    End Sub

End Class

Public Class ScanEventArgs 
    Inherits EventArgs
    
    Public ReadOnly Property ProgList () As List (Of String())

    Public Sub New (ByVal pgList As List (Of String()))
        _ProgList = pgList
    End Sub 
End Class
