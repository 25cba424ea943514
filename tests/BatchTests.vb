''' <summary>
''' Drives the Batch Conversion window as a user would: it is opened from the main window, its queue
''' is filled and emptied, and the queue is converted into the output folder. xUnit makes a new
''' instance for each test, so the constructor restores the first-start options and the test library
''' every time.
''' </summary>
Public Class BatchTests
    Public Sub New()
        ResetMainWindow()
    End Sub

    ''' <summary>
    ''' Batch Conversion opens at the folders of the input and output files; the file list shows
    ''' the models there, whatever the case of their extensions, and the queue buttons work on it.
    ''' </summary>
    <Fact>
    Public Sub BatchWindowQueuesTheModelsOfTheChosenFolder()
        Dim input = NewFolder(), output = NewFolder()
        For Each name In {"b.dat", "MODEL.LDR", "a.ldr", "notes.txt"}
            WriteFile(input & name, "0 " & name)
        Next
        f1.Text1.Text = input & "a.ldr"
        f1.Text2.Text = output & "a.Obj"
        f1.Command6.PerformClick()
        Assert.True(f3.Visible)
        ' NewFolder ends its path with "/", and Dir1 drops the trailing separator from any folder
        ' but a root.
        Assert.Equal(input.TrimEnd("/"c), f3.Dir1.Path)
        Assert.Equal(output.TrimEnd("/"c), f3.Dir2.Path)
        ' notes.txt is left out, and the rest sort without regard to case: a.ldr, b.dat,
        ' MODEL.LDR.
        Assert.Equal({"a.ldr", "b.dat", "MODEL.LDR"}, f3.File1.Items.Cast(Of String)())
        f3.Command5.PerformClick()
        f3.File1.SelectedIndex = 0
        f3.command1.PerformClick()
        Assert.Equal(1, f3.File1.SelectedIndex)
        f3.Command4.PerformClick()
        Assert.Equal(4, f3.List1.Items.Count)
        f3.Command2.PerformClick()
        Assert.Equal({f3.Dir1.Path & "\a.ldr", f3.Dir1.Path & "\b.dat", f3.Dir1.Path & "\MODEL.LDR"}, f3.List1.Items.Cast(Of String)())
        f3.Command5.PerformClick()
        Assert.Empty(f3.List1.Items)
        f3.Command6.PerformClick()
        Assert.False(f3.Visible)
        Assert.True(f1.Visible)
    End Sub

    <Fact>
    Public Sub BatchConvertWritesEachQueuedModelIntoTheOutputFolder()
        Dim input = NewFolder(), output = NewFolder()
        WriteFile(input & "one.ldr", "3 4 1 0 0 0 0 0 0 0 0")
        WriteFile(input & "two.ldr", "3 4 2 0 0 0 0 0 0 0 0")
        f3.Show()
        f3.Dir1.Path = input
        f3.Dir2.Path = output
        f3.Command5.PerformClick()
        f3.Command4.PerformClick()
        f3.Command3.PerformClick()
        ' Index 3 is the first vertex, after the header, mtllib and usemtl lines. one.ldr's
        ' triangle starts at (1, 0, 0).
        Assert.Equal("v 1 0 0", File.ReadAllLines(output & "one.Obj")(3))
        Assert.Equal("v 2 0 0", File.ReadAllLines(output & "two.Obj")(3))
        Assert.True(f3.Visible)
        ' Stop All during the first file ends the batch there.
        Dim lines = Enumerable.Repeat("3 4 0 0 0 1 0 0 0 1 0", 3000).ToArray()
        ' 3000 triangles make the first file last long enough for the timer's click to land during
        ' it.
        WriteFile(input & "one.ldr", lines)
        WriteFile(input & "two.ldr", lines)
        output = NewFolder()
        f3.Dir2.Path = output
        Using ClickSoon(f2.Command2)
            f3.Command3.PerformClick()
        End Using
        Assert.False(File.Exists(output & "two.Obj"))
        ' The flag is cleared once the batch ends, so the next batch is not stopped at once.
        Assert.False(stopallprocess)
    End Sub
End Class
