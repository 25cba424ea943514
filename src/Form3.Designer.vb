Partial Public Class Form3
	Inherits System.Windows.Forms.Form
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents command1 As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Command2 As System.Windows.Forms.Button
	Friend WithEvents Dir1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Friend WithEvents Command4 As System.Windows.Forms.Button
	Friend WithEvents Command3 As System.Windows.Forms.Button
	Friend WithEvents Dir2 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
	Friend WithEvents Command5 As System.Windows.Forms.Button
	Friend WithEvents Command6 As System.Windows.Forms.Button
	Friend WithEvents File1 As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
	Friend WithEvents List1 As System.Windows.Forms.ListBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Drive1 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	Friend WithEvents Drive2 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.File1 = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
		Me.Drive1 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
		Me.Dir2 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
		Me.Drive2 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
		Me.List1 = New System.Windows.Forms.ListBox
		Me.Dir1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
		Me.Command6 = New System.Windows.Forms.Button
		Me.Command5 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command3 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.command1 = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'File1
		'
		Me.File1.Location = New System.Drawing.Point(8, 224)
		Me.File1.Name = "File1"
		Me.File1.Pattern = "*.ldr;*.dat"
		Me.File1.Size = New System.Drawing.Size(400, 82)
		Me.File1.TabIndex = 0
		'
		'Drive1
		'
		Me.Drive1.Location = New System.Drawing.Point(8, 24)
		Me.Drive1.Name = "Drive1"
		Me.Drive1.Size = New System.Drawing.Size(192, 21)
		Me.Drive1.TabIndex = 1
		'
		'Dir2
		'
		Me.Dir2.IntegralHeight = False
		Me.Dir2.Location = New System.Drawing.Point(216, 48)
		Me.Dir2.Name = "Dir2"
		Me.Dir2.Size = New System.Drawing.Size(192, 168)
		Me.Dir2.TabIndex = 2
		'
		'Drive2
		'
		Me.Drive2.Location = New System.Drawing.Point(216, 24)
		Me.Drive2.Name = "Drive2"
		Me.Drive2.Size = New System.Drawing.Size(192, 21)
		Me.Drive2.TabIndex = 3
		'
		'List1
		'
		Me.List1.Location = New System.Drawing.Point(8, 344)
		Me.List1.Name = "List1"
		Me.List1.Size = New System.Drawing.Size(400, 69)
		Me.List1.TabIndex = 4
		'
		'Dir1
		'
		Me.Dir1.IntegralHeight = False
		Me.Dir1.Location = New System.Drawing.Point(8, 48)
		Me.Dir1.Name = "Dir1"
		Me.Dir1.Size = New System.Drawing.Size(192, 168)
		Me.Dir1.TabIndex = 5
		'
		'Command6
		'
		Me.Command6.Location = New System.Drawing.Point(264, 424)
		Me.Command6.Name = "Command6"
		Me.Command6.Size = New System.Drawing.Size(120, 24)
		Me.Command6.TabIndex = 23
		Me.Command6.Text = "Cancel"
		'
		'Command5
		'
		Me.Command5.Location = New System.Drawing.Point(328, 312)
		Me.Command5.Name = "Command5"
		Me.Command5.Size = New System.Drawing.Size(80, 24)
		Me.Command5.TabIndex = 22
		Me.Command5.Text = "Remove All"
		'
		'Command4
		'
		Me.Command4.Location = New System.Drawing.Point(232, 312)
		Me.Command4.Name = "Command4"
		Me.Command4.Size = New System.Drawing.Size(80, 24)
		Me.Command4.TabIndex = 21
		Me.Command4.Text = "Add All"
		'
		'Command3
		'
		Me.Command3.Location = New System.Drawing.Point(32, 424)
		Me.Command3.Name = "Command3"
		Me.Command3.Size = New System.Drawing.Size(120, 24)
		Me.Command3.TabIndex = 20
		Me.Command3.Text = "Convert"
		'
		'Command2
		'
		Me.Command2.Location = New System.Drawing.Point(104, 312)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(80, 24)
		Me.Command2.TabIndex = 19
		Me.Command2.Text = "Remove"
		'
		'command1
		'
		Me.command1.Location = New System.Drawing.Point(8, 312)
		Me.command1.Name = "command1"
		Me.command1.Size = New System.Drawing.Size(80, 24)
		Me.command1.TabIndex = 18
		Me.command1.Text = "Add"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(192, 16)
		Me.Label1.TabIndex = 24
		Me.Label1.Text = "Select Directory:"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(216, 8)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(192, 16)
		Me.Label2.TabIndex = 25
		Me.Label2.Text = "Output Directory:"
		'
		'Form3
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(416, 453)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.Label1, Me.Command6, Me.Command5, Me.Command4, Me.Command3, Me.Command2, Me.command1, Me.Dir1, Me.List1, Me.Drive2, Me.Dir2, Me.Drive1, Me.File1})
		Me.Name = "Form3"
		Me.Text = "Batch Conversion"
		Me.ResumeLayout(False)

	End Sub
End Class
