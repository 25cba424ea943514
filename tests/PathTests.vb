Public Class PathTests
    Public Sub New()
        ResetMainWindow()
    End Sub

    ''' <summary>
    ''' What Change Import/Export and Find Parts make of the paths their dialogs give.
    ''' </summary>
    <Fact>
    Public Sub DialogPathsGiveTheOutputNameAndTheLibraryFolder()
        Assert.Equal("/home/u/models/car.Obj", f1.KillFileExt("/home/u/models/car.ldr") & ".Obj")
        Assert.Equal("/usr/share/ldraw/", f1.KillFilename("/usr/share/ldraw/LDRAW.EXE"))
        Assert.Equal("C:\ldraw\", f1.KillFilename("C:\ldraw\LDRAW.EXE"))
        Assert.Equal("", f1.KillFilename("LDRAW.EXE"))
    End Sub

    ''' <summary>
    ''' Findpart looks in p, parts and models under the library folder, then beside the input
    ''' file, then beside the output file.
    ''' </summary>
    <Fact>
    Public Sub FindpartSearchesTheFoldersInOrder()
        Dim library = NewFolder(), input = NewFolder(), output = NewFolder()
        For Each file In {"p/a.dat", "parts/a.dat", "parts/b.dat", "models/b.dat", "models/c.dat"}
            WriteFile(library & file, "0")
        Next
        For Each file In {input & "c.dat", input & "d.dat", output & "d.dat", output & "e.dat"}
            WriteFile(file, "0")
        Next
        f1.text3.Text = library
        f1.Text1.Text = input & "model.ldr"
        f1.Text2.Text = output & "model.Obj"
        Assert.Equal(library & "p\a.dat", f1.Findpart("a.dat"))
        Assert.Equal(library & "parts\b.dat", f1.Findpart("b.dat"))
        Assert.Equal(library & "models\c.dat", f1.Findpart("c.dat"))
        Assert.Equal(input & "d.dat", f1.Findpart("d.dat"))
        Assert.Equal(output & "e.dat", f1.Findpart("e.dat"))
        Assert.Equal("", f1.Findpart("f.dat"))
    End Sub
End Class
