Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports NUnit.Framework
Imports Silent_dB20_cijevni_sustav

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PluginTests

    ''' <summary>bin/ with "\" at its end, as the launcher saves it.</summary>
    Private Shared ReadOnly Folder As String = TestContext.CurrentContext.TestDirectory & "\"

    <SetUp>
    Public Sub OpenPalette()
        Registry.SetValue("HKEY_CURRENT_USER\Software\SilentDB20", "Putanja", Folder)
        Call New Naredbe().SILENTDB20()
        Application.DoEvents()
    End Sub

    ' P1: SILENTDB20 takes ROOT_FOLDER from the registry and shows MYPALLETEWD in the palette.
    <Test>
    Public Sub Silentdb20ShowsPaletteWithRootFolderFromRegistry()
        Assert.That(ROOT_FOLDER, [Is].EqualTo(Folder))
        Assert.That(MYPALLETEWD.Visible, [Is].True)
        Assert.That(MYPALLETEWD.FindForm().Text, [Is].EqualTo("Silent dB20 cijevni sustav"))
        Assert.That(File.Exists(ROOT_FOLDER & "Spojevi\SP1\Opis.csv"), [Is].True)
    End Sub

    ' P2: Button14 steps through the DNs of the selected connector catalogue and wraps round.
    <Test>
    Public Sub Button14StepsThroughSelectedCatalogue()
        MYPALLETEWD.RadioButton6.Checked = True
        Dim sp1 As String() = Clicks(9)
        Assert.That(sp1, [Is].EquivalentTo({"DN32", "DN40", "DN50", "DN56", "DN60", "DN75", "DN90", "DN110", "DN125"}))
        Assert.That(Clicks(9), [Is].EqualTo(sp1))
        MYPALLETEWD.RadioButton7.Checked = True
        Assert.That(Clicks(9), [Is].EquivalentTo({"DN32", "DN40", "DN50", "DN56", "DN75", "DN90", "DN110", "DN125", "DN160"}))
    End Sub

    Private Shared Function Clicks(count As Integer) As String()
        Dim shown As New List(Of String)
        For i = 1 To count
            MYPALLETEWD.Button14.PerformClick()
            shown.Add(MYPALLETEWD.Button14.Text)
        Next
        Return shown.ToArray()
    End Function

End Class
