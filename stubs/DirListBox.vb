' Stand-in for the VB6 compatibility library's DirListBox, which Mono lacks: the subfolders of
' one folder, with an entry that goes up to its parent, written from Form3's calls.
Imports System.IO
Imports System.Windows.Forms

Public Class DirListBox
    Inherits ListBox

    Private Const UpEntry As String = ".."
    Private currentPath As String = ""

    ''' <summary>
    ''' Raised when Path changes.
    ''' </summary>
    Public Event Change As EventHandler

    ''' <summary>
    ''' The folder shown; "" shows the current folder. A folder that does not exist or cannot be
    ''' read raises an error and leaves the list as it was.
    ''' </summary>
    Public Property Path As String
        Get
            Return currentPath
        End Get
        Set(value As String)
            If value = "" Then value = Environment.CurrentDirectory
            Dim folder As New DirectoryInfo(value)
            Dim subfolders = folder.GetDirectories()
            Array.Sort(subfolders, Function(a, b) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))
            Items.Clear()
            If folder.Parent IsNot Nothing Then Items.Add(UpEntry)
            For Each subfolder In subfolders
                Items.Add(subfolder.Name)
            Next
            currentPath = folder.FullName
            ' As on Windows, only a root keeps its trailing separator.
            If folder.Parent IsNot Nothing Then currentPath = currentPath.TrimEnd(IO.Path.DirectorySeparatorChar)
            RaiseEvent Change(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Double-clicking an entry opens that folder.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        If SelectedItem IsNot Nothing Then
            If CStr(SelectedItem) = UpEntry Then
                Path = Directory.GetParent(currentPath).FullName
            Else
                Path = IO.Path.Combine(currentPath, CStr(SelectedItem))
            End If
        End If
        MyBase.OnDoubleClick(e)
    End Sub
End Class
