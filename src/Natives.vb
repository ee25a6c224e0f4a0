Imports System.Runtime.InteropServices

''' <summary>
''' The Windows entries that the list and the icon functions of Utils call.
''' </summary>
Module Natives

    Public Const SHGFI_ICON As UInteger = &H100
    Public Const SHGFI_LARGEICON As UInteger = &H0
    Public Const SHGFI_SMALLICON As UInteger = &H1

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Public Function SetWindowTheme(hWnd As IntPtr, pszSubAppName As String, pszSubIdList As String) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Public Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Public Function ExtractIconEx(lpszFile As String, nIconIndex As Integer, phiconLarge As IntPtr(), phiconSmall As IntPtr(), nIcons As UInteger) As UInteger
    End Function

    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Public Function SHGetFileInfo(pszPath As String, dwFileAttributes As UInteger, ByRef psfi As SHFILEINFO, cbFileInfo As UInteger, uFlags As UInteger) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Function DestroyIcon(hIcon As IntPtr) As Boolean
    End Function

End Module
