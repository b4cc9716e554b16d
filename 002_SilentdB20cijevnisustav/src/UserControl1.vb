Imports System.IO
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.EditorInput
Imports Gssoft.Gscad.Geometry

''' <summary>
''' The palette that SILENTDB20 shows (Module1's MYPALLETEWD). Its settings are read by Module1's routines:
''' RadioButton4/5 pick mm or cm, RadioButton6/7 the SP1 or SS1 connector catalogue, Button14 shows the
''' selected DN and NumericUpDown1 the text size factor. The action buttons set what Module1's routines
''' expect their caller to set (skala, Sirina_cijevi) and then call them.
''' </summary>
Public Class UserControl1

    ''' <summary>
    ''' The palette is shown once SILENTDB20 has set ROOT_FOLDER, so the first DN of the SP1 catalogue can be
    ''' read now.
    ''' </summary>
    Private Sub UserControl1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Button14.Text = popis_DN()(0)
    End Sub

    ''' <summary>
    ''' Each click shows the next DN of the selected connector catalogue, wrapping round. A DN that is not in
    ''' that catalogue (the other one was selected before) is followed by its first DN.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim popis As List(Of String) = popis_DN()
        Button14.Text = popis((popis.IndexOf(Button14.Text) + 1) Mod popis.Count)
    End Sub

    ''' <summary>
    ''' The DNs of the selected connector catalogue (SP1 or SS1 Opis.csv, column 3), with "DN" before each.
    ''' </summary>
    Private Function popis_DN() As List(Of String)
        Dim mapa As String = If(RadioButton6.Checked, "SP1", "SS1")
        Dim popis As New List(Of String)
        For Each linija As String In File.ReadAllLines(ROOT_FOLDER & "Spojevi\" & mapa & "\Opis.csv")
            If InStr(1, linija, ",") <> 0 Then popis.Add("DN" & linija.Split(",")(3))
        Next
        Return popis
    End Function

    ''' <summary>
    ''' What Module1's routines read but do not set: skala is 1 in mm drawings and 0.1 in cm drawings (blocks
    ''' are drawn in mm), and Sirina_cijevi is the DN number of Button14 ("DN75" gives 75).
    ''' </summary>
    Private Sub postavke()
        If RadioButton4.Checked = True Then skala = 1
        If RadioButton5.Checked = True Then skala = 0.1
        Sirina_cijevi = Val(Mid(Button14.Text, 3))
    End Sub

    Private Function editor() As Editor
        Return Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
    End Function

    ''' <summary>
    ''' Inserts a connector: a reference made at the origin is dragged to the insertion point (insertBlock) and
    ''' then turned toward the direction point (rotateBlockJig); when both were taken, ubaci_spoj inserts the
    ''' selected connector there with that rotation.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        postavke()
        lejer()
        Dim blok As New BlockReference(New Point3d(0, 0, 0), New ObjectId())
        identifikator = 0
        identifikator1 = 0
        editor().Drag(New insertBlock(blok))
        If identifikator = 1 Then editor().Drag(New rotateBlockJig(blok))
        If identifikator = 1 And identifikator1 = 1 Then
            ubaci_spoj(ins_TOCKA, blok.Rotation)
        End If
    End Sub

    ''' <summary>
    ''' Labels a pipe run from its start point to its end point: its length and DN, centred on the run.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        postavke()
        lejer()
        Dim pocetak As PromptPointResult = editor().GetPoint(New PromptPointOptions(vbLf & "Početna točka cijevi: "))
        If pocetak.Status <> PromptStatus.OK Then Return
        Dim kraj As PromptPointResult = editor().GetPoint(New PromptPointOptions(vbLf & "Završna točka cijevi: "))
        If kraj.Status <> PromptStatus.OK Then Return
        Dim a As Point3d = pocetak.Value
        Dim b As Point3d = kraj.Value
        Dim duljina As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2 + (b.Z - a.Z) ^ 2)
        Dim sredina As New Point3d((a.X + b.X) / 2, (a.Y + b.Y) / 2, (a.Z + b.Z) / 2)
        ' Angle of start->end in [0, 2pi), as rotateBlockJig takes it.
        Dim kut As Double = New Point2d(a.X, a.Y).GetVectorTo(New Point2d(b.X, b.Y)).Angle
        ispis_teksta(duljina, sredina, kut)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        lejer()
        specifikacija()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        UKLJUCI_ROLLOVER()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        GASI_ROLLOVER()
    End Sub

End Class
