Imports System.Xml.Linq

Public Class StartExitTests
    ''' <summary>
    ''' The program, started as the README starts it with a saved session, opens with that
    ''' session; Exit, clicked as a user clicks it, saves it again and ends the program.
    ''' </summary>
    <Fact>
    Public Sub ExitSavesTheSessionTheProgramStartedWith()
        Dim home = NewFolder()
        Dim settings = home & ".mono/registry/CurrentUser/software/vb and vba program settings/dat2obj/defaults/values.xml"
        WriteFile(settings, "<values>", "<value name=""LastFile"" type=""string"">/m/car.ldr</value>", "<value name=""Set1"" type=""string"">1</value>", "</values>")
        Dim start As New ProcessStartInfo("mono", """" & GetType(Form1).Assembly.Location & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("HOME") = home
        ' The tests' own main window bears the same title, so only a window made after the start counts.
        Dim before = Xdotool("search --name ^LdrDat2Obj$")
        Using program = Process.Start(start)
            ' Exit lies at (8, 208) in the main window, 48 by 24; it is clicked until the program ends.
            Dim deadline = Now.AddSeconds(30)
            Do Until program.HasExited OrElse Now > deadline
                Dim window = Xdotool("search --onlyvisible --name ^LdrDat2Obj$").Except(before).FirstOrDefault()
                If window IsNot Nothing Then Xdotool("mousemove --window " & window & " 30 220 click 1")
                program.WaitForExit(500)
            Loop
            Dim ended = program.HasExited
            If Not ended Then program.Kill()
            Assert.True(ended)
        End Using
        Dim saved = XDocument.Load(settings).Root.Elements().ToDictionary(Function(value) value.Attribute("name").Value, Function(value) value.Value)
        Assert.Equal("/m/car.ldr", saved("LastFile"))
        Assert.Equal("1", saved("Set1"))
        Assert.Equal("0", saved("Set6"))
        ' With no unit saved, LDraw units are chosen.
        Assert.Equal("True", saved("Scale1"))
    End Sub

    Private Function Xdotool(arguments As String) As String()
        Dim start As New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using tool = Process.Start(start)
            Dim output = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Return output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function
End Class
