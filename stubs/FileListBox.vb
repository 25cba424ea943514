' Stand-in for the VB6 compatibility library's FileListBox, which Mono lacks: the names of the
' files in one folder that match a pattern, written from Form3's calls.
Imports System.IO
Imports System.Windows.Forms

Public Class FileListBox
    Inherits ListBox

    Private currentPath As String = ""
    Private currentPattern As String = "*.*"

    ''' <summary>
    ''' The folder whose files are listed.
    ''' </summary>
    Public Property Path As String
        Get
            Return currentPath
        End Get
        Set(value As String)
            currentPath = value
            RefreshFiles()
        End Set
    End Property

    ''' <summary>
    ''' Wildcards split by ";", such as "*.ldr;*.dat", matched without regard to case.
    ''' </summary>
    Public Property Pattern As String
        Get
            Return currentPattern
        End Get
        Set(value As String)
            currentPattern = value
            RefreshFiles()
        End Set
    End Property

    Private Sub RefreshFiles()
        Items.Clear()
        If Not Directory.Exists(currentPath) Then Exit Sub
        Dim names As New List(Of String)
        For Each file In Directory.GetFiles(currentPath)
            Dim name = IO.Path.GetFileName(file)
            For Each wildcard In currentPattern.Split(";"c)
                If LCase(name) Like LCase(Trim(wildcard)) Then
                    names.Add(name)
                    Exit For
                End If
            Next
        Next
        names.Sort(StringComparer.OrdinalIgnoreCase)
        Items.AddRange(names.ToArray())
    End Sub
End Class
