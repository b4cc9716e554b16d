' Stand-ins for the five CAD programs that the launcher names (CAD systems, not rebuilt): one class for each
' ProgId, with the members that the launcher uses. SendCommand prints what it received and carries it out:
' both netload forms load the assembly and register its CommandMethod commands (a file name not in quotes
' ends at a space), a registered command runs, anything else is reported as unknown.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public MustInherit Class CadApplication
    Public Property Visible As Boolean
    Public ReadOnly Property ActiveDocument As New CadDocument()
End Class

<ProgId("AutoCAD.Application")>
Public Class AutoCadApplication
    Inherits CadApplication
End Class

<ProgId("BricscadApp.AcadApplication")>
Public Class BricscadApplication
    Inherits CadApplication
End Class

<ProgId("ZwCAD.Application")>
Public Class ZwCadApplication
    Inherits CadApplication
End Class

<ProgId("gcad.application")>
Public Class GstarCadApplication
    Inherits CadApplication
End Class

<ProgId("Icad.Application")>
Public Class IcadApplication
    Inherits CadApplication
End Class

Public Class CadDocument
    Private ReadOnly commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)

    Public Sub SendCommand(text As String)
        Dim line As String = text.Trim()
        Console.WriteLine("Command: " & line)
        ' As at a CAD's prompt, a space ends a file name that is not in quotes; what follows is the next input.
        Dim netload As Match = Regex.Match(line, "^(?:\(command ""netload""\)|netload) (?:""(?<path>[^""]+)""|(?<path>\S+))(?<rest>.*)$", RegexOptions.IgnoreCase)
        Dim command As Match = Regex.Match(line, "^\(command ""(\S+)""\)$|^(\S+)$")
        If netload.Success Then
            Load(netload.Groups("path").Value)
            Dim rest As String = netload.Groups("rest").Value.Trim()
            If rest <> "" Then Console.WriteLine("Unknown command: " & rest)
        ElseIf command.Success AndAlso commands.ContainsKey(command.Groups(1).Value & command.Groups(2).Value) Then
            Run(commands(command.Groups(1).Value & command.Groups(2).Value))
        Else
            Console.WriteLine("Unknown command: " & line)
        End If
    End Sub

    ''' <summary>Loads the assembly (with this machine's path separators) and registers its CommandMethod commands.</summary>
    Private Sub Load(path As String)
        Dim plugIn As Assembly
        Try
            plugIn = Assembly.LoadFrom(path.Replace("\"c, IO.Path.DirectorySeparatorChar))
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is BadImageFormatException
            Console.WriteLine("Cannot load " & path & ": " & ex.Message)
            Return
        End Try
        For Each method In plugIn.GetTypes().SelectMany(Function(t) t.GetMethods())
            For Each attribute In method.GetCustomAttributesData().Where(Function(a) a.AttributeType.Name = "CommandMethodAttribute")
                commands(CStr(attribute.ConstructorArguments(0).Value)) = method
            Next
        Next
        Console.WriteLine("Loaded " & path)
    End Sub

    ''' <summary>Runs a command; when it opened a window (a palette), returns once that is closed.</summary>
    Private Sub Run(method As MethodInfo)
        Dim before = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
        method.Invoke(If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType)), Nothing)
        Dim opened = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso Not before.Contains(f)).ToList()
        Do While opened.Any(Function(f) f.Visible)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub
End Class
