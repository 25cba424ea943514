' Builds a queue of full file paths from a drive, folder and file browser, then converts the
' queued files one after another into a chosen output folder. Choosing a drive in Drive1 moves
' Dir1, and a change in Dir1 moves File1, so queued paths come from File1's current folder. For
' each file, the batch loop fills the shared f1's two text boxes, runs f1.ConvertObj on the shared
' myThread and pumps events until that thread stops.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class Form3
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Command3 is wired here rather than through a Handles clause.
		AddHandler Command3.Click, AddressOf Command3_Click
	End Sub
	
	Private Sub command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles command1.Click
		' Queued entries are full paths built from the folder shown in File1; with no file
		' selected there is nothing to queue.
		If File1.SelectedIndex < 0 Then Exit Sub
		List1.Items.Add(File1.Path & "\" & File1.SelectedItem)
		' Moving File1's selection to the next file lets repeated clicks queue consecutive files.
		' On the last file the index stays put: with 3 files, index 2 stays 2.
		Dim FileIndex
		FileIndex = File1.SelectedIndex
		If FileIndex < (File1.Items.Count - 1) Then
			FileIndex = FileIndex + 1
		End If
		File1.SelectedIndex = FileIndex
		List1.SelectedIndex = List1.Items.Count - 1
	End Sub
	Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
		If List1.SelectedIndex > -1 Then
			List1.Items.Remove(List1.SelectedItem)
		End If
		' Selects the last entry. On an empty list this gives -1, so nothing is selected.
		List1.SelectedIndex = List1.Items.Count - 1
	End Sub
	
	Private Sub Command4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command4.Click
		Dim I
		For I = 0 To File1.Items.Count - 1
			List1.Items.Add(File1.Path & "\" & File1.Items.Item(I))
		Next 
	End Sub
	Private Sub Command5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command5.Click
		List1.Items.Clear()
	End Sub
	
	''' <summary>
	''' Converts each queued file, in order, into the folder shown in Dir2 as name.Obj, as
	''' Form1.command1_Click converts one. Stop All ends the batch.
	''' </summary>
	Private Sub Command3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim I
		Me.Hide()
		f2.Show()
		For I = 0 To List1.Items.Count - 1
			If stopallprocess Then Exit For
			f1.Text1.Text = List1.Items.Item(I)
			f1.Text2.Text = Dir2.Path & "\" & f1.KillFileExt(f1.Killdir(List1.Items.Item(I))) & ".Obj"
			myThread = New Threading.Thread(AddressOf f1.ConvertObj)
			myThread.Start()
			' DoEvents keeps the forms responsive while the conversion runs, and only one
			' conversion runs at a time. This loop checks stopallprocess only before starting the
			' next file.
			Do While myThread.ThreadState <> System.Threading.ThreadState.Stopped
				Application.DoEvents()
			Loop
		Next
		' Resetting the flag lets a later batch run.
		stopallprocess = False
		f2.Hide()
		Me.Show()
	End Sub

	Private Sub Command6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command6.Click
		f3.Hide()
		f1.Show()
	End Sub
	Private Sub Drive1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Drive1.SelectedIndexChanged
		On Error GoTo UnreadableDrive
		Dir1.Path = Drive1.Drive
		Exit Sub
UnreadableDrive:
		Drive1.Drive = "C:"
	End Sub
	Private Sub Drive2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Drive2.SelectedIndexChanged
		On Error GoTo UnreadableDrive
		Dir2.Path = Drive2.Drive
		Exit Sub
UnreadableDrive:
		Drive2.Drive = "C:"
	End Sub

	Private Sub Dir1_Change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dir1.Change
		File1.Path = Dir1.Path
	End Sub
	Private Sub File1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles File1.DoubleClick
		If File1.SelectedIndex < 0 Then Exit Sub
		List1.Items.Add(File1.Path & "\" & File1.SelectedItem)
	End Sub
	
	Private Sub List1_Doubleclick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles List1.DoubleClick
		List1.Items.Remove(List1.SelectedItem)
	End Sub
	Private Sub Form3_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Cancelling the close and hiding instead keeps the shared f3 instance alive so it can be
		' shown again.
		e.Cancel = 1
		Me.Hide()
	End Sub
End Class
