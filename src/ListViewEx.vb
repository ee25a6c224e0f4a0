''' <summary>
''' ListView that cuts flicker by requesting managed double buffering. On its first WM_PAINT, when
''' the handle exists, it applies the explorer theme and the native double-buffer style once. It
''' also drops WM_ERASEBKGND notifications.
''' </summary>
Public Class ListViewEx
    Inherits ListView

    Private m_isThemeSet As Boolean = False
    Const LVM_FIRST As Int32 = &H1000 
    ''' <summary>
    ''' 0x1000 + 54 = 0x1036.
    ''' </summary>
    Const LVM_SETEXTENDEDLISTVIEWSTYLE As Int32 = (LVM_FIRST + 54) 
    Const LVS_EX_DOUBLEBUFFER As Int32 = &H10000
    Const WM_PAINT As Int32 = 15

    Public Sub New() 
        SetStyle (ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        ' Without this, OnNotifyMessage below is never called.
        SetStyle (ControlStyles.EnableNotifyMessage, True) 
    End Sub 
    
    Protected Overrides Sub WndProc (ByRef m As Message) 
        Select Case m.Msg 
            Case WM_PAINT 
                If Not m_isThemeSet Then 
                    SetWindowTheme() 
                    m_isThemeSet = True 
                End If 
        End Select 
        MyBase.WndProc (m) 
    End Sub
    
    Private Sub SetWindowTheme()
        Natives.SetWindowTheme (Me.Handle, "explorer", Nothing) 
        ' The same value is passed as mask and style, so only the double-buffer bit is changed.
        Natives.SendMessage (Me.Handle, LVM_SETEXTENDEDLISTVIEWSTYLE, New IntPtr(LVS_EX_DOUBLEBUFFER), New IntPtr(LVS_EX_DOUBLEBUFFER))
    End Sub
    
    Protected Overrides Sub OnNotifyMessage (ByVal m As System.Windows.Forms.Message)
        If Not m.Msg = &H14 Then
            MyBase.OnNotifyMessage (m)
        End If 
    End Sub
End Class
