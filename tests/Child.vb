Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' The launcher's handlers end their process, so the tests run each in a child process: this program, with a
''' button's name, shows Form1 and clicks that button, printing and closing each window that opens meanwhile (the
''' palette, a message box); it exits with 3 when the handler returns. With "Putanja" it prints that registry
''' value.
''' </summary>
Module Child

    Sub Main(args As String())
        If args(0) = "Putanja" Then
            Console.WriteLine(Registry.GetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", ""))
            Return
        End If
        Registry.CurrentUser.DeleteSubKeyTree("Software\SilentDB20", False)
        Dim launcher As New SilentdB20_.Form1()
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each window In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot launcher AndAlso f.Visible).ToList()
                    Console.WriteLine("Window: " & window.Text)
                    window.Close()
                Next
            End Sub
        AddHandler launcher.Shown,
            Sub()
                timer.Start()
                CType(launcher.Controls(args(0)), Button).PerformClick()
                Environment.Exit(3)
            End Sub
        Application.Run(launcher)
    End Sub

End Module
