Imports System.Runtime.InteropServices
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.Internal
Imports Gssoft.Gscad.EditorInput
Imports Gssoft.Gscad.ApplicationServices
Imports Gssoft.Gscad.Runtime
Imports Gssoft.Gscad
Imports Gssoft.Gscad.Colors
Imports Gssoft.Gscad.Geometry
Imports Gssoft.Gscad.PlottingServices
Imports Gssoft.Gscad.Windows
Imports Gssoft.Gscad.GraphicsInterface
Imports System
Imports System.IO.Ports
Imports System.ComponentModel
Imports Gssoft.Gscad.GraphicsSystem
Imports Gssoft.Gscad.IO
Imports System.IO


''' <summary>
''' Holds the plug-in's shared state and its drawing routines. Every member is module-wide, so the
''' routines read fields such as ROOT_FOLDER, skala and Sirina_cijevi without setting them, and the
''' caller must fill them in first. Each routine works on whichever document is active at the moment
''' it is called.
''' </summary>
Module Module1

    Public ROOT_FOLDER As String 'putanja do osnovne mape
    Public PODMAPA As String 'putanja do pojedinog detalja
    Public LISTA_BROJ_SLIKA As Integer 'broj slike za kutni popis unutar odabrane mape
    Public LISTA_BROJ_REDA_U_CSVU As Integer 'broj reda u CSV-datoteci unutar odabrane mape

    ''' <summary>
    ''' One palette control instance, created once, whose widgets act as the settings source for the
    ''' routines below. RadioButton4 or RadioButton5 picks mm or cm, and RadioButton6 picks the SP1
    ''' connector folder over SS1. Button14's caption is the selected DN, such as "DN60", and
    ''' NumericUpDown1 multiplies label and text heights.
    ''' </summary>
    Public MYPALLETEWD As New UserControl1
    Public LISTA_SLIKA As New List(Of String) 'popis slika za kutni popis unutar odabrane mape
    Public LISTA_WELTAVIAOV_BROJ As New List(Of String)
    Public LISTA_DN As New List(Of String)
    Public LISTA_NAZIV As New List(Of String)
    Public identifikator As Integer
    Public identifikator1 As Integer
    Public ins_TOCKA As Point3d
    Public ins_TOCKA1 As Point3d
    Public identifikator_tocka1 As Integer
    Public vrati_tocku1 As Point3d
    Public prva_tocka As Point3d
    ''' <summary>
    ''' Half of this value, times skala, is the gap that ispis_teksta leaves between the run's
    ''' centre line and each label.
    ''' </summary>
    Public Sirina_cijevi As Double
    ''' <summary>
    ''' Written by lejer with the name of the drawing's current layer.
    ''' </summary>
    Public strLejer As String
    ''' <summary>
    ''' Uniform factor applied on all three axes to inserted connector blocks, and to label heights
    ''' and offsets in ispis_teksta.
    ''' </summary>
    Public skala As Double


    ''' <summary>
    ''' Win32 call that gives keyboard focus to a window. The rollover switches and ispis_teksta
    ''' pass the CAD main window handle, so that input goes back to the drawing editor and does not
    ''' stay in the palette.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Public Function SetFocus(ByVal hWnd As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Offsets a point by dDist along angle dAng (radians, measured from +X in the XY plane) and
    ''' keeps Z. For example, (10,0,5) at angle π/2 and distance 3 gives about (10,3,5). The
    ''' function has no declared return type, so callers receive the Point3d as Object and rely on
    ''' late binding to use it.
    ''' </summary>
    Public Function PolarPoint(ByVal pPt As Point3d, ByVal dAng As Double, ByVal dDist As Double)

        Return New Point3d(pPt.X + dDist * Math.Cos(dAng), pPt.Y + dDist * Math.Sin(dAng), pPt.Z)
    End Function

    ''' <summary>
    ''' Scans the layer table for the record whose id equals the database's current layer (CLAYER).
    ''' It records that layer's name in strLejer and clears its hidden, locked and off flags. Every
    ''' layer record is opened for write during the scan. The String return type turns the Boolean
    ''' results into the text "True" or "False".
    ''' </summary>
    Function lejer() As String


        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Gssoft.Gscad.DatabaseServices.Database = dokument.Database

        Dim lejeri As Gssoft.Gscad.DatabaseServices.ObjectId = db.Clayer

        Using tt As Gssoft.Gscad.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim lt As Gssoft.Gscad.DatabaseServices.LayerTable = tt.GetObject(db.LayerTableId, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)
            For Each id As Gssoft.Gscad.DatabaseServices.ObjectId In lt
                Dim r As Gssoft.Gscad.DatabaseServices.LayerTableRecord = tt.GetObject(id, Gssoft.Gscad.DatabaseServices.OpenMode.ForWrite)
                ' Only the current layer can match, so at most one record is changed and the scan
                ' stops there. If the loop ends without a match, the result is False.
                If (id = lejeri) Then
                    strLejer = r.Name
                    r.IsHidden = False
                    r.IsLocked = False
                    r.IsOff = False
                    tt.Commit()
                    Return True
                End If
            Next
            Return False
        End Using

    End Function

    ''' <summary>
    ''' Switches the hover tooltip on by subscribing the XData tooltip handler to the PointMonitor
    ''' event of the active document's editor. The subscription belongs to that one document.
    ''' Calling this twice subscribes the handler twice, so each call needs a matching GASI_ROLLOVER
    ''' on the same document.
    ''' </summary>
    Function UKLJUCI_ROLLOVER()

        ' Focus goes back to the CAD main window first, so that cursor input over the drawing
        ' reaches the editor and not the palette.
        SetFocus(Gssoft.Gscad.ApplicationServices.Core.Application.MainWindow.Handle)

        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        AddHandler dokument.Editor.PointMonitor, AddressOf XDataToolTip.AppExtension.Editor_PointMonitorXData

        Return True

    End Function


    ''' <summary>
    ''' Inverse of UKLJUCI_ROLLOVER. RemoveHandler removes one subscription from the document that
    ''' is active now. If a different document was active when the handler was added, this call does
    ''' nothing to that earlier subscription.
    ''' </summary>
    Function GASI_ROLLOVER()
        SetFocus(Gssoft.Gscad.ApplicationServices.Core.Application.MainWindow.Handle)

        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        RemoveHandler dokument.Editor.PointMonitor, AddressOf XDataToolTip.AppExtension.Editor_PointMonitorXData
        Return True
    End Function

    ''' <summary>
    ''' Inserts one connector block at insertna_tocka, rotated by rotacija radians. It finds the
    ''' catalogue line that matches the palette's DN in Opis.csv and loads the DWG with that code
    ''' from disk as a block definition. It then adds a uniformly scaled reference tagged with
    ''' SILENTDB20 XData, which specifikacija later counts. Finally it moves the definition's
    ''' entities to layer 0 or hides them.
    ''' </summary>
    Sub ubaci_spoj(ByVal insertna_tocka As Point3d, ByVal rotacija As Double)

        'definiranje izvornih jedinica (mm)
        Dim koordinatni_sustav As Object = Gssoft.Gscad.ApplicationServices.Core.Application.GetSystemVariable("INSUNITS")
        ' INSUNITS is forced to 4 (millimetres) while the DWG is brought in. The original value
        ' saved in koordinatni_sustav is written back after the transaction, so the user's setting
        ' survives the insert, also one that fails once the drawing is to be read.
        Gssoft.Gscad.ApplicationServices.Core.Application.SetSystemVariable("INSUNITS", 4)

        'dohvat trenutnog dokumenta
        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim baza As Gssoft.Gscad.DatabaseServices.Database = dokument.Database
        Dim ed As Gssoft.Gscad.EditorInput.Editor = dokument.Editor

        ' Fallback catalogue values, used unchanged when no CSV line matches the selected DN.
        Dim sifra_cijevi As String = "363.771.16.1"
        Dim dn_cijevi As String = "DN56"
        Dim naziv_cijevi As String = "DN56"
        Dim lokacija_opisa As String = ROOT_FOLDER & "Spojevi\SP1\Opis.csv"


        ' Folder choice: RadioButton6 picks SP1, otherwise SS1 is used. A DN60 selection always
        ' uses SP1, whatever the radio button says. ROOT_FOLDER is joined to the rest of the path
        ' directly, so it must end with a path separator.
        If MYPALLETEWD.RadioButton6.Checked = True Then

            lokacija_opisa = ROOT_FOLDER & "Spojevi\SP1\Opis.csv"

        Else

            lokacija_opisa = ROOT_FOLDER & "Spojevi\SS1\Opis.csv"

        End If

        If MYPALLETEWD.Button14.Text = "DN60" Then

            lokacija_opisa = ROOT_FOLDER & "Spojevi\SP1\Opis.csv"

        End If


        ' File.OpenText throws when the chosen Opis.csv does not exist, and then nothing is added
        ' to the drawing. Each line is split on commas: column 0 holds the catalogue code, column
        ' 1 the name with '$' standing in for commas, and column 3 the DN number without the "DN"
        ' prefix.
        Dim sr As StreamReader = File.OpenText(lokacija_opisa)


        Dim linija As String, sifra_l As String, naziv_l As String

        Dim temp_niz() As String


        While Not sr.Peek() < 0
            linija = sr.ReadLine()


            ' Lines without a comma are skipped. The loop does not stop at the first match, so
            ' when several lines share the DN, the last one wins. For example, with Button14
            ' showing "DN75", the line "A,Name,x,75" sets code A, DN75 and name Name.
            If InStr(1, linija, ",") <> 0 Then

                temp_niz = linija.Split(",")

                If MYPALLETEWD.Button14.Text = "DN" & temp_niz(3) Then

                    sifra_cijevi = temp_niz(0)
                    dn_cijevi = "DN" & temp_niz(3)
                    naziv_cijevi = temp_niz(1)

                End If

            End If

        End While
        sr.Close()


        '____________________________________UČITAVANJE BLOKA S DISKA U CRTEŽ
        sifra_l = ROOT_FOLDER & "Spojevi\SP1\" & sifra_cijevi & "_L.dwg"
        ' The DWG file name is the catalogue code plus a suffix: SP1 files end in _L.dwg and SS1
        ' files in _G.dwg. So code X in SS1 loads ROOT_FOLDER & "Spojevi\SS1\X_G.dwg". A DN60
        ' selection again forces the SP1 form.
        If MYPALLETEWD.RadioButton6.Checked = True Then

            sifra_l = ROOT_FOLDER & "Spojevi\SP1\" & sifra_cijevi & "_L.dwg"

        Else

            sifra_l = ROOT_FOLDER & "Spojevi\SS1\" & sifra_cijevi & "_G.dwg"

        End If

        If MYPALLETEWD.Button14.Text = "DN60" Then

            sifra_l = ROOT_FOLDER & "Spojevi\SP1\" & sifra_cijevi & "_L.dwg"

        End If


        naziv_l = ""
        Dim blokId As ObjectId

        ' A side database with no document holds the DWG read from disk. It is disposed at the end
        ' of the outer Using, after Insert has taken its content into the active drawing.
        Try
            Using db As Gssoft.Gscad.DatabaseServices.Database = New Gssoft.Gscad.DatabaseServices.Database(False, True)

                db.ReadDwgFile(sifra_l, System.IO.FileShare.Read, True, Nothing)
                Using tr As Gssoft.Gscad.DatabaseServices.Transaction = dokument.TransactionManager.StartTransaction()
                    ' The block is named after the file name without folder or extension, for example
                    ' "X_G" for ...\X_G.dwg. Passing True as Insert's last argument keeps the side
                    ' database intact.
                    Dim blockName As String = Gssoft.Gscad.DatabaseServices.SymbolUtilityServices.GetBlockNameFromInsertPathName(sifra_l)
                    naziv_l = blockName
                    blokId = baza.Insert(blockName, db, True)
                    ' A null id ends the routine before any reference is created. The transaction is
                    ' then disposed without a commit.
                    If blokId.IsNull Then
                        ed.WriteMessage(vbLf & "Failed to insert block")
                        Return
                    End If
                    Dim br As Gssoft.Gscad.DatabaseServices.BlockTableRecord = tr.GetObject(baza.CurrentSpaceId, Gssoft.Gscad.DatabaseServices.OpenMode.ForWrite)
                    ' The reference is built at the origin and moved to insertna_tocka only after it
                    ' is in the database. The identity transform below leaves it where it is.
                    Dim bref As New Gssoft.Gscad.DatabaseServices.BlockReference(New Gssoft.Gscad.Geometry.Point3d(0, 0, 0), blokId)

                    Dim mtx As Gssoft.Gscad.Geometry.Matrix3d = Gssoft.Gscad.Geometry.Matrix3d.Identity

                    ' Apply the transformation matrix to the
                    ' BlockReference object
                    bref.TransformBy(mtx)

                    Dim scale As Gssoft.Gscad.Geometry.Scale3d

                    'povecavanje
                    scale = New Scale3d(skala, skala, skala)
                    ' skala applies equally on all three axes. The same factor also scales the labels
                    ' drawn by ispis_teksta.
                    bref.ScaleFactors = scale

                    ' Check if the 'SILENTDB20' app name exists, add it if it
                    ' doesn't
                    Dim dt As Gssoft.Gscad.DatabaseServices.RegAppTable = tr.GetObject(baza.RegAppTableId, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)
                    ' XData can only be attached under a registered application name. SILENTDB20 is
                    ' therefore added to the RegApp table the first time it is used in a drawing, and
                    ' specifikacija repeats the same check.
                    If Not dt.Has("SILENTDB20") Then
                        dt.UpgradeOpen()
                        Dim rat As Gssoft.Gscad.DatabaseServices.RegAppTableRecord = New Gssoft.Gscad.DatabaseServices.RegAppTableRecord()
                        rat.Name = "SILENTDB20"
                        dt.Add(rat)
                        tr.AddNewlyCreatedDBObject(rat, True)
                    End If


                    '_____________________________________________________________________XDATA UNOS_________________________________


                    Dim sustav As String = "cm"


                    ' Unit tag written into the XData. It defaults to cm, RadioButton4 gives
                    ' mm and RadioButton5 gives cm. specifikacija uses this tag to convert
                    ' stored lengths to metres.
                    If MYPALLETEWD.RadioButton4.Checked = True Then

                        sustav = "mm"

                    End If

                    If MYPALLETEWD.RadioButton5.Checked = True Then

                        sustav = "cm"

                    End If

                    ' Restores the commas that the CSV encodes as '$' inside names, because
                    ' the file itself is split on commas.
                    naziv_cijevi = naziv_cijevi.Replace("$", ",")


                    ' Eleven fixed positions that specifikacija reads by index: 0 is the
                    ' application name, 1 the code, 2 the DN, 3 the name, 4 the unit and 5 the
                    ' length, with 6 to 10 holding further fields. A connector writes "-" at
                    ' position 5, and that is what makes specifikacija count it as one piece
                    ' instead of adding a length.
                    Dim values(10) As Gssoft.Gscad.DatabaseServices.TypedValue
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1001, "SILENTDB20"), 0)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, sifra_cijevi), 1)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, dn_cijevi), 2)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, naziv_cijevi), 3)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, sustav), 4)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, "-"), 5)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, "-"), 6)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, "-"), 7)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, "-"), 8)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, "-"), 9)
                    values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1000, "-"), 10)


                    Dim rb As Gssoft.Gscad.DatabaseServices.ResultBuffer = New Gssoft.Gscad.DatabaseServices.ResultBuffer(values)
                    ' XData is set before the reference is appended, so the entity enters the
                    ' database already tagged and the selection filter in specifikacija can
                    ' find it.
                    bref.XData = rb
                    br.AppendEntity(bref)

                    ' Applied after appending, so the reference takes the drawing's current
                    ' layer, colour and other defaults.
                    bref.SetDatabaseDefaults()


                    tr.AddNewlyCreatedDBObject(bref, True)

                    ' Position and rotation are set last. The rotation is in radians about the
                    ' insertion point.
                    bref.Position = insertna_tocka


                    bref.Rotation = rotacija


                    ' This edits the shared block definition, not just this reference, so
                    ' every reference to the same block is affected. Entities on layer
                    ' CP_NOPRINT are made invisible. Every other entity is moved to layer 0,
                    ' so it is displayed with the layer properties of the reference that shows
                    ' it.
                    Using btr As Gssoft.Gscad.DatabaseServices.BlockTableRecord = bref.BlockTableRecord.GetObject(OpenMode.ForWrite)
                        For Each subObjId As ObjectId In btr
                            Dim subEnt As Entity = subObjId.GetObject(OpenMode.ForWrite)
                            If subEnt.Layer = "CP_NOPRINT" Then
                                subEnt.Visible = False
                            Else
                                subEnt.Layer = "0"
                            End If
                        Next
                    End Using


                    ' The commit makes the definition, the reference, its XData and the RegApp
                    ' entry permanent together.
                    tr.Commit()
                    tr.Dispose()

                End Using

            End Using

        Finally
            ' Puts back the INSUNITS value that was saved before the insert.
            Gssoft.Gscad.ApplicationServices.Core.Application.SetSystemVariable("INSUNITS", koordinatni_sustav)
        End Try


    End Sub

    ''' <summary>
    ''' Labels a pipe run centred on pozicija with direction kut (radians). One text gives the
    ''' length as "L=…m", and the other repeats Button14's caption, the selected DN. Both are
    ''' centred on the run and offset across it, so they sit on opposite sides of the pipe. For
    ''' directions that would show upside down, the text is turned by π so it reads left to right.
    ''' </summary>
    Sub ispis_teksta(ByVal distanca As Double, ByVal pozicija As Point3d, ByVal kut As Double)


        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Gssoft.Gscad.DatabaseServices.Database = dokument.Database


        Using tr As Gssoft.Gscad.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim bt As Gssoft.Gscad.DatabaseServices.BlockTable = tr.GetObject(db.BlockTableId, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)
            ' Labels always go into model space, even when another space is current.
            Dim btr As Gssoft.Gscad.DatabaseServices.BlockTableRecord = tr.GetObject(bt(Gssoft.Gscad.DatabaseServices.BlockTableRecord.ModelSpace), Gssoft.Gscad.DatabaseServices.OpenMode.ForWrite)
            Dim txtPt1 As Point3d
            Dim txtPt2 As Point3d

            Dim ubaceni_blok As String = MYPALLETEWD.Button14.Text

            'definiranje znaka devijacije verzore strane cijevnog oduška (+ ili -)
            Dim odabrana_strana As Integer = 2
            ' Directions from 0 to just past π/2, and from just past 3π/2 to 6.29, read correctly
            ' as they are. Any other angle takes the Else branch, where the text rotation becomes
            ' kut − π; for kut = π that gives 0. Negative angles, and angles of 6.29 or more, also
            ' fall to the Else branch.
            If (kut >= 0 And kut < 1.57227001136936000) Or (kut >= 4.713139768379120 And kut < 6.29) Then
                odabrana_strana = 1
            End If

            If (kut >= 0 And kut < 1.57227001136936000) Or (kut >= 4.713139768379120 And kut < 6.29) Then

                ' The length text sits on the left of the run direction (kut + π/2), half the pipe
                ' width times skala away from the centre line. It is bottom-aligned, so it grows
                ' away from the pipe.
                txtPt1 = PolarPoint(pozicija, Math.PI / 2 + kut, (Sirina_cijevi / 2) * skala)

                Dim distanca_ispis_text As DBText = New DBText()
                distanca_ispis_text.SetDatabaseDefaults(db)
                distanca_ispis_text.AlignmentPoint = txtPt1
                distanca_ispis_text.HorizontalMode = TextHorizontalMode.TextCenter
                distanca_ispis_text.VerticalMode = TextVerticalMode.TextBottom
                distanca_ispis_text.Rotation = kut
                ' Height is 180 drawing units times skala times the palette's NumericUpDown1
                ' value. For example, skala 1 and a value of 1.5 give 270.
                distanca_ispis_text.Height = 180 * skala * Convert.ToDouble(MYPALLETEWD.NumericUpDown1.Value)
                distanca_ispis_text.WidthFactor = 0.8

                ' distanca is read in drawing units. In mm mode it is divided by 1000 and in cm
                ' mode by 100, giving metres, and both results are rounded to two decimals. So
                ' 2456 in mm mode and 245.6 in cm mode both print "L=2.46m". With neither radio
                ' button checked, the mm rule applies.
                Dim brojka As Decimal = Math.Round(distanca / 1000, 2)

                If MYPALLETEWD.RadioButton4.Checked = True Then

                    brojka = Math.Round(distanca / 1000, 2)

                End If

                If MYPALLETEWD.RadioButton5.Checked = True Then

                    brojka = Math.Round(distanca / 100, 2)

                End If

                distanca_ispis_text.TextString = "L=" & brojka.ToString & "m"
                btr.AppendEntity(distanca_ispis_text)
                tr.AddNewlyCreatedDBObject(distanca_ispis_text, True)

                ' The DN text goes on the right-hand side (kut − π/2) and is top-aligned. Beyond
                ' half the pipe width it leaves an extra gap of 4 × skala × NumericUpDown1.
                txtPt2 = PolarPoint(pozicija, -Math.PI / 2 + kut, ((Sirina_cijevi / 2) * skala) + ((4 * skala) * Convert.ToDouble(MYPALLETEWD.NumericUpDown1.Value)))

                Dim ubaceni_blok_ispis_text As DBText = New DBText()
                ubaceni_blok_ispis_text.SetDatabaseDefaults(db)
                ubaceni_blok_ispis_text.AlignmentPoint = txtPt2
                ubaceni_blok_ispis_text.HorizontalMode = TextHorizontalMode.TextCenter
                ubaceni_blok_ispis_text.VerticalMode = TextVerticalMode.TextTop
                ubaceni_blok_ispis_text.Rotation = kut
                ubaceni_blok_ispis_text.Height = 180 * skala * Convert.ToDouble(MYPALLETEWD.NumericUpDown1.Value)
                ubaceni_blok_ispis_text.WidthFactor = 0.8
                ubaceni_blok_ispis_text.TextString = ubaceni_blok


                btr.AppendEntity(ubaceni_blok_ispis_text)
                tr.AddNewlyCreatedDBObject(ubaceni_blok_ispis_text, True)

            Else

                ' Flipped case: with the text turned by π, the right-hand side (kut − π/2) shows
                ' above the run, so the length goes there, bottom-aligned. The DN text goes to the
                ' left-hand side, top-aligned.
                txtPt1 = PolarPoint(pozicija, -Math.PI / 2 + kut, (Sirina_cijevi / 2) * skala)


                Dim distanca_ispis_text As DBText = New DBText()
                distanca_ispis_text.SetDatabaseDefaults(db)
                distanca_ispis_text.AlignmentPoint = txtPt1
                distanca_ispis_text.HorizontalMode = TextHorizontalMode.TextCenter
                distanca_ispis_text.VerticalMode = TextVerticalMode.TextBottom
                distanca_ispis_text.Rotation = kut - Math.PI
                distanca_ispis_text.Height = 180 * skala * Convert.ToDouble(MYPALLETEWD.NumericUpDown1.Value)
                distanca_ispis_text.WidthFactor = 0.8


                Dim brojka As Decimal = Math.Round(distanca / 1000, 2)

                If MYPALLETEWD.RadioButton4.Checked = True Then

                    brojka = Math.Round(distanca / 1000, 2)

                End If

                If MYPALLETEWD.RadioButton5.Checked = True Then

                    brojka = Math.Round(distanca / 100, 2)

                End If

                distanca_ispis_text.TextString = "L=" & brojka.ToString & "m"
                btr.AppendEntity(distanca_ispis_text)
                tr.AddNewlyCreatedDBObject(distanca_ispis_text, True)

                txtPt2 = PolarPoint(pozicija, Math.PI / 2 + kut, ((Sirina_cijevi / 2) * skala) + ((4 * skala) * Convert.ToDouble(MYPALLETEWD.NumericUpDown1.Value)))

                Dim ubaceni_blok_ispis_text As DBText = New DBText()
                ubaceni_blok_ispis_text.SetDatabaseDefaults(db)
                ubaceni_blok_ispis_text.AlignmentPoint = txtPt2
                ubaceni_blok_ispis_text.HorizontalMode = TextHorizontalMode.TextCenter
                ubaceni_blok_ispis_text.VerticalMode = TextVerticalMode.TextTop
                ubaceni_blok_ispis_text.Rotation = kut - Math.PI
                ubaceni_blok_ispis_text.Height = 180 * skala * Convert.ToDouble(MYPALLETEWD.NumericUpDown1.Value)
                ubaceni_blok_ispis_text.WidthFactor = 0.8
                ubaceni_blok_ispis_text.TextString = ubaceni_blok

                btr.AppendEntity(ubaceni_blok_ispis_text)
                tr.AddNewlyCreatedDBObject(ubaceni_blok_ispis_text, True)
            End If

            tr.Commit()
            tr.Dispose()
        End Using

        ' Focus returns to the main window after drawing, so the user can carry on in the command
        ' line.
        SetFocus(Gssoft.Gscad.ApplicationServices.Core.Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' Creates layer ime_l with ACI colour BOJA_IME_L when it is missing. An existing layer keeps
    ''' its colour and other settings, because nothing is written in that case. Always returns True,
    ''' whether the layer was created or already existed.
    ''' </summary>
    Function kreiraj_lejer(ByVal ime_l As String, ByVal BOJA_IME_L As Integer)
        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Gssoft.Gscad.DatabaseServices.Database = dokument.Database

        Using tr As Gssoft.Gscad.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim lt As Gssoft.Gscad.DatabaseServices.LayerTable = tr.GetObject(db.LayerTableId, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)

            If Not lt.Has(ime_l) Then

                lt.UpgradeOpen()
                Dim ltr As Gssoft.Gscad.DatabaseServices.LayerTableRecord = New Gssoft.Gscad.DatabaseServices.LayerTableRecord()
                ltr.Name = ime_l

                ' ColorMethod.ByAci takes an AutoCAD Color Index value, for example 1 for red.
                ltr.Color = Gssoft.Gscad.Colors.Color.FromColorIndex(Gssoft.Gscad.Colors.ColorMethod.ByAci, BOJA_IME_L)

                lt.Add(ltr)
                db.TransactionManager.AddNewlyCreatedDBObject(ltr, True)

                ' The commit happens only when a layer was added. Otherwise the transaction, which
                ' only read the table, is discarded at the end of the Using.
                tr.Commit()

            End If

        End Using
        Return True
    End Function
    ''' <summary>
    ''' Makes layer ime_l usable again: visible, unlocked, on and, unless it is the current layer,
    ''' thawed. Returns True once the matching record has been updated, and False when the scan
    ''' finds no record with that id.
    ''' </summary>
    Function provjera_SP_lejera(ByVal ime_l As String)

        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Gssoft.Gscad.DatabaseServices.Database = dokument.Database


        Using tr As Gssoft.Gscad.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim lt As Gssoft.Gscad.DatabaseServices.LayerTable = tr.GetObject(db.LayerTableId, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)
            For Each id As Gssoft.Gscad.DatabaseServices.ObjectId In lt
                Dim r As Gssoft.Gscad.DatabaseServices.LayerTableRecord = tr.GetObject(id, Gssoft.Gscad.DatabaseServices.OpenMode.ForWrite)
                ' lt.Item looks the layer up by name, and the loop finds the record with that id.
                ' The current layer cannot be frozen, so IsFrozen is only changed on other layers.
                If (id = lt.Item(ime_l)) Then
                    r.IsHidden = False
                    r.IsLocked = False
                    If id <> db.Clayer Then r.IsFrozen = False
                    r.IsOff = False
                    ' The commit inside the loop keeps the flag changes. The False path never
                    ' changes a record, so leaving its transaction uncommitted loses nothing.
                    tr.Commit()
                    tr.Dispose()
                    Return True
                End If
            Next
            Return False
        End Using

    End Function

    ''' <summary>
    ''' Builds the bill of materials. It loads every catalogue line from 42 Opis.csv files into the
    ''' parallel katalog_* lists and reads the SILENTDB20 XData of the user's selection into the
    ''' parallel crtez_* lists. It then sums lengths and piece counts per catalogue code and asks
    ''' for the table's top-left corner. Three sections are drawn downward from that corner: indices
    ''' 0–6 listed by length, 7 to Count−55 by count, and the last 54 entries by count.
    ''' </summary>
    Sub specifikacija()
        ' One holder for each XData position from 1 to 10, refilled from every tagged reference
        ' that is read.
        Dim sifra_cijevi As String = "0"
        Dim promjer As String = "0"
        Dim naziv_cijevi As String = "0"
        Dim sustav As String = "0"
        Dim duljina_cijevi As String = "0"
        Dim pozicija As String = "0"
        Dim kol As String = "0"
        Dim geber As String = "0"
        Dim opis_cijevi As String = "0"
        Dim novi_oduska As String = "0"

        ' Parallel lists: index k in each crtez_* list describes the k-th tagged block reference
        ' found in the selection.
        Dim crtez_sifra As New List(Of String)
        Dim crtez_dn As New List(Of String)
        Dim crtez_naziv As New List(Of String)
        Dim crtez_duljina As New List(Of Double)
        Dim crtez_sustav As New List(Of String)
        Dim crtez_komada As New List(Of Double)

        ' Parallel catalogue lists: index k in each list describes the same CSV line.
        ' katalog_komada and katalog_duljina start at 0 and collect the totals.
        Dim katalog_sifra As New List(Of String)
        Dim katalog_dn As New List(Of String)
        Dim katalog_naziv As New List(Of String)
        Dim katalog_duljina As New List(Of Double)
        Dim katalog_oznaka As New List(Of String)
        Dim katalog_komada As New List(Of Double)


        Dim lokacija_opisa As String = ROOT_FOLDER & "Cijev\C1\Opis.csv"

        ' The fixed order of these 42 files fixes the catalogue index of every line, and the three
        ' table sections below depend on those indices. Reordering the files, or adding one, moves
        ' the section boundaries.
        For i As Integer = 0 To 41
            If i = 0 Then lokacija_opisa = ROOT_FOLDER & "Cijev\C1\Opis.csv"
            If i = 1 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K115\Opis.csv"
            If i = 2 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K130\Opis.csv"
            If i = 3 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K145\Opis.csv"
            If i = 4 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K167\Opis.csv"
            If i = 5 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K3\Opis.csv"
            If i = 6 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K5\Opis.csv"
            If i = 7 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K7\Opis.csv"
            If i = 8 Then lokacija_opisa = ROOT_FOLDER & "Koljena\K9\Opis.csv"
            If i = 9 Then lokacija_opisa = ROOT_FOLDER & "Koljena\OFF1\Opis.csv"
            If i = 10 Then lokacija_opisa = ROOT_FOLDER & "Racve\R1\Opis.csv"
            If i = 11 Then lokacija_opisa = ROOT_FOLDER & "Racve\R3\Opis.csv"
            If i = 12 Then lokacija_opisa = ROOT_FOLDER & "Racve\R5\Opis.csv"
            If i = 13 Then lokacija_opisa = ROOT_FOLDER & "Racve\R7\Opis.csv"
            If i = 14 Then lokacija_opisa = ROOT_FOLDER & "Kutne racve\RL1\Opis.csv"
            If i = 15 Then lokacija_opisa = ROOT_FOLDER & "Kutne racve\RL2\Opis.csv"
            If i = 16 Then lokacija_opisa = ROOT_FOLDER & "Lucne racve\LR1\Opis.csv"
            If i = 17 Then lokacija_opisa = ROOT_FOLDER & "Lucne racve\LR3\Opis.csv"
            If i = 18 Then lokacija_opisa = ROOT_FOLDER & "Lucne racve\LR4\Opis.csv"
            If i = 19 Then lokacija_opisa = ROOT_FOLDER & "Kombinirane racve\KK1\Opis.csv"
            If i = 20 Then lokacija_opisa = ROOT_FOLDER & "Kombinirane racve\KK2\Opis.csv"
            If i = 21 Then lokacija_opisa = ROOT_FOLDER & "Kombinirane racve\KK3\Opis.csv"
            If i = 22 Then lokacija_opisa = ROOT_FOLDER & "Paralelne racve\PR1\Opis.csv"
            If i = 23 Then lokacija_opisa = ROOT_FOLDER & "Dvostruke racve\DL1\Opis.csv"
            If i = 24 Then lokacija_opisa = ROOT_FOLDER & "Dvostruke racve\KOR1\Opis.csv"
            If i = 25 Then lokacija_opisa = ROOT_FOLDER & "Redukcije\RED1\Opis.csv"
            If i = 26 Then lokacija_opisa = ROOT_FOLDER & "Redukcije\RED2\Opis.csv"
            If i = 27 Then lokacija_opisa = ROOT_FOLDER & "Redukcije\RED3\Opis.csv"
            If i = 28 Then lokacija_opisa = ROOT_FOLDER & "Redukcije\RED4\Opis.csv"
            If i = 29 Then lokacija_opisa = ROOT_FOLDER & "Revizije\REV1\Opis.csv"
            If i = 30 Then lokacija_opisa = ROOT_FOLDER & "Prikljucci\PK901\Opis.csv"
            If i = 31 Then lokacija_opisa = ROOT_FOLDER & "Prikljucci\PK902\Opis.csv"
            If i = 32 Then lokacija_opisa = ROOT_FOLDER & "Prikljucci\PK903\Opis.csv"
            If i = 33 Then lokacija_opisa = ROOT_FOLDER & "Prikljucci\PK904\Opis.csv"
            If i = 34 Then lokacija_opisa = ROOT_FOLDER & "Prikljucci\PK905\Opis.csv"
            If i = 35 Then lokacija_opisa = ROOT_FOLDER & "Prikljucci\PNSR\Opis.csv"
            If i = 36 Then lokacija_opisa = ROOT_FOLDER & "Spojevi\DNS1\Opis.csv"
            If i = 37 Then lokacija_opisa = ROOT_FOLDER & "Spojevi\DSRV1\Opis.csv"
            If i = 38 Then lokacija_opisa = ROOT_FOLDER & "Spojevi\PSS1\Opis.csv"
            If i = 39 Then lokacija_opisa = ROOT_FOLDER & "Spojevi\RP1\Opis.csv"
            If i = 40 Then lokacija_opisa = ROOT_FOLDER & "Spojevi\SP1\Opis.csv"
            If i = 41 Then lokacija_opisa = ROOT_FOLDER & "Spojevi\SS1\Opis.csv"

            ' File.OpenText throws if any listed file is missing, which ends the command before
            ' the user is asked to select anything.
            Dim sr As StreamReader = File.OpenText(lokacija_opisa)

            Dim linija As String
            Dim temp_niz() As String


            While Not sr.Peek() < 0
                linija = sr.ReadLine()

                ' Same CSV layout as in ubaci_spoj: column 0 is the code, column 1 the name and
                ' column 3 the DN number. Lines without a comma are skipped, and lines with a
                ' repeated code become separate catalogue entries.
                If InStr(1, linija, ",") <> 0 Then

                    temp_niz = linija.Split(",")
                    ' Names are stored with commas restored, the same way ubaci_spoj writes them
                    ' into XData, although matching below uses only the code.
                    temp_niz(1) = temp_niz(1).Replace("$", ",")
                    katalog_sifra.Add(temp_niz(0))
                    katalog_dn.Add("DN" & temp_niz(3))
                    katalog_naziv.Add(temp_niz(1))
                    katalog_oznaka.Add("0")
                    katalog_komada.Add(0)
                    katalog_duljina.Add(0)

                End If

            End While
            sr.Close()

        Next


        Dim dokument As Gssoft.Gscad.ApplicationServices.Document = Gssoft.Gscad.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Gssoft.Gscad.DatabaseServices.Database = dokument.Database
        ' The filter keeps only objects that carry XData under the application name SILENTDB20.
        Dim values() As Gssoft.Gscad.DatabaseServices.TypedValue = New Gssoft.Gscad.DatabaseServices.TypedValue(0) {}
        values.SetValue(New Gssoft.Gscad.DatabaseServices.TypedValue(1001, "SILENTDB20"), 0)
        Dim filter As Gssoft.Gscad.EditorInput.SelectionFilter = New Gssoft.Gscad.EditorInput.SelectionFilter(values)


        Dim res As Gssoft.Gscad.EditorInput.PromptSelectionResult = dokument.Editor.GetSelection(filter)
        ' A cancelled or empty selection leaves the drawing untouched, and the catalogue loaded
        ' above is discarded.
        If res.Status <> Gssoft.Gscad.EditorInput.PromptStatus.OK Then
            Return
        End If
        Using tr As Gssoft.Gscad.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim ss As Gssoft.Gscad.EditorInput.SelectionSet = res.Value
            Dim bt As Gssoft.Gscad.DatabaseServices.BlockTable = tr.GetObject(db.BlockTableId, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)
            Dim btr As Gssoft.Gscad.DatabaseServices.BlockTableRecord = tr.GetObject(bt(Gssoft.Gscad.DatabaseServices.BlockTableRecord.ModelSpace), Gssoft.Gscad.DatabaseServices.OpenMode.ForWrite)
            ' Only the selected ids are examined, so nothing else in the drawing adds to the
            ' totals.
            Dim ids As Gssoft.Gscad.DatabaseServices.ObjectIdCollection = New Gssoft.Gscad.DatabaseServices.ObjectIdCollection(ss.GetObjectIds())

            For Each id As ObjectId In ids
                Dim ent As Gssoft.Gscad.DatabaseServices.Entity = tr.GetObject(id, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)

                ' Only block references are read; other tagged entities in the selection are
                ' ignored.
                If TypeOf ent Is BlockReference Then

                    Dim bk As BlockReference = ent

                    Dim dt As Gssoft.Gscad.DatabaseServices.RegAppTable = tr.GetObject(db.RegAppTableId, Gssoft.Gscad.DatabaseServices.OpenMode.ForRead)
                    If Not dt.Has("SILENTDB20") Then
                        dt.UpgradeOpen()
                        Dim rat As Gssoft.Gscad.DatabaseServices.RegAppTableRecord = New Gssoft.Gscad.DatabaseServices.RegAppTableRecord()
                        rat.Name = "SILENTDB20"
                        dt.Add(rat)
                        tr.AddNewlyCreatedDBObject(rat, True)
                    End If

                    Dim counter As Integer = 0
                    ' XData comes back in the order ubaci_spoj wrote it, so the counter maps
                    ' positions to fields: 1 code, 2 DN, 3 name, 4 unit, 5 length and 6 to 10 the
                    ' remaining fields. Position 0, the application name, is skipped.
                    Dim rb As Gssoft.Gscad.DatabaseServices.ResultBuffer = bk.GetXDataForApplication("SILENTDB20")

                    For Each tv As Gssoft.Gscad.DatabaseServices.TypedValue In rb

                        If counter = 1 Then

                            sifra_cijevi = tv.Value.ToString

                        End If

                        If counter = 2 Then

                            promjer = tv.Value.ToString

                        End If

                        If counter = 3 Then

                            naziv_cijevi = tv.Value.ToString

                        End If

                        If counter = 4 Then

                            sustav = tv.Value.ToString

                        End If

                        If counter = 5 Then

                            duljina_cijevi = tv.Value.ToString

                        End If

                        If counter = 6 Then

                            pozicija = tv.Value.ToString

                        End If

                        If counter = 7 Then

                            kol = tv.Value.ToString

                        End If

                        If counter = 8 Then

                            geber = tv.Value.ToString

                        End If

                        If counter = 9 Then

                            opis_cijevi = tv.Value.ToString

                        End If

                        If counter = 10 Then

                            novi_oduska = tv.Value.ToString

                        End If

                        counter = counter + 1

                    Next

                    ' kreiranje popisa cijevi
                    If duljina_cijevi = "-" Then

                        ' A "-" length marks a connector or fitting: it counts as one piece and
                        ' adds no length.
                        crtez_sifra.Add(sifra_cijevi)
                        crtez_dn.Add(promjer)
                        crtez_naziv.Add(naziv_cijevi)
                        crtez_sustav.Add(sustav)
                        crtez_komada.Add(1)
                        crtez_duljina.Add(0)

                    Else

                        ' Otherwise the item carries a length. It adds no pieces, and its length
                        ' is converted to metres using its unit tag: "2450" with "mm" becomes
                        ' 2.45, and "245" with "cm" also becomes 2.45. Any other unit tag leaves
                        ' the number as stored.
                        crtez_sifra.Add(sifra_cijevi)
                        crtez_dn.Add(promjer)
                        crtez_naziv.Add(naziv_cijevi)
                        crtez_sustav.Add(sustav)
                        crtez_komada.Add(0)

                        If sustav = "cm" Then
                            ' duljina_cijevi is a String, so the multiplication converts it to a
                            ' number and the product back to text. crtez_duljina.Add then converts
                            ' that text to Double.
                            duljina_cijevi = duljina_cijevi * 0.01
                        End If

                        If sustav = "mm" Then
                            duljina_cijevi = duljina_cijevi * 0.001
                        End If

                        crtez_duljina.Add(duljina_cijevi)

                    End If


                End If

            Next


            ' The table is drawn to the right of and downward from the picked point.
            Dim pp As Gssoft.Gscad.EditorInput.PromptPointOptions = New Gssoft.Gscad.EditorInput.PromptPointOptions("")
            pp.Message = vbLf & "Oznacite gornju lijevu tocku tablice (ili pritisnite ESC za izlaz): "

            Dim treba_li_ovo As Gssoft.Gscad.EditorInput.PromptPointResult = dokument.Editor.GetPoint(pp)

            Dim pointResult As Point3d = treba_li_ovo.Value
            ' Z is dropped so the whole table lies in the XY plane at elevation 0.
            pointResult = New Point3d(pointResult.X, pointResult.Y, 0)


            ' Escape ends the command before any table entity is added, so nothing is committed.
            If treba_li_ovo.Status = Gssoft.Gscad.EditorInput.PromptStatus.Cancel Then
                tr.Dispose()
                Return
            End If

            ' Each selected item is added to every catalogue entry with the same code. For
            ' example, two pipes with code C measuring 2.45 m and 1.2 m give that entry a length
            ' of 3.65 and a count of 0. A code that is not in the catalogue never appears in the
            ' table.
            For i As Integer = 0 To katalog_sifra.Count - 1
                For j As Integer = 0 To crtez_sifra.Count - 1
                    If katalog_sifra(i) = crtez_sifra(j) Then

                        katalog_komada(i) = katalog_komada(i) + crtez_komada(j)
                        katalog_duljina(i) = katalog_duljina(i) + crtez_duljina(j)

                    End If
                Next
            Next


            ' One Line variable is reused for every border; each new Line is appended before the
            ' variable is overwritten.
            Dim crta As Gssoft.Gscad.DatabaseServices.Line
            Dim aa As Integer = 1


            'duzinska linija
            If MYPALLETEWD.RadioButton4.Checked = True Then

                ' aa scales every table dimension and text height: it is 10 in mm mode and 1 in cm
                ' mode or by default, so one layout serves both units. For example, a row is 50 ×
                ' aa high, which is 500 in an mm drawing.
                aa = 10

            End If

            If MYPALLETEWD.RadioButton5.Checked = True Then

                aa = 1

            End If

            ' pp_counter stays 0 until a section's first row is drawn, so the column headers
            ' appear only once, above that first row. It is reset before each section.
            Dim pp_counter As Integer = 0

            Dim tocka_1 As Point3d
            Dim tocka_2, tocka_3, tocka_4, tocka_5, tocka_6 As Point3d
            Dim tocka_8, tocka_16, tocka_18 As Point3d
            Dim tocka_24 As Point3d

            ' First section: catalogue indices 0 to 6, each listed only when its summed length is
            ' not zero.
            For i As Integer = 0 To 6

                ' The Then branch is empty, so a zero total draws nothing and pointResult stays
                ' where it is.
                If katalog_duljina(i) = 0 Then


                Else

                    ' Each row is 1400 × aa wide and 50 × aa high. This line is its top edge,
                    ' starting at pointResult, which is the row's top-left corner.
                    tocka_1 = PolarPoint(pointResult, 0, 1400 * aa)
                    crta = New Gssoft.Gscad.DatabaseServices.Line(pointResult, tocka_1)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    ' tocka_2 is the row's bottom-left corner, and tocka_3 is the midpoint of its
                    ' left edge. Text is centred 100, 300 and 900 × aa to the right of tocka_3.
                    ' With aa 10, the code sits 1000 to the right of the corner and 250 below it.
                    tocka_2 = PolarPoint(pointResult, 3 * Math.PI / 2, 50 * aa)


                    tocka_3 = PolarPoint(pointResult, 3 * Math.PI / 2, 25 * aa)

                    tocka_4 = PolarPoint(tocka_3, 0, 100 * aa)

                    Dim text79 As DBText = New DBText()
                    text79.SetDatabaseDefaults(db)
                    text79.HorizontalMode = TextHorizontalMode.TextCenter
                    text79.VerticalMode = TextVerticalMode.TextVerticalMid
                    text79.AlignmentPoint = tocka_4
                    text79.Rotation = 0
                    text79.Height = 18 * aa
                    text79.WidthFactor = 0.8
                    text79.TextString = katalog_sifra(i)
                    btr.AppendEntity(text79)
                    tr.AddNewlyCreatedDBObject(text79, True)


                    If pp_counter = 0 Then

                        ' Header text is placed 50 × aa above the cell text, which is 25 × aa
                        ' above the row's top edge and outside the drawn grid.
                        tocka_16 = PolarPoint(tocka_4, 1.57227001136936, 50 * aa)

                        Dim text79_opis As DBText = New DBText()
                        text79_opis.SetDatabaseDefaults(db)
                        text79_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text79_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text79_opis.AlignmentPoint = tocka_16
                        text79_opis.Rotation = 0
                        text79_opis.Height = 18 * aa
                        text79_opis.WidthFactor = 0.8
                        text79_opis.TextString = "Šifra cijevi"
                        btr.AppendEntity(text79_opis)
                        tr.AddNewlyCreatedDBObject(text79_opis, True)

                    End If


                    tocka_5 = PolarPoint(tocka_3, 0, 300 * aa)

                    Dim text81 As DBText = New DBText()
                    text81.SetDatabaseDefaults(db)
                    text81.HorizontalMode = TextHorizontalMode.TextCenter
                    text81.VerticalMode = TextVerticalMode.TextVerticalMid
                    text81.AlignmentPoint = tocka_5
                    text81.Rotation = 0
                    text81.Height = 18 * aa
                    text81.WidthFactor = 0.8
                    ' The summed length is printed in metres as it stands, without rounding.
                    text81.TextString = "L=" & katalog_duljina(i) & " m"
                    btr.AppendEntity(text81)
                    tr.AddNewlyCreatedDBObject(text81, True)

                    If pp_counter = 0 Then

                        tocka_18 = PolarPoint(tocka_5, 1.57227001136936, 50 * aa)

                        Dim text81_opis As DBText = New DBText()
                        text81_opis.SetDatabaseDefaults(db)
                        text81_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text81_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text81_opis.AlignmentPoint = tocka_18
                        text81_opis.Rotation = 0
                        text81_opis.Height = 18 * aa
                        text81_opis.WidthFactor = 0.8
                        text81_opis.TextString = "Duljina cijevi"
                        btr.AppendEntity(text81_opis)
                        tr.AddNewlyCreatedDBObject(text81_opis, True)

                    End If

                    tocka_8 = PolarPoint(tocka_3, 0, 900 * aa)


                    Dim text86 As DBText = New DBText()
                    text86.SetDatabaseDefaults(db)
                    text86.HorizontalMode = TextHorizontalMode.TextCenter
                    text86.VerticalMode = TextVerticalMode.TextVerticalMid
                    text86.AlignmentPoint = tocka_8
                    text86.Rotation = 0
                    text86.Height = 18 * aa
                    text86.WidthFactor = 0.8
                    text86.TextString = katalog_naziv(i)
                    btr.AppendEntity(text86)
                    tr.AddNewlyCreatedDBObject(text86, True)

                    If pp_counter = 0 Then

                        tocka_24 = PolarPoint(tocka_8, 1.57227001136936, 50 * aa)

                        Dim text86_opis As DBText = New DBText()
                        text86_opis.SetDatabaseDefaults(db)
                        text86_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text86_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text86_opis.AlignmentPoint = tocka_24
                        text86_opis.Rotation = 0
                        text86_opis.Height = 18 * aa
                        text86_opis.WidthFactor = 0.8
                        text86_opis.TextString = "Opis"
                        btr.AppendEntity(text86_opis)
                        tr.AddNewlyCreatedDBObject(text86_opis, True)
                        ' Set after the last header, so the rest of this section's rows get no
                        ' headers.
                        pp_counter = 1

                    End If


                    ' The remaining borders are the left, bottom and right edges; the top edge was
                    ' drawn first. Each following row's top edge lies on this row's bottom edge.
                    tocka_6 = PolarPoint(tocka_2, 0, 1400 * aa)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(pointResult, tocka_2)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_2, tocka_6)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_6, tocka_1)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    ' Column dividers at 200 and 400 × aa separate the code, quantity and
                    ' description columns.
                    Dim tocka_9_b As Point3d = PolarPoint(pointResult, 0, 200 * aa)

                    Dim tocka_10_b As Point3d = PolarPoint(tocka_2, 0, 200 * aa)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_9_b, tocka_10_b)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    Dim tocka_11_b As Point3d = PolarPoint(pointResult, 0, 400 * aa)

                    Dim tocka_12_b As Point3d = PolarPoint(tocka_2, 0, 400 * aa)


                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_11_b, tocka_12_b)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    ' The next row starts at this row's bottom-left corner, so rows stack downward
                    ' with no gaps.
                    pointResult = tocka_2

                End If


                ' After index 6, whether or not any rows were drawn, a gap of 100 × aa is left
                ' before the next section.
                If i = 6 Then

                    pointResult = PolarPoint(pointResult, 3 * Math.PI / 2, 100 * aa)

                End If

            Next i


            pp_counter = 0


            ' Second section: indices 7 to Count − 55, each listed when its piece count is not
            ' zero. The row geometry is the same, and the middle column shows the count instead of
            ' a length.
            For i As Integer = 7 To katalog_sifra.Count - 55

                If katalog_komada(i) = 0 Then

                Else

                    tocka_1 = PolarPoint(pointResult, 0, 1400 * aa)
                    crta = New Gssoft.Gscad.DatabaseServices.Line(pointResult, tocka_1)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    tocka_2 = PolarPoint(pointResult, 3 * Math.PI / 2, 50 * aa)


                    tocka_3 = PolarPoint(pointResult, 3 * Math.PI / 2, 25 * aa)

                    tocka_4 = PolarPoint(tocka_3, 0, 100 * aa)

                    Dim text79 As DBText = New DBText()
                    text79.SetDatabaseDefaults(db)
                    text79.HorizontalMode = TextHorizontalMode.TextCenter
                    text79.VerticalMode = TextVerticalMode.TextVerticalMid
                    text79.AlignmentPoint = tocka_4
                    text79.Rotation = 0
                    text79.Height = 18 * aa
                    text79.WidthFactor = 0.8
                    text79.TextString = katalog_sifra(i)
                    btr.AppendEntity(text79)
                    tr.AddNewlyCreatedDBObject(text79, True)


                    If pp_counter = 0 Then

                        tocka_16 = PolarPoint(tocka_4, 1.57227001136936, 50 * aa)

                        Dim text79_opis As DBText = New DBText()
                        text79_opis.SetDatabaseDefaults(db)
                        text79_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text79_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text79_opis.AlignmentPoint = tocka_16
                        text79_opis.Rotation = 0
                        text79_opis.Height = 18 * aa
                        text79_opis.WidthFactor = 0.8
                        ' Only this header text differs from the first section; positions and
                        ' sizes are the same.
                        text79_opis.TextString = "Šifra fazonskih komada"
                        btr.AppendEntity(text79_opis)
                        tr.AddNewlyCreatedDBObject(text79_opis, True)


                    End If


                    tocka_5 = PolarPoint(tocka_3, 0, 300 * aa)

                    Dim text81 As DBText = New DBText()
                    text81.SetDatabaseDefaults(db)
                    text81.HorizontalMode = TextHorizontalMode.TextCenter
                    text81.VerticalMode = TextVerticalMode.TextVerticalMid
                    text81.AlignmentPoint = tocka_5
                    text81.Rotation = 0
                    text81.Height = 18 * aa
                    text81.WidthFactor = 0.8
                    ' The Double count is converted to text implicitly, so 3 prints as "3".
                    text81.TextString = katalog_komada(i)
                    btr.AppendEntity(text81)
                    tr.AddNewlyCreatedDBObject(text81, True)

                    If pp_counter = 0 Then

                        tocka_18 = PolarPoint(tocka_5, 1.57227001136936, 50 * aa)

                        Dim text81_opis As DBText = New DBText()
                        text81_opis.SetDatabaseDefaults(db)
                        text81_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text81_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text81_opis.AlignmentPoint = tocka_18
                        text81_opis.Rotation = 0
                        text81_opis.Height = 18 * aa
                        text81_opis.WidthFactor = 0.8
                        text81_opis.TextString = "Broj komada"
                        btr.AppendEntity(text81_opis)
                        tr.AddNewlyCreatedDBObject(text81_opis, True)

                    End If


                    tocka_8 = PolarPoint(tocka_3, 0, 900 * aa)


                    Dim text86 As DBText = New DBText()
                    text86.SetDatabaseDefaults(db)
                    text86.HorizontalMode = TextHorizontalMode.TextCenter
                    text86.VerticalMode = TextVerticalMode.TextVerticalMid
                    text86.AlignmentPoint = tocka_8
                    text86.Rotation = 0
                    text86.Height = 18 * aa
                    text86.WidthFactor = 0.8
                    text86.TextString = katalog_naziv(i)
                    btr.AppendEntity(text86)
                    tr.AddNewlyCreatedDBObject(text86, True)


                    If pp_counter = 0 Then

                        tocka_24 = PolarPoint(tocka_8, 1.57227001136936, 50 * aa)

                        Dim text86_opis As DBText = New DBText()
                        text86_opis.SetDatabaseDefaults(db)
                        text86_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text86_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text86_opis.AlignmentPoint = tocka_24
                        text86_opis.Rotation = 0
                        text86_opis.Height = 18 * aa
                        text86_opis.WidthFactor = 0.8
                        text86_opis.TextString = "Opis"
                        btr.AppendEntity(text86_opis)
                        tr.AddNewlyCreatedDBObject(text86_opis, True)
                        pp_counter = 1

                    End If

                    tocka_6 = PolarPoint(tocka_2, 0, 1400 * aa)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(pointResult, tocka_2)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_2, tocka_6)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_6, tocka_1)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    Dim tocka_9_b As Point3d = PolarPoint(pointResult, 0, 200 * aa)

                    Dim tocka_10_b As Point3d = PolarPoint(tocka_2, 0, 200 * aa)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_9_b, tocka_10_b)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    Dim tocka_11_b As Point3d = PolarPoint(pointResult, 0, 400 * aa)

                    Dim tocka_12_b As Point3d = PolarPoint(tocka_2, 0, 400 * aa)


                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_11_b, tocka_12_b)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    pointResult = tocka_2

                End If

                ' The section gap is added only when the loop reaches its last index. If Count −
                ' 55 is below 7, the loop body never runs and no gap is left.
                If i = katalog_sifra.Count - 55 Then

                    pointResult = PolarPoint(pointResult, 3 * Math.PI / 2, 100 * aa)

                End If

            Next


            ' PODNOŽJE SPISKA CIJEVI
            pp_counter = 0


            ' Third section: the last 54 catalogue entries, listed by piece count under their own
            ' heading. No gap follows it.
            For i As Integer = katalog_sifra.Count - 54 To katalog_sifra.Count - 1

                ' Only entries with a non-zero count get a row, so entries in this range that have
                ' only a length never appear.
                If katalog_komada(i) = 0 Then

                Else

                    tocka_1 = PolarPoint(pointResult, 0, 1400 * aa)
                    crta = New Gssoft.Gscad.DatabaseServices.Line(pointResult, tocka_1)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    tocka_2 = PolarPoint(pointResult, 3 * Math.PI / 2, 50 * aa)


                    tocka_3 = PolarPoint(pointResult, 3 * Math.PI / 2, 25 * aa)

                    tocka_4 = PolarPoint(tocka_3, 0, 100 * aa)

                    Dim text79 As DBText = New DBText()
                    text79.SetDatabaseDefaults(db)
                    text79.HorizontalMode = TextHorizontalMode.TextCenter
                    text79.VerticalMode = TextVerticalMode.TextVerticalMid
                    text79.AlignmentPoint = tocka_4
                    text79.Rotation = 0
                    text79.Height = 18 * aa
                    text79.WidthFactor = 0.8
                    text79.TextString = katalog_sifra(i)
                    btr.AppendEntity(text79)
                    tr.AddNewlyCreatedDBObject(text79, True)

                    If pp_counter = 0 Then

                        tocka_16 = PolarPoint(tocka_4, 1.57227001136936, 50 * aa)

                        Dim text79_opis As DBText = New DBText()
                        text79_opis.SetDatabaseDefaults(db)
                        text79_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text79_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text79_opis.AlignmentPoint = tocka_16
                        text79_opis.Rotation = 0
                        text79_opis.Height = 18 * aa
                        text79_opis.WidthFactor = 0.8
                        text79_opis.TextString = "Šifra spojnih komada"
                        btr.AppendEntity(text79_opis)
                        tr.AddNewlyCreatedDBObject(text79_opis, True)

                    End If

                    tocka_5 = PolarPoint(tocka_3, 0, 300 * aa)

                    Dim text81 As DBText = New DBText()
                    text81.SetDatabaseDefaults(db)
                    text81.HorizontalMode = TextHorizontalMode.TextCenter
                    text81.VerticalMode = TextVerticalMode.TextVerticalMid
                    text81.AlignmentPoint = tocka_5
                    text81.Rotation = 0
                    text81.Height = 18 * aa
                    text81.WidthFactor = 0.8
                    text81.TextString = katalog_komada(i)
                    btr.AppendEntity(text81)
                    tr.AddNewlyCreatedDBObject(text81, True)

                    If pp_counter = 0 Then

                        tocka_18 = PolarPoint(tocka_5, 1.57227001136936, 50 * aa)

                        Dim text81_opis As DBText = New DBText()
                        text81_opis.SetDatabaseDefaults(db)
                        text81_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text81_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text81_opis.AlignmentPoint = tocka_18
                        text81_opis.Rotation = 0
                        text81_opis.Height = 18 * aa
                        text81_opis.WidthFactor = 0.8
                        text81_opis.TextString = "Broj komada"
                        btr.AppendEntity(text81_opis)
                        tr.AddNewlyCreatedDBObject(text81_opis, True)

                    End If


                    tocka_8 = PolarPoint(tocka_3, 0, 900 * aa)


                    Dim text86 As DBText = New DBText()
                    text86.SetDatabaseDefaults(db)
                    text86.HorizontalMode = TextHorizontalMode.TextCenter
                    text86.VerticalMode = TextVerticalMode.TextVerticalMid
                    text86.AlignmentPoint = tocka_8
                    text86.Rotation = 0
                    text86.Height = 18 * aa
                    text86.WidthFactor = 0.8
                    text86.TextString = katalog_naziv(i)
                    btr.AppendEntity(text86)
                    tr.AddNewlyCreatedDBObject(text86, True)


                    If pp_counter = 0 Then

                        tocka_24 = PolarPoint(tocka_8, 1.57227001136936, 50 * aa)

                        Dim text86_opis As DBText = New DBText()
                        text86_opis.SetDatabaseDefaults(db)
                        text86_opis.HorizontalMode = TextHorizontalMode.TextCenter
                        text86_opis.VerticalMode = TextVerticalMode.TextVerticalMid
                        text86_opis.AlignmentPoint = tocka_24
                        text86_opis.Rotation = 0
                        text86_opis.Height = 18 * aa
                        text86_opis.WidthFactor = 0.8
                        text86_opis.TextString = "Opis"
                        btr.AppendEntity(text86_opis)
                        tr.AddNewlyCreatedDBObject(text86_opis, True)
                        pp_counter = 1

                    End If


                    tocka_6 = PolarPoint(tocka_2, 0, 1400 * aa)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(pointResult, tocka_2)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_2, tocka_6)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_6, tocka_1)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    Dim tocka_9_b As Point3d = PolarPoint(pointResult, 0, 200 * aa)

                    Dim tocka_10_b As Point3d = PolarPoint(tocka_2, 0, 200 * aa)

                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_9_b, tocka_10_b)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    Dim tocka_11_b As Point3d = PolarPoint(pointResult, 0, 400 * aa)

                    Dim tocka_12_b As Point3d = PolarPoint(tocka_2, 0, 400 * aa)


                    crta = New Gssoft.Gscad.DatabaseServices.Line(tocka_11_b, tocka_12_b)
                    crta.SetDatabaseDefaults(db)
                    crta.Visible = True
                    btr.AppendEntity(crta)
                    tr.AddNewlyCreatedDBObject(crta, True)


                    ' Same downward stacking as the earlier sections: the next row's top-left
                    ' corner is this row's bottom-left corner.
                    pointResult = tocka_2

                End If


            Next i


            ' One commit adds the whole table at once. An exception before this point leaves none
            ' of the table in the drawing.
            tr.Commit()
            tr.Dispose()

        End Using

    End Sub

End Module
