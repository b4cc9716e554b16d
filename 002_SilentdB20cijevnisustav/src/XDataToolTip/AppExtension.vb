Imports System.Runtime.InteropServices
Imports Gssoft.Gscad.Windows
Imports Gssoft.Gscad.ApplicationServices
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.EditorInput
Imports Gssoft.Gscad.Geometry
Imports Gssoft.Gscad.Runtime

Namespace XDataToolTip
    ''' <summary>
    ''' Builds the hover tooltip for placed pipe parts. On each cursor sample it takes the topmost
    ''' picked entity path and opens its objects read-only in a transaction. For block references
    ''' that carry "SILENTDB20" extended data, it turns fixed fields into text added to the tooltip.
    ''' Undo recording is turned off and the document locked at the start and both are restored at
    ''' the end, so these paired calls must wrap the whole body. Any failure inside the Try is
    ''' swallowed and leaves the tooltip empty.
    ''' </summary>
    Public Class AppExtension
        Public Shared Sub Editor_PointMonitorXData(sender As Object, e As PointMonitorEventArgs)
            Dim ed As Editor = DirectCast(sender, Editor)
            Dim acDoc As Document = ed.Document
            Dim acCurDb As Database = acDoc.Database
            'To make sure that My code failure does not prevent from showing any tooltips
            'also prevent an extraction of Xdata to create an UndoEvent 
            acCurDb.DisableUndoRecording(True)
            'Lock the document
            Dim docLock As DocumentLock = acDoc.LockDocument()
            ' Stays empty unless a matching block reference is found, so in every other case the
            ' append below adds nothing.
            Dim tmp As String = ""
            Try
                'Check currently entities under cursor
                Dim ents As FullSubentityPath() = e.Context.GetPickedEntities()
                If ents.Length = 0 Then
                    'Ent list is empty, no entities under cursor
                Else
                    'Start a transaction
                    Using AcadTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                        'Let's grab the last pickEnt (the entity that is at the top of entities list)
                        Dim pickEnt As FullSubentityPath = ents.Last()
                        'Get ObjectIds to itss (sub)entity
                        Dim subEntIds As ObjectId() = pickEnt.GetObjectIds()
                        If subEntIds.Length > 0 Then
                            For Each acObjID As ObjectId In subEntIds
                                'Ziskani objectu podatke
                                Dim acEntity As DBObject = AcadTrans.GetObject(acObjID, OpenMode.ForRead)
                                If acEntity IsNot Nothing Then
                                    Dim e1 As Entity = CType(acEntity, Entity)

                                    ' The type test is exact, so classes derived from
                                    ' BlockReference are rejected. The first rejected object ends
                                    ' the loop and keeps any text already built from earlier
                                    ' objects in the path.
                                    If e1.GetType() <> GetType(BlockReference) OrElse e1.XData Is Nothing Then
                                        Exit For
                                    End If

                                    tmp = ""
                                    ' The buffer is disposed once it is copied to the array. Index
                                    ' 0 holds the application name, 1 the product code, 3 the
                                    ' description, and 5 and 4 the length text; index 2 is not
                                    ' read.
                                    Dim rb As ResultBuffer = acEntity.GetXDataForApplication("SILENTDB20")
                                    Dim array As TypedValue() = rb.AsArray()
                                    rb.Dispose()
                                    If CStr(array(0).Value) = "SILENTDB20" Then
                                        tmp += "/Podaci/" & vbLf
                                        tmp += "Šifra proizvoda: " & array(1).Value + vbLf
                                        tmp += "Opis: " & array(3).Value + vbLf
                                        ' A "-" at index 5 means no length, so the length line is
                                        ' left out.
                                        If (array(5).Value = "-") Then

                                        Else

                                            ' Index 5 comes before index 4, so the values "250"
                                            ' and "x" give "Duljina: 250x".
                                            tmp += "Duljina: " & array(5).Value & array(4).Value + vbLf

                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End Using
                End If
            Catch ex As Exception
            End Try
            e.AppendToolTipText(tmp)
            ' Releases the lock, then turns undo back on, in reverse order of the setup at the
            ' start.
            docLock.Dispose()
            acCurDb.DisableUndoRecording(False)
        End Sub


    End Class

End Namespace
