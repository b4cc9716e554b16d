Imports Gssoft.Gscad.Runtime
Imports Gssoft.Gscad.Windows
Imports Microsoft.Win32

''' <summary>
''' The plug-in's start: the command SILENTDB20, which the launcher sends once it has loaded this assembly.
''' </summary>
Public Class Naredbe

    ''' <summary>
    ''' One palette for the session, made by the first SILENTDB20 and shown again by each one after it.
    ''' </summary>
    Private Shared paleta As PaletteSet

    ''' <summary>
    ''' Sets ROOT_FOLDER to the folder that the launcher saved in the registry (Putanja, ending in a path
    ''' separator) and shows MYPALLETEWD in the palette.
    ''' </summary>
    <CommandMethod("SILENTDB20")>
    Public Sub SILENTDB20()
        ROOT_FOLDER = Registry.GetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", "")
        If paleta Is Nothing Then
            paleta = New PaletteSet("Silent dB20 cijevni sustav")
            paleta.Add("Silent dB20 cijevni sustav", MYPALLETEWD)
        End If
        paleta.Visible = True
    End Sub

End Class
