''' <summary>
''' Shared set-up: a parts library, models written to new folders, and conversions run through
''' the main window's Convert button, as a user runs them.
''' </summary>
Friend Module Helpers
    ''' <summary>
    ''' A model with a quad and a triangle in colours 16 and 2, and brick.dat placed at (20, 5, 0)
    ''' in colour 1.
    ''' </summary>
    Public ReadOnly Model As String() = {"0 Model", "4 16 0 0 0 1 0 0 1 1 0 0 1 0", "3 2 0 0 0 1 0 0 0 1 0", "1 1 20 5 0 1 0 0 0 1 0 0 0 1 brick.dat"}
    Private libraryFolder As String

    Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "ldrtest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder & "/"
    End Function

    Function WriteFile(file As String, ParamArray lines() As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>
    ''' parts\brick.dat: a triangle in colour 16 and s\side.dat placed at (0, 0, 10) in colour 4;
    ''' parts\s\side.dat: a quad in colour 16; parts\studded.dat: a triangle and stud.dat;
    ''' p\stud.dat: a triangle.
    ''' </summary>
    Function Library() As String
        If libraryFolder Is Nothing Then
            libraryFolder = NewFolder()
            WriteFile(libraryFolder & "parts/brick.dat", "0 Brick", "3 16 0 0 0 1 0 0 0 1 0", "1 4 0 0 10 1 0 0 0 1 0 0 0 1 s\side.dat")
            WriteFile(libraryFolder & "parts/s/side.dat", "4 16 0 0 0 2 0 0 2 2 0 0 2 0")
            WriteFile(libraryFolder & "parts/studded.dat", "3 16 0 0 0 1 0 0 0 1 0", "1 16 0 0 0 1 0 0 0 1 0 0 0 1 stud.dat")
            WriteFile(libraryFolder & "p/stud.dat", "3 16 5 5 5 6 5 5 5 6 5")
        End If
        Return libraryFolder
    End Function

    ''' <summary>
    ''' Shows the main window with the options of a first start and the test library.
    ''' </summary>
    Sub ResetMainWindow()
        f1.Show()
        For Each box In {f1.Check1, f1.Check2, f1.Check3, f1.Check6, f1.studs, f1.Ignoreerror}
            box.Checked = False
        Next
        f1.option1.Checked = True
        f1.text3.Text = Library()
    End Sub

    ''' <summary>
    ''' Writes the lines to model.ldr in a new folder, converts it with the Convert button into
    ''' model.Obj beside it and returns the OBJ's lines.
    ''' </summary>
    Function Convert(ParamArray lines() As String) As String()
        Dim folder = NewFolder()
        f1.Text1.Text = WriteFile(folder & "model.ldr", lines)
        f1.Text2.Text = folder & "model.Obj"
        ' As for a user, the button is clicked once the timer has enabled it after a conversion.
        Do Until f1.command1.Enabled
            Windows.Forms.Application.DoEvents()
        Loop
        f1.command1.PerformClick()
        Return IO.File.ReadAllLines(f1.Text2.Text)
    End Function

    Function Vertices(obj As String()) As String()
        Return obj.Where(Function(line) line.StartsWith("v ")).ToArray()
    End Function

    ''' <summary>
    ''' Clicks the button on the first tick of a timer after its window is shown, while the click
    ''' in progress pumps messages.
    ''' </summary>
    Function ClickSoon(button As Windows.Forms.Button) As Windows.Forms.Timer
        Dim timer As New Windows.Forms.Timer With {.Interval = 1}
        AddHandler timer.Tick, Sub()
                                   If button.CanSelect Then
                                       timer.Stop()
                                       button.PerformClick()
                                   End If
                               End Sub
        timer.Start()
        Return timer
    End Function
End Module
