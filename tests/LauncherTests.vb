Imports System.IO
Imports System.Windows.Forms
Imports NUnit.Framework

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LauncherTests

    Private Shared ReadOnly Bin As String = TestContext.CurrentContext.TestDirectory

    ' Once shown, the launcher has no control box and carries the balloon tooltips of Form1_Shown.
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

    ' A start button saves its folder as Putanja, netloads the plug-in, whose SILENTDB20 opens the palette, and
    ' the launcher ends once the palette is closed; also from a folder whose path holds a space.
    <TestCase(""), TestCase("Program Files")>
    Public Sub StartButtonLoadsPlugInAndRunsSilentdb20(folderWithSpace As String)
        Dim folder As String = If(folderWithSpace = "", Bin, CopyOfBin(folderWithSpace, ""))
        Dim child = RunChild(folder, "Button8")
        Assert.That(child.code, [Is].EqualTo(0))
        Assert.That(child.output, Does.Contain(
            "Command: (command ""netload"") """ & folder & "\SilentdB20_G.dll""" & vbLf &
            "Loaded " & folder & "\SilentdB20_G.dll" & vbLf &
            "Command: (command ""SILENTDB20"")" & vbLf &
            "Window: Silent dB20 cijevni sustav" & vbLf))
        Assert.That(RunChild(Bin, "Putanja").output, [Is].EqualTo(folder & "\" & vbLf))
    End Sub

    ' An attach button does the same through GetObject(, ProgId), here with the plain netload form; the
    ' GstarCAD one finds its plug-in from a folder whose path holds a space.
    <Test>
    Public Sub AttachButtonSendsNetloadThenSilentdb20()
        Dim child = RunChild(Bin, "Button11")
        Assert.That(child.code, [Is].EqualTo(0))
        Assert.That(child.output, Does.Contain("Command: netload """ & Bin & "\SilentdB20_P.dll""" & vbLf))
        Assert.That(child.output, Does.EndWith("Command: SILENTDB20" & vbLf & "Unknown command: SILENTDB20" & vbLf))
        Assert.That(RunChild(Bin, "Putanja").output, [Is].EqualTo(Bin & "\" & vbLf))
        Dim folder As String = CopyOfBin("Program Files (x86)", "")
        Assert.That(RunChild(folder, "Button9").output, Does.EndWith("Loaded " & folder & "\SilentdB20_G.dll" & vbLf &
            "Command: (command ""SILENTDB20"")" & vbLf & "Window: Silent dB20 cijevni sustav" & vbLf))
    End Sub

    ' Button1 ends the program.
    <Test>
    Public Sub ExitButtonEndsProgram()
        Dim child = RunChild(Bin, "Button1")
        Assert.That(child.code, [Is].EqualTo(0))
        Assert.That(child.output, [Is].Empty)
    End Sub

    ' With no CAD to be found (the stand-ins are not beside the launcher), a button warns and the launcher stays.
    <Test>
    Public Sub StartButtonWithNoCadShowsWarning()
        Dim child = RunChild(CopyOfBin("SilentdB20-bez-CAD", "CadStandIns.dll"), "Button2")
        Assert.That(child.code, [Is].EqualTo(3))
        Assert.That(child.output, [Is].EqualTo("Window: Silent dB20 cijevni sustav - Upozorenje" & vbLf))
    End Sub

    ''' <summary>A copy of bin/ (its files and catalogue folders, but the one left out) in a folder of the temporary folder.</summary>
    Private Shared Function CopyOfBin(name As String, leftOut As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), name, "SilentdB20")
        For Each file In Directory.GetFiles(Bin, "*", SearchOption.AllDirectories).Where(Function(f) Path.GetFileName(f) <> leftOut)
            Dim copy As String = Path.Combine(folder, file.Substring(Bin.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            IO.File.Copy(file, copy, True)
        Next
        Return folder
    End Function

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
