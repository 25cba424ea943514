Option Strict Off
Option Explicit On
Partial Public Class Form2
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' Stop ends the running conversion: ParentPart and SubPart check stopprocess once per line.
	''' </summary>
	Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
		stopprocess = True
	End Sub

	''' <summary>
	''' Stop All also ends a batch, which checks stopallprocess between files.
	''' </summary>
	Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
		stopprocess = True
		stopallprocess = True
	End Sub

	''' <summary>
	''' ConvertObj runs on myThread and refreshes this window from there; the window's own thread
	''' paints it, since two threads painting at once crash Mono's drawing library.
	''' </summary>
	Public Overrides Sub Refresh()
		ProgressLabel.OnOwnThread(Me, AddressOf MyBase.Refresh)
	End Sub

	Private Sub Form2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Hiding instead of closing keeps the shared f2 instance alive so it can be shown again.
		e.Cancel = 1
		Me.Hide()
	End Sub
End Class

''' <summary>
''' A label that myThread can write and refresh: both are done on the label's own thread.
''' </summary>
Public Class ProgressLabel
	Inherits System.Windows.Forms.Label

	Public Overrides Property Text() As String
		Get
			Return MyBase.Text
		End Get
		Set(ByVal Value As String)
			OnOwnThread(Me, Sub() SetText(Value))
		End Set
	End Property

	Private Sub SetText(ByVal Value As String)
		MyBase.Text = Value
	End Sub

	Public Overrides Sub Refresh()
		OnOwnThread(Me, AddressOf MyBase.Refresh)
	End Sub

	''' <summary>
	''' Runs the work on the thread that owns the control, waiting for it.
	''' </summary>
	Friend Shared Sub OnOwnThread(ByVal Owner As System.Windows.Forms.Control, ByVal Work As MethodInvoker)
		If Owner.InvokeRequired Then
			Owner.Invoke(Work)
		Else
			Work()
		End If
	End Sub
End Class
