Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Gssoft.Gscad.ApplicationServices
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.Geometry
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

    ' SILENTDB20 takes ROOT_FOLDER from the registry and shows MYPALLETEWD in the palette.
    <Test>
    Public Sub Silentdb20ShowsPaletteWithRootFolderFromRegistry()
        Assert.That(ROOT_FOLDER, [Is].EqualTo(Folder))
        Assert.That(MYPALLETEWD.Visible, [Is].True)
        Assert.That(MYPALLETEWD.FindForm().Text, [Is].EqualTo("Silent dB20 cijevni sustav"))
        Assert.That(File.Exists(ROOT_FOLDER & "Spojevi\SP1\Opis.csv"), [Is].True)
    End Sub

    ' Button14 steps through the DNs of the selected connector catalogue and wraps round.
    <Test>
    Public Sub Button14StepsThroughSelectedCatalogue()
        MYPALLETEWD.RadioButton6.Checked = True
        Dim sp1 As String() = Clicks(9)
        Assert.That(sp1, [Is].EquivalentTo({"DN32", "DN40", "DN50", "DN56", "DN60", "DN75", "DN90", "DN110", "DN125"}))
        Assert.That(Clicks(9), [Is].EqualTo(sp1))
        MYPALLETEWD.RadioButton7.Checked = True
        Assert.That(Clicks(9), [Is].EquivalentTo({"DN32", "DN40", "DN50", "DN56", "DN75", "DN90", "DN110", "DN125", "DN160"}))
    End Sub

    ' Spoj places the selected connector at the typed point, turned toward the second point, scaled by skala
    ' (cm: 0.1), tagged with the eleven XData values, and puts INSUNITS back as it was.
    <Test>
    Public Sub SpojInsertsConnectorAtTypedPointTowardSecondPoint()
        MYPALLETEWD.RadioButton5.Checked = True
        Choose(MYPALLETEWD.RadioButton7, "DN110")
        Core.Application.SetSystemVariable("INSUNITS", 6)
        Dim output As String = Run(MYPALLETEWD.Button1, "300,400", "300,500")
        Assert.That(output, Does.Contain("BlockReference layer=0 name=SS1-110_G position=(300,400,0) rotation=1.5708 scale=(0.1,0.1,0.1) xdata=SILENTDB20|SS1-110|DN110|Spoj SS1, DN110|cm|-|-|-|-|-|-"))
        Assert.That(Core.Application.GetSystemVariable("INSUNITS"), [Is].EqualTo(6))
    End Sub

    <Test>
    Public Sub SpojEscAtInsertionPointInsertsNothing()
        Assert.That(Run(MYPALLETEWD.Button1, "esc"), Does.Not.Contain("BlockReference"))
    End Sub

    ' DN60 is only made as SP1: with SS1 chosen after it, the SP1 connector is still inserted.
    <Test>
    Public Sub SpojDn60AlwaysInsertsSp1Connector()
        Choose(MYPALLETEWD.RadioButton6, "DN60")
        MYPALLETEWD.RadioButton7.Checked = True
        Assert.That(Run(MYPALLETEWD.Button1, "400,400", "500,400"), Does.Contain("BlockReference layer=0 name=SP1-060_L position=(400,400,0)"))
    End Sub

    ' In a cm drawing the length is read in cm and the labels are a tenth of their mm size.
    <Test>
    Public Sub OznakaCijeviInCmDrawing()
        MYPALLETEWD.RadioButton5.Checked = True
        Choose(MYPALLETEWD.RadioButton6, "DN75")
        Dim output As String = Run(MYPALLETEWD.Button2, "0,0", "245.6,0")
        Assert.That(output, Does.Contain("point=(122.8,3.75,0) align=TextCenter/TextBottom rotation=0 height=18 text=""L=2.46m"""))
        Assert.That(output, Does.Contain("point=(122.8,-4.15,0) align=TextCenter/TextTop rotation=0 height=18 text=""DN75"""))
    End Sub

    ' The length goes above the run and the DN below it, readable whichever way the run was drawn; the current
    ' layer, locked and off before, is usable after.
    <TestCase("1000,0", "3456,0")>
    <TestCase("3456,0", "1000,0")>
    Public Sub OznakaCijeviLabelsLengthAndDnOnEitherSide(start As String, [end] As String)
        MYPALLETEWD.RadioButton4.Checked = True
        Choose(MYPALLETEWD.RadioButton6, "DN75")
        Dim sloj = CType(Core.Application.DocumentManager.MdiActiveDocument.Database.Clayer.GetObject(OpenMode.ForRead), LayerTableRecord)
        sloj.IsLocked = True
        sloj.IsOff = True
        Dim output As String = Run(MYPALLETEWD.Button2, start, [end])
        Assert.That(output, Does.Contain("DBText layer=0 point=(2228,37.5,0) align=TextCenter/TextBottom rotation=0 height=180 text=""L=2.46m"""))
        Assert.That(output, Does.Contain("DBText layer=0 point=(2228,-41.5,0) align=TextCenter/TextTop rotation=0 height=180 text=""DN75"""))
        Assert.That(sloj.IsLocked OrElse sloj.IsOff, [Is].False)
    End Sub

    ' The table lists placed connectors by code and count, and tagged pipes by their length in metres.
    <Test>
    Public Sub SpecifikacijaListsConnectorCountsAndPipeLengths()
        MYPALLETEWD.RadioButton4.Checked = True
        Choose(MYPALLETEWD.RadioButton7, "DN160")
        Run(MYPALLETEWD.Button1, "7000,0", "7000,10")
        Run(MYPALLETEWD.Button1, "8000,0", "8000,10")
        PlacePipe("C1-090", "2450", "mm", 9000)
        Dim output As String = Run(MYPALLETEWD.Button3, "0,-10000")
        Assert.That(Row(output, "SS1-160"), [Is].EqualTo({"SS1-160", "2", "Spoj SS1, DN160"}))
        Assert.That(Row(output, "C1-090"), [Is].EqualTo({"C1-090", "L=2.45 m", "Cijev C1, DN90"}))
    End Sub

    ' In a cm drawing a pipe's length tagged in cm is given in metres too, and the table is a tenth of its mm size.
    <Test>
    Public Sub SpecifikacijaInCmDrawing()
        MYPALLETEWD.RadioButton5.Checked = True
        PlacePipe("C1-110", "245", "cm", 9100)
        Dim output As String = Run(MYPALLETEWD.Button3, "0,-20000")
        Assert.That(Row(output, "C1-110"), [Is].EqualTo({"C1-110", "L=2.45 m", "Cijev C1, DN110"}))
        Assert.That(output, Does.Contain("text=""C1-110""").And.Contain("height=18 text=""L=2.45 m"""))
    End Sub

    <Test>
    Public Sub SpecifikacijaEscAtCornerDrawsNothing()
        Run(MYPALLETEWD.Button1, "6000,0", "6000,10")
        Dim output As String = Run(MYPALLETEWD.Button3, "esc")
        Assert.That(output, Does.Not.Contain("layer="))
    End Sub

    ' Runs first, while the drawing holds nothing tagged.
    <Test, Order(1)>
    Public Sub SpecifikacijaWithNothingTaggedDrawsNothing()
        Run(MYPALLETEWD.Button2, "0,0", "100,0")
        Assert.That(Run(MYPALLETEWD.Button3, "0,-1000"), Does.Not.Contain("layer="))
    End Sub

    ' While the tooltip is on, a typed point over a placed connector shows its data; once off, nothing.
    <Test>
    Public Sub OpisShowsConnectorDataOnlyWhileOn()
        Choose(MYPALLETEWD.RadioButton6, "DN50")
        Run(MYPALLETEWD.Button1, "5000,5000", "5000,6000")
        PlacePipe("C1-125", "3000", "mm", 9200)
        MYPALLETEWD.Button4.PerformClick()
        Dim ukljuceno As String = Run(MYPALLETEWD.Button2, "5000.5,5000", "9200,0.5")
        MYPALLETEWD.Button5.PerformClick()
        Dim iskljuceno As String = Run(MYPALLETEWD.Button2, "5000.5,5000", "esc")
        Assert.That(ukljuceno, Does.Contain("Šifra proizvoda: SP1-050" & vbLf & "Opis: Spoj SP1, DN50" & vbLf & vbLf))
        Assert.That(ukljuceno, Does.Contain("Šifra proizvoda: C1-125" & vbLf & "Opis: Cijev C1-125" & vbLf & "Duljina: 3000mm" & vbLf))
        Assert.That(iskljuceno, Does.Not.Contain("Šifra proizvoda"))
    End Sub

    ''' <summary>Clicks a palette button with the given lines typed on the console; returns what it printed.</summary>
    Private Shared Function Run(button As Button, ParamArray lines As String()) As String
        Dim output As New StringWriter()
        Dim previous As TextWriter = Console.Out
        Console.SetIn(New StringReader(String.Join(vbLf, lines) & vbLf))
        Console.SetOut(output)
        Try
            button.PerformClick()
        Finally
            Console.SetOut(previous)
        End Try
        Return output.ToString()
    End Function

    Private Shared Sub Choose(catalogue As RadioButton, dn As String)
        catalogue.Checked = True
        For i = 1 To 10
            If MYPALLETEWD.Button14.Text = dn Then Return
            MYPALLETEWD.Button14.PerformClick()
        Next
        Assert.Fail(dn & " is not in the catalogue")
    End Sub

    ''' <summary>The texts on the table row of the given code.</summary>
    Private Shared Function Row(output As String, code As String) As String()
        Dim texts = Regex.Matches(output, "DBText layer=\S+ point=\([^,]+,([^,]+),[^)]+\).* text=""(.*)""").Cast(Of Match)()
        Dim y As String = texts.First(Function(m) m.Groups(2).Value = code).Groups(1).Value
        Return texts.Where(Function(m) m.Groups(1).Value = y).Select(Function(m) m.Groups(2).Value).ToArray()
    End Function

    ''' <summary>A pipe as another tool tags it: a block reference at (x, 0) whose XData carries a length.</summary>
    Private Shared Sub PlacePipe(code As String, length As String, unit As String, x As Double)
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim cijev As New BlockReference(New Point3d(x, 0, 0), db.Insert(code, New Database(False, True), True))
            cijev.XData = New ResultBuffer(New TypedValue(1001, "SILENTDB20"), New TypedValue(1000, code), New TypedValue(1000, "DN"),
                                           New TypedValue(1000, "Cijev " & code), New TypedValue(1000, unit), New TypedValue(1000, length))
            CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(cijev)
            tr.AddNewlyCreatedDBObject(cijev, True)
            tr.Commit()
        End Using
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
