Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports Microsoft.Win32


''' <summary>
''' Each CAD target has a pair of buttons. Button2, 4, 6, 8 and 10 start a new instance with
''' CreateObject, Button3, 5, 7, 9 and 11 attach to a running one with GetObject, and Button1 only
''' exits. Every launch handler saves the startup folder to the registry, loads a target-specific
''' assembly into the active document and ends the process when all steps succeed.
''' </summary>
Public Class Form1
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Runs the launch in one pass: registry write, path build, instance start, two queued
    ''' commands, then End. Any exception inside the Try only shows a warning, and the form stays
    ''' open so another button can be chosen.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim Autocad3d As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        ' When StartupPath lacks a trailing separator one is appended, so folder C:\Tools becomes
        ' C:\Tools\ and the assembly path below becomes C:\Tools\SilentdB20_A.dll. A path already
        ' ending in a backslash is kept as is.
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        ' SetValue creates the HKEY_CURRENT_USER key when it is missing and overwrites Putanja on
        ' every click. It runs before the Try, so the folder is saved even when no CAD instance is
        ' reached.
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        ' Each target loads its own assembly: suffix _A here, and _B, _ZW, _G and _P in the other
        ' handlers. Nothing checks that the file exists before it is sent to the CAD application.
        Dim putanja As String = trenutni_direktor & "SilentdB20_A.dll"
        'Autocad3d POKRENI
        Try
            ' CreateObject starts a fresh server for this ProgID. If the ProgID is not registered
            ' it throws, and control goes straight to the Catch warning.
            Dim AcadApp As Object = CreateObject("AutoCAD.Application")
            Autocad3d = AcadApp.ActiveDocument
            ' Set after ActiveDocument is fetched, so an instance started through automation is
            ' brought on screen for the user.
            AcadApp.Visible = True
            ' Queues an AutoLISP (command ...) expression, with Chr(34) as the quote character.
            ' For folder C:\Tools\ the text is (command "netload") "C:\Tools\SilentdB20_A.dll"
            ' followed by a carriage return, which submits it like pressing Enter. The quotes keep
            ' a path with a space whole, as a space at the prompt would end it.
            Autocad3d.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            ' Must be queued after the netload line, because SILENTDB20 is expected to come from
            ' the assembly just loaded. After both lines are sent, End stops this launcher at once
            ' while the CAD process keeps running on its own.
            Autocad3d.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            ' Every failing COM call in the Try lands here, so an unregistered ProgID and a
            ' rejected SendCommand show the same message and leave the launcher open.
            MsgBox("Aplikacija ne može pronaći Autocad 3d program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' End terminates the process directly. This is the remaining exit button once Form1_Shown
    ''' hides the title-bar controls.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        End
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Removes the title-bar control box, so Button1 becomes the visible way to close the
        ' launcher.
        Me.ControlBox = False
        ' Tooltip styling is applied on Shown rather than in the designer. ShowAlways lets the
        ' balloons appear even when this form is not the active window.
        ToolTip1.ToolTipTitle = "Silent dB20 cijevni sustav"
        ToolTip1.UseFading = True
        ToolTip1.UseAnimation = True
        ToolTip1.IsBalloon = True
        ToolTip1.ShowAlways = True
        ' Set up the delays for the ToolTip.
        ToolTip1.AutoPopDelay = 5000
        ' Tips wait 1000 ms of hover before first appearing, wait 500 ms when the pointer moves
        ' from one button to another, and stay visible for 5000 ms.
        ToolTip1.InitialDelay = 1000
        ToolTip1.ReshowDelay = 500
        ToolTip1.IsBalloon = True
        ' Set up the ToolTip text for the buttons.
        ToolTip1.SetToolTip(Button2, "Otvorite aplikaciju zajedno s Autocad 3d programom")
        ToolTip1.SetToolTip(Button4, "Otvorite aplikaciju zajedno s Bricscad programom")
        ToolTip1.SetToolTip(Button6, "Otvorite aplikaciju zajedno s ZWcad programom")
        ToolTip1.SetToolTip(Button8, "Otvorite aplikaciju zajedno s Gstarcad programom")
        ToolTip1.SetToolTip(Button10, "Otvorite aplikaciju zajedno s Progecad programom")


        ' Right-column buttons at x 218 are the attach variants whose handlers use GetObject.
        ToolTip1.SetToolTip(Button3, "Otvorite aplikaciju u otvorenom Autocad 3d programu")
        ToolTip1.SetToolTip(Button5, "Otvorite aplikaciju u otvorenom Bricscad programu")
        ToolTip1.SetToolTip(Button7, "Otvorite aplikaciju u otvorenom ZWcad programu")
        ToolTip1.SetToolTip(Button9, "Otvorite aplikaciju u otvorenom Gstarcad programu")
        ToolTip1.SetToolTip(Button11, "Otvorite aplikaciju u otvorenom Progecad programu")

    End Sub

    ''' <summary>
    ''' Same sequence as Button2_Click, except that GetObject with an empty path argument attaches
    ''' to an instance already running under the ProgID. With none running it throws, and the "open
    ''' program" warning is shown.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim Autocad3d As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_A.dll"
        'Autocad3d POKRENI
        Try
            Dim AcadApp As Object = GetObject(, "AutoCAD.Application")
            Autocad3d = AcadApp.ActiveDocument
            ' Repeated here so the attach path matches the start path; on a window that is already
            ' visible it changes nothing.
            AcadApp.Visible = True
            Autocad3d.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            Autocad3d.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći otovren Autocad 3d program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Start variant for the ProgID below. It loads the _B assembly with the same LISP command pair
    ''' as Button2_Click.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim Bricscad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_B.dll"
        Try
            Dim bricsapp As Object = CreateObject("BricscadApp.AcadApplication")
            Bricscad = bricsapp.ActiveDocument
            bricsapp.Visible = True
            Bricscad.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            Bricscad.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći Bricscad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Attach variant of Button4_Click: same path, assembly and commands, with GetObject in place
    ''' of CreateObject.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim Bricscad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_B.dll"
        Try
            Dim bricsapp As Object = GetObject(, "BricscadApp.AcadApplication")
            Bricscad = bricsapp.ActiveDocument
            bricsapp.Visible = True
            Bricscad.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            Bricscad.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći otvoren Bricscad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Start variant for the ZwCAD.Application ProgID with the _ZW assembly. The command strings
    ''' match Button2_Click.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim ZWcad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_ZW.dll"
        Try
            Dim zwapp As Object = CreateObject("ZwCAD.Application")
            ZWcad = zwapp.ActiveDocument
            zwapp.Visible = True
            ZWcad.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            ZWcad.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći ZWcad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Attach variant of Button6_Click, sharing its assembly and command strings.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim ZWcad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_ZW.dll"
        Try
            Dim zwapp As Object = GetObject(, "ZwCAD.Application")
            ZWcad = zwapp.ActiveDocument
            zwapp.Visible = True
            ZWcad.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            ZWcad.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći otvoren ZWcad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Start variant for the lower-case gcad.application ProgID, which still resolves because
    ''' registry key lookup ignores case. It loads the _G assembly.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim G_Cad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_G.dll"
        Try
            Dim Gapp As Object = CreateObject("gcad.application")
            G_Cad = Gapp.ActiveDocument
            Gapp.Visible = True
            G_Cad.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            G_Cad.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći Gstarcad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Attach variant of Button8_Click, sharing its assembly and command strings.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim G_Cad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_G.dll"
        Try
            Dim Gapp As Object = GetObject(, "gcad.application")
            G_Cad = Gapp.ActiveDocument
            Gapp.Visible = True
            G_Cad.SendCommand("(command " & Chr(34) & "netload" & Chr(34) & ") " & Chr(34) & putanja & Chr(34) & vbCr)
            G_Cad.SendCommand("(command " & Chr(34) & "SILENTDB20" & Chr(34) & ")" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći otvoren Gstarcad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Start variant for Icad.Application with the _P assembly. Unlike the other targets, it sends
    ''' plain command-line text instead of AutoLISP (command ...) expressions.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim Procad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_P.dll"
        Try
            Dim Papp As Object = CreateObject("Icad.Application")
            Procad = Papp.ActiveDocument
            Papp.Visible = True
            ' The path is wrapped in Chr(34) quotes here too. For C:\Tools\ the text is netload
            ' "C:\Tools\SilentdB20_P.dll" plus a carriage return, then SILENTDB20 plus a carriage
            ' return.
            Procad.SendCommand("netload " & Chr(34) & putanja & Chr(34) & vbCr)
            Procad.SendCommand("SILENTDB20" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći Progecad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    ''' <summary>
    ''' Attach variant of Button10_Click, using the same plain command-line strings and _P assembly.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Dim Procad As Object = Nothing
        Dim trenutni_direktor As String
        trenutni_direktor = System.Windows.Forms.Application.StartupPath()
        If Strings.Right(trenutni_direktor, 1) <> "\" Then
            trenutni_direktor = trenutni_direktor & "\"
        End If
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", trenutni_direktor)
        Dim putanja As String = trenutni_direktor & "SilentdB20_P.dll"
        Try
            Dim Papp As Object = GetObject(, "Icad.Application")
            Procad = Papp.ActiveDocument
            Papp.Visible = True
            Procad.SendCommand("netload " & Chr(34) & putanja & Chr(34) & vbCr)
            Procad.SendCommand("SILENTDB20" & vbCr)
            End
        Catch ex As Exception
            MsgBox("Aplikacija ne može pronaći otvoren Progecad program", MsgBoxStyle.OkOnly, ("Silent dB20 cijevni sustav - Upozorenje"))
        End Try
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
