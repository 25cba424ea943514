' Stand-in for the VB6 compatibility library's DriveListBox, which Mono lacks: a drop-down list
' of the machine's drives (under Mono, its mount points), written from Form3's calls.
Imports System.Windows.Forms

Public Class DriveListBox
    Inherits ComboBox

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDownList
        Items.AddRange(Environment.GetLogicalDrives())
        ' Starts on the drive that holds the current folder: the longest one it begins with.
        Dim current As String = Environment.CurrentDirectory & IO.Path.DirectorySeparatorChar
        For Each name As String In Items
            If current.StartsWith(name.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar) _
                AndAlso (Drive Is Nothing OrElse name.Length > Drive.Length) Then Drive = name
        Next
    End Sub

    Private selectionChanged As Boolean

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        selectionChanged = True
        MyBase.OnSelectedIndexChanged(e)
    End Sub

    ''' <summary>
    ''' Choosing the drive that is already selected raises SelectedIndexChanged too, so that a
    ''' machine with one drive can still go to its root.
    ''' </summary>
    Protected Overrides Sub OnSelectionChangeCommitted(e As EventArgs)
        MyBase.OnSelectionChangeCommitted(e)
        If Not selectionChanged Then MyBase.OnSelectedIndexChanged(e)
        selectionChanged = False
    End Sub

    ''' <summary>
    ''' The selected drive. A name that is not listed leaves the selection as it is.
    ''' </summary>
    Public Property Drive As String
        Get
            Return CStr(SelectedItem)
        End Get
        Set(value As String)
            If Items.Contains(value) Then SelectedItem = value
        End Set
    End Property
End Class
