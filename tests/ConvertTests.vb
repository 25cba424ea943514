''' <summary>
''' Runs whole conversions through the main window's Convert button and checks the OBJ lines. The
''' tests cover colours passed down from placing lines, vertices moved and written as x, -y, -z,
''' scaling, crossed-quad reordering, options that exclude each other, stopping and button locking.
''' Each test's new instance restores the first-start options first.
''' </summary>
Public Class ConvertTests
    Public Sub New()
        ResetMainWindow()
    End Sub

    <Fact>
    Public Sub ConvertWritesFacesWithInheritedColoursAndPlacedVertices()
        ' Traced: the quad's colour 16 becomes 14, and its (1, 1, 0) is written v 1 -1 0.
        ' brick.dat's triangle takes colour 1 and is moved by (20, 5, 0). side.dat, in colour 4,
        ' is moved by (20, 5, 10), so (2, 2, 0) becomes v 22 -7 -10. Face numbers run on across
        ' parts, and triangle faces end in a space.
        Dim expected = {"# Converted by LdrDat2Obj", "mtllib Legocolors.mtl",
            "usemtl Ldraw14", "v 0 0 0", "v 1 0 0", "v 1 -1 0", "v 0 -1 0", "f 1 2 3 4",
            "usemtl Ldraw2", "v 0 0 0", "v 1 0 0", "v 0 -1 0", "f 5 6 7 ",
            "usemtl Ldraw1", "v 20 -5 0", "v 21 -5 0", "v 20 -6 0", "f 8 9 10 ",
            "usemtl Ldraw4", "v 20 -5 -10", "v 22 -5 -10", "v 22 -7 -10", "v 20 -7 -10", "f 11 12 13 14"}
        Assert.Equal(expected, Convert(Model))
        ' A part placed in colour 16 takes the top level's 14, as the model's own faces do.
        Assert.Equal({"usemtl Ldraw14", "usemtl Ldraw4"}, Convert("1 16 0 0 0 1 0 0 0 1 0 0 0 1 brick.dat").Where(Function(line) line.StartsWith("usemtl")))
        Assert.True(f1.Visible)
        Assert.False(f2.Visible)
    End Sub

    <Fact>
    Public Sub MillimetresScaleEveryVertex()
        f1.option2.Checked = True
        ' Millimetres multiply by 0.4: 1 becomes 0.4, 20 becomes 8, and the -10 of side.dat's z
        ' becomes -4.
        Dim expected = {"v 0 0 0", "v 0.4 0 0", "v 0.4 -0.4 0", "v 0 -0.4 0", "v 0 0 0", "v 0.4 0 0", "v 0 -0.4 0",
            "v 8 -2 0", "v 8.4 -2 0", "v 8 -2.4 0", "v 8 -2 -4", "v 8.8 -2 -4", "v 8.8 -2.8 -4", "v 8 -2.8 -4"}
        Assert.Equal(expected, Vertices(Convert(Model)))
    End Sub

    ''' <summary>
    ''' A quad whose edges A-B and C-D cross, at the top level and in a placed part, both written
    ''' as x, -y, -z.
    ''' </summary>
    <Theory>
    <InlineData("", "v 0 0 0|v 1 -1 0|v 1 0 0|v 0 -1 0|v 0 0 0|v 1 -1 0|v 1 0 0|v 0 -1 0")>
    <InlineData("Check1", "v 0 -1 0|v 1 -1 0|v 1 0 0|v 0 0 0|v 0 -1 0|v 1 -1 0|v 1 0 0|v 0 0 0")>
    <InlineData("Check6", "v 0 -1 0|v 1 -1 0|v 1 0 0|v 0 0 0|v 0 -1 0|v 1 -1 0|v 1 0 0|v 0 0 0")>
    Public Sub BowtieMethodsReorderACrossedQuad(method As String, expected As String)
        If method = "Check1" Then f1.Check1.Checked = True
        If method = "Check6" Then f1.Check6.Checked = True
        Dim folder = NewFolder()
        WriteFile(folder & "parts/bowtie.dat", "4 16 0 0 0 1 1 0 1 0 0 0 1 0")
        f1.text3.Text = folder
        ' The quad is A (0,0,0), B (1,1,0), C (1,0,0), D (0,1,0). With either option the expected
        ' order is D, B, C, A, whose edges no longer cross.
        Assert.Equal(expected.Split("|"c), Vertices(Convert("4 16 0 0 0 1 1 0 1 0 0 0 1 0", "1 16 0 0 0 1 0 0 0 1 0 0 0 1 bowtie.dat")))
    End Sub

    <Fact>
    Public Sub OptionsExcludeEachOtherAndShapeTheOutput()
        f1.Check1.Checked = True
        f1.Check6.Checked = True
        Assert.False(f1.Check1.Checked)
        f1.Check3.Checked = True
        f1.Check2.Checked = True
        Assert.False(f1.Check3.Checked)
        ' Line numbers as groups; a nested stud removed; a missing part skipped, the next line read.
        f1.studs.Checked = True
        f1.Ignoreerror.Checked = True
        Dim obj = Convert("0 Studs", "1 4 0 0 0 1 0 0 0 1 0 0 0 1 studded.dat", "1 4 0 0 0 1 0 0 0 1 0 0 0 1 missing.dat", "3 4 0 0 0 1 0 0 0 1 0")
        Assert.Equal({"g L 2", "f 1 2 3 ", "g L 4", "f 4 5 6 "}, obj.Where(Function(line) line.StartsWith("g ") OrElse line.StartsWith("f ")))
    End Sub

    <Fact>
    Public Sub StopEndsTheConversionAndTheNextOneRunsWhole()
        Dim lines = Enumerable.Repeat("3 4 0 0 0 1 0 0 0 1 0", 3000).ToArray()
        Using ClickSoon(f2.Command1)
            ' Stopped early, the conversion gives fewer than the 9000 vertices of 3000 triangles.
            Assert.InRange(Vertices(Convert(lines)).Length, 0, 3 * 3000 - 1)
        End Using
        Assert.False(stopprocess)
        Assert.Equal(3 * 3000, Vertices(Convert(lines)).Length)
    End Sub

    <Fact>
    Public Sub ConvertButtonsAreDisabledWhileAConversionRuns()
        Processing = True
        Dim deadline = Now.AddSeconds(5)
        Do While f1.command1.Enabled AndAlso Now < deadline
            Windows.Forms.Application.DoEvents()
        Loop
        Assert.False(f1.command1.Enabled)
        Assert.False(f3.Command3.Enabled)
        ' Both loops pump messages so that the timer that watches Processing can tick.
        Processing = False
        Do While Not f1.command1.Enabled AndAlso Now < deadline.AddSeconds(5)
            Windows.Forms.Application.DoEvents()
        Loop
        Assert.True(f1.command1.Enabled)
    End Sub
End Class
