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
		If InvokeRequired Then
			Invoke(New MethodInvoker(AddressOf MyBase.Refresh))
		Else
			MyBase.Refresh()
		End If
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
			If InvokeRequired Then
				Invoke(New Action(Of String)(AddressOf SetText), Value)
			Else
				MyBase.Text = Value
			End If
		End Set
	End Property

	Private Sub SetText(ByVal Value As String)
		MyBase.Text = Value
	End Sub

	Public Overrides Sub Refresh()
		If InvokeRequired Then
			Invoke(New MethodInvoker(AddressOf MyBase.Refresh))
		Else
			MyBase.Refresh()
		End If
	End Sub
End Class
