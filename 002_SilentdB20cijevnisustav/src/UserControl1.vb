Imports System.IO

''' <summary>
''' The palette that SILENTDB20 shows (Module1's MYPALLETEWD). Its settings are read by Module1's routines:
''' RadioButton4/5 pick mm or cm, RadioButton6/7 the SP1 or SS1 connector catalogue, Button14 shows the
''' selected DN and NumericUpDown1 the text size factor.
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

End Class
