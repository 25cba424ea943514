' Holds one shared instance of each form plus state used across them, and main runs f1 as the
' application's main form. Form3's batch loop uses myThread for the running conversion, and it
' reads and resets stopallprocess.
Option Strict Off
Option Explicit On
Module Module1
	Public f1 As New Form1
	Public f2 As New Form2
	Public f3 As New Form3
	Public myThread As System.Threading.Thread
	Public stopprocess, stopallprocess As Boolean
	<STAThread()> Sub main()
		Application.Run(f1)
	End Sub
	Public LineData(25)
	Public Prefile, PrevColor() As Object
	Public CurrentFile, LineNumber, FaceNumber As Object
	Public Tran(25)
	Public Filepath As String
	Public ValXWrite1, ValYWrite1, ValZWrite1 As Object
	Public ValXWrite2, ValYWrite2, ValZWrite2 As Object
	Public ValXWrite3, ValYWrite3, ValZWrite3 As Object
	Public ValXWrite4, ValYWrite4, ValZWrite4 As Object
	Public Processing As Boolean
	Public LayerVar As String
	Public StepNumber, PartScalePrev(1), ScaleVar As Object
End Module
