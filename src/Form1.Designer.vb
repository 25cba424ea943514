Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.Check5 = New System.Windows.Forms.CheckBox
        Me.Check6 = New System.Windows.Forms.CheckBox
        Me.text3 = New System.Windows.Forms.TextBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Text2 = New System.Windows.Forms.TextBox
        Me.Opener = New System.Windows.Forms.OpenFileDialog
        Me.Saver = New System.Windows.Forms.SaveFileDialog
        Me.command1 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command3 = New System.Windows.Forms.Button
        Me.Command5 = New System.Windows.Forms.Button
        Me.Command6 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.option3 = New System.Windows.Forms.RadioButton
        Me.option2 = New System.Windows.Forms.RadioButton
        Me.option1 = New System.Windows.Forms.RadioButton
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Ignoreerror = New System.Windows.Forms.CheckBox
        Me.studs = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Check1
        '
        Me.Check1.Location = New System.Drawing.Point(8, 8)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(176, 16)
        Me.Check1.TabIndex = 0
        Me.Check1.Text = "Eliminate ""Bowties"" Method 1"
        '
        'Check2
        '
        Me.Check2.Location = New System.Drawing.Point(184, 8)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(152, 16)
        Me.Check2.TabIndex = 1
        Me.Check2.Text = "Line Number as Layer"
        '
        'Check3
        '
        Me.Check3.Location = New System.Drawing.Point(184, 40)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(152, 16)
        Me.Check3.TabIndex = 2
        Me.Check3.Text = "Step as Layer"
        '
        'Check5
        '
        Me.Check5.Location = New System.Drawing.Point(8, 72)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(152, 16)
        Me.Check5.TabIndex = 4
        Me.Check5.Text = "Face Edges Invisible"
        '
        'Check6
        '
        Me.Check6.Location = New System.Drawing.Point(8, 40)
        Me.Check6.Name = "Check6"
        Me.Check6.Size = New System.Drawing.Size(176, 16)
        Me.Check6.TabIndex = 5
        Me.Check6.Text = "Eliminate ""Bowties"" Method 2"
        '
        'text3
        '
        Me.text3.Location = New System.Drawing.Point(8, 176)
        Me.text3.Name = "text3"
        Me.text3.Size = New System.Drawing.Size(352, 20)
        Me.text3.TabIndex = 9
        Me.text3.Text = ""
        '
        'Text1
        '
        Me.Text1.Location = New System.Drawing.Point(8, 128)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(352, 20)
        Me.Text1.TabIndex = 10
        Me.Text1.Text = ""
        '
        'Text2
        '
        Me.Text2.Location = New System.Drawing.Point(8, 152)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(352, 20)
        Me.Text2.TabIndex = 11
        Me.Text2.Text = ""
        '
        'Saver
        '
        Me.Saver.FileName = "doc1"
        Me.Saver.Filter = "LDraw Models|*.dat;*.ldr"
        '
        'command1
        '
        Me.command1.Location = New System.Drawing.Point(368, 208)
        Me.command1.Name = "command1"
        Me.command1.Size = New System.Drawing.Size(88, 24)
        Me.command1.TabIndex = 12
        Me.command1.Text = "Convert"
        '
        'Command2
        '
        Me.Command2.Location = New System.Drawing.Point(8, 208)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(48, 24)
        Me.Command2.TabIndex = 13
        Me.Command2.Text = "Exit"
        '
        'Command3
        '
        Me.Command3.Location = New System.Drawing.Point(368, 128)
        Me.Command3.Name = "Command3"
        Me.Command3.Size = New System.Drawing.Size(88, 48)
        Me.Command3.TabIndex = 14
        Me.Command3.Text = "Change Import/Export"
        '
        'Command5
        '
        Me.Command5.Location = New System.Drawing.Point(368, 176)
        Me.Command5.Name = "Command5"
        Me.Command5.Size = New System.Drawing.Size(88, 24)
        Me.Command5.TabIndex = 16
        Me.Command5.Text = "Find Parts"
        '
        'Command6
        '
        Me.Command6.Location = New System.Drawing.Point(232, 208)
        Me.Command6.Name = "Command6"
        Me.Command6.Size = New System.Drawing.Size(120, 24)
        Me.Command6.TabIndex = 17
        Me.Command6.Text = "Batch Conversion"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.option3, Me.option2, Me.option1})
        Me.GroupBox1.Location = New System.Drawing.Point(352, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(104, 96)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Units"
        '
        'option3
        '
        Me.option3.Location = New System.Drawing.Point(16, 64)
        Me.option3.Name = "option3"
        Me.option3.Size = New System.Drawing.Size(80, 24)
        Me.option3.TabIndex = 11
        Me.option3.Text = "Inches"
        '
        'option2
        '
        Me.option2.Location = New System.Drawing.Point(16, 40)
        Me.option2.Name = "option2"
        Me.option2.Size = New System.Drawing.Size(80, 24)
        Me.option2.TabIndex = 10
        Me.option2.Text = "Milimeters"
        '
        'option1
        '
        Me.option1.Location = New System.Drawing.Point(16, 16)
        Me.option1.Name = "option1"
        Me.option1.Size = New System.Drawing.Size(80, 24)
        Me.option1.TabIndex = 9
        Me.option1.Text = "LDraw"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Ignoreerror
        '
        Me.Ignoreerror.Location = New System.Drawing.Point(8, 104)
        Me.Ignoreerror.Name = "Ignoreerror"
        Me.Ignoreerror.Size = New System.Drawing.Size(176, 16)
        Me.Ignoreerror.TabIndex = 19
        Me.Ignoreerror.Text = "Ignore all file processing errors"
        '
        'studs
        '
        Me.studs.Location = New System.Drawing.Point(184, 72)
        Me.studs.Name = "studs"
        Me.studs.Size = New System.Drawing.Size(136, 16)
        Me.studs.TabIndex = 20
        Me.studs.Text = "Remove studs"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 237)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.studs, Me.Ignoreerror, Me.GroupBox1, Me.Command6, Me.Command5, Me.Command3, Me.Command2, Me.command1, Me.Text2, Me.Text1, Me.text3, Me.Check6, Me.Check5, Me.Check3, Me.Check2, Me.Check1})
        Me.Name = "Form1"
        Me.Text = "LdrDat2Obj"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents Check2 As System.Windows.Forms.CheckBox
    Friend WithEvents Check3 As System.Windows.Forms.CheckBox
    Friend WithEvents Check5 As System.Windows.Forms.CheckBox
    Friend WithEvents Check6 As System.Windows.Forms.CheckBox
    Friend WithEvents text3 As System.Windows.Forms.TextBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents Opener As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Saver As System.Windows.Forms.SaveFileDialog
    Friend WithEvents command1 As System.Windows.Forms.Button
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Command3 As System.Windows.Forms.Button
    Friend WithEvents Command5 As System.Windows.Forms.Button
    Friend WithEvents Command6 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents option3 As System.Windows.Forms.RadioButton
    Friend WithEvents option2 As System.Windows.Forms.RadioButton
    Friend WithEvents option1 As System.Windows.Forms.RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Ignoreerror As System.Windows.Forms.CheckBox
    Friend WithEvents studs As System.Windows.Forms.CheckBox

End Class
