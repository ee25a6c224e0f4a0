Imports System.IO
Imports System.Text

''' <summary>
''' Reads a .lnk file, in the Shell Link binary format. What the link doesn't hold reads "".
''' </summary>
Public Class ShellShortcut

    Private Const HasLinkTargetIDList As Integer = &H1
    Private Const HasLinkInfo As Integer = &H2
    Private Const HasName As Integer = &H4
    Private Const HasRelativePath As Integer = &H8
    Private Const HasWorkingDir As Integer = &H10
    Private Const HasArguments As Integer = &H20
    Private Const HasIconLocation As Integer = &H40
    Private Const IsUnicode As Integer = &H80

    ''' <summary>The target: LinkInfo's local base path followed by its common path suffix.</summary>
    Public ReadOnly Property Path As String = ""
    Public ReadOnly Property WorkingDirectory As String = ""
    Public ReadOnly Property IconPath As String = ""

    Public Sub New(linkPath As String)
        Dim data As Byte() = File.ReadAllBytes(linkPath)
        Dim flags As Integer = BitConverter.ToInt32(data, 20)
        ' The header is 76 bytes long.
        Dim pos As Integer = 76

        If (flags And HasLinkTargetIDList) <> 0 Then pos += 2 + BitConverter.ToUInt16(data, pos)

        If (flags And HasLinkInfo) <> 0 Then
            ' Offsets from the LinkInfo's start; the Unicode twins follow in a header of 0x24 bytes
            ' or more.
            If BitConverter.ToInt32(data, pos + 4) >= &H24 Then
                _Path = ReadCString(data, pos, 28, True) & ReadCString(data, pos, 32, True)
            Else
                _Path = ReadCString(data, pos, 16, False) & ReadCString(data, pos, 24, False)
            End If
            pos += BitConverter.ToInt32(data, pos)
        End If

        ' The strings follow in this order, each led by its count of characters.
        Dim unicode As Boolean = (flags And IsUnicode) <> 0
        For Each part In {HasName, HasRelativePath, HasWorkingDir, HasArguments, HasIconLocation}
            If (flags And part) <> 0 Then
                Dim length As Integer = BitConverter.ToUInt16(data, pos) * If(unicode, 2, 1)
                Dim text As String = If(unicode, Encoding.Unicode, Encoding.Default).GetString(data, pos + 2, length)
                pos += 2 + length
                If part = HasWorkingDir Then _WorkingDirectory = text
                If part = HasIconLocation Then _IconPath = text
            End If
        Next
    End Sub

    ''' <summary>
    ''' The NUL-terminated string at the offset stored at offsetField of the LinkInfo at start; ""
    ''' for an offset of 0.
    ''' </summary>
    Private Shared Function ReadCString(data As Byte(), start As Integer, offsetField As Integer, unicode As Boolean) As String
        Dim offset As Integer = BitConverter.ToInt32(data, start + offsetField)
        If offset = 0 Then Return ""
        Dim first As Integer = start + offset
        Dim last As Integer = first
        If unicode Then
            Do While data(last) <> 0 OrElse data(last + 1) <> 0
                last += 2
            Loop
            Return Encoding.Unicode.GetString(data, first, last - first)
        End If
        Do While data(last) <> 0
            last += 1
        Loop
        Return Encoding.Default.GetString(data, first, last - first)
    End Function

End Class
