Partial Public Class Form2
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
	Friend WithEvents Label1 As ProgressLabel
	Friend WithEvents Label2 As ProgressLabel
	Friend WithEvents Label6 As ProgressLabel
	Friend WithEvents Label7 As ProgressLabel
	Friend WithEvents Command1 As System.Windows.Forms.Button
	Friend WithEvents Command2 As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New ProgressLabel
		Me.Label2 = New ProgressLabel
		Me.Label6 = New ProgressLabel
		Me.Label7 = New ProgressLabel
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(400, 48)
		Me.Label1.TabIndex = 0
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(8, 64)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(128, 16)
		Me.Label2.TabIndex = 1
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(144, 64)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(128, 16)
		Me.Label6.TabIndex = 2
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(280, 64)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(128, 16)
		Me.Label7.TabIndex = 3
		'
		'Command1
		'
		Me.Command1.Location = New System.Drawing.Point(80, 96)
		Me.Command1.Name = "Command1"
		Me.Command1.Size = New System.Drawing.Size(120, 24)
		Me.Command1.TabIndex = 4
		Me.Command1.Text = "Stop"
		'
		'Command2
		'
		Me.Command2.Location = New System.Drawing.Point(216, 96)
		Me.Command2.Name = "Command2"
		Me.Command2.Size = New System.Drawing.Size(120, 24)
		Me.Command2.TabIndex = 5
		Me.Command2.Text = "Stop All"
		'
		'Form2
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(416, 128)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Command2, Me.Command1, Me.Label7, Me.Label6, Me.Label2, Me.Label1})
		Me.Name = "Form2"
		Me.Text = "Converting"
		Me.ResumeLayout(False)

	End Sub
End Class
