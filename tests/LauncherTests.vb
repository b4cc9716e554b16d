Imports System.IO
Imports System.Windows.Forms
Imports NUnit.Framework

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LauncherTests

    Private Shared ReadOnly Bin As String = TestContext.CurrentContext.TestDirectory

    ' L1: once shown, the launcher has no control box and carries the balloon tooltips of Form1_Shown.
    <Test>
    Public Sub WindowOpensWithTooltipsAndNoControlBox()
        Using form As New SilentdB20_.Form1()
            form.Show()
            Application.DoEvents()
            Assert.That(form.ControlBox, [Is].False)
            Assert.That(form.ToolTip1.IsBalloon, [Is].True)
            Assert.That(form.ToolTip1.GetToolTip(form.Button8), [Is].EqualTo("Otvorite aplikaciju zajedno s Gstarcad programom"))
            Assert.That(form.ToolTip1.GetToolTip(form.Button11), [Is].EqualTo("Otvorite aplikaciju u otvorenom Progecad programu"))
            Assert.That(form.TextBox1.Text, [Is].Not.Empty)
        End Using
    End Sub

    ' L2: a start button saves its folder as Putanja, netloads the plug-in, whose SILENTDB20 opens the palette, and
    ' the launcher ends once the palette is closed.
    <Test>
    Public Sub StartButtonLoadsPlugInAndRunsSilentdb20()
        Dim child = RunChild(Bin, "Button8")
        Assert.That(child.code, [Is].EqualTo(0))
        Assert.That(child.output, Does.Contain(
            "Command: (command ""netload"") " & Bin & "\SilentdB20_G.dll" & vbLf &
            "Loaded " & Bin & "\SilentdB20_G.dll" & vbLf &
            "Command: (command ""SILENTDB20"")" & vbLf &
            "Window: Silent dB20 cijevni sustav" & vbLf))
        Assert.That(RunChild(Bin, "Putanja").output, [Is].EqualTo(Bin & "\" & vbLf))
    End Sub

    ' L3: an attach button does the same through GetObject(, ProgId), here with the plain netload form.
    <Test>
    Public Sub AttachButtonSendsNetloadThenSilentdb20()
        Dim child = RunChild(Bin, "Button11")
        Assert.That(child.code, [Is].EqualTo(0))
        Assert.That(child.output, Does.Contain("Command: netload """ & Bin & "\SilentdB20_P.dll""" & vbLf))
        Assert.That(child.output, Does.EndWith("Command: SILENTDB20" & vbLf & "Unknown command: SILENTDB20" & vbLf))
        Assert.That(RunChild(Bin, "Putanja").output, [Is].EqualTo(Bin & "\" & vbLf))
    End Sub

    ' L4: Button1 ends the program.
    <Test>
    Public Sub ExitButtonEndsProgram()
        Dim child = RunChild(Bin, "Button1")
        Assert.That(child.code, [Is].EqualTo(0))
        Assert.That(child.output, [Is].Empty)
    End Sub

    ' With no CAD to be found (the stand-ins are not beside the launcher), a button warns and the launcher stays.
    <Test>
    Public Sub StartButtonWithNoCadShowsWarning()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SilentdB20-bez-CAD")
        Directory.CreateDirectory(folder)
        For Each file In Directory.GetFiles(Bin).Where(Function(f) Path.GetFileName(f) <> "CadStandIns.dll")
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)), True)
        Next
        Dim child = RunChild(folder, "Button2")
        Assert.That(child.code, [Is].EqualTo(3))
        Assert.That(child.output, [Is].EqualTo("Window: Silent dB20 cijevni sustav - Upozorenje" & vbLf))
    End Sub

    ''' <summary>Runs the child program (Child.vb) of the given folder with no console input.</summary>
    Private Shared Function RunChild(folder As String, argument As String) As (code As Integer, output As String)
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(folder, "SilentdB20.Tests.exe") & """ " & argument) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        Using child As Process = Process.Start(start)
            child.StandardInput.Close()
            Dim output As String = child.StandardOutput.ReadToEnd()
            child.WaitForExit()
            Return (child.ExitCode, output)
        End Using
    End Function

End Class
