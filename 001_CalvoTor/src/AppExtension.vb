' Builds the hover tooltip for block references whose XData is registered under "ISSObjekt". The
' handler receives the editor's point-monitor event and opens the last picked subentity path in a
' read-only transaction. It decodes fixed positions of the XData array (0 app name, 1, 7, 9, 11
' type code, 15 group list) into a few text lines and appends them to the tooltip. It disables
' undo recording and locks the document for the duration of the read. Undo is re-enabled only
' after the lock is released.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Public Class AppExtension

    ''' <summary>
    ''' Intended to be attached to the editor's point-monitor event, since it casts the sender to
    ''' Editor; it runs on every cursor move, so all work happens inside a single short read
    ''' transaction.
    ''' </summary>
    Public Shared Sub Editor_PointMonitorXData(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        Dim ed As Editor = CType(sender, Editor)
        Dim acDoc As Document = ed.Document
        Dim acCurDb As Database = acDoc.Database

        'Prevent undo recording
        acCurDb.DisableUndoRecording(True)

        ' The lock is held until after the tooltip is appended and is released before undo
        ' recording is switched back on.
        Dim doclock As DocumentLock = acDoc.LockDocument()
        Dim AcadTooltipString As String = ""

        ' Any exception inside the Try is swallowed by the empty Catch, so the tooltip gets
        ' whatever text had been built before the failure, possibly none.
        Try
            'POČETAK Prikaz informacija XDATA o objektu ------------------------------------------------------------

            Dim subEntityPaths As FullSubentityPath() = e.Context.GetPickedEntities()

            'Eventually you get only the last part of hitted item
            If subEntityPaths.Length <> 0 Then
                Using tr As Transaction = acDoc.TransactionManager.StartTransaction()
                    ' Only the last picked path is inspected; its object ids run from the
                    ' outermost container down to the hovered entity.
                    Dim path As FullSubentityPath = subEntityPaths.Last()
                    Dim objIdArray As ObjectId() = path.GetObjectIds()
                    If objIdArray.Length > 0 Then

                        For Each Id As ObjectId In objIdArray

                            Dim dbObj As DBObject = tr.GetObject(Id, OpenMode.ForRead)
                            If dbObj IsNot Nothing Then
                                ' The hard cast assumes every id in the path is an Entity.
                                Dim ent As Entity = CType(dbObj, Entity)
                                Dim handleString As String = String.Format("{0}", ent.Handle)

                                ' An exact type comparison is used, so classes derived from
                                ' BlockReference do not qualify; the first id that fails ends the
                                ' whole loop, not just this iteration.
                                If ent.GetType() <> GetType(BlockReference) OrElse ent.XData Is Nothing Then
                                    Exit For
                                End If

                                ' The text is reset for each qualifying id, so only the last one
                                ' processed in the path contributes to the tooltip.
                                AcadTooltipString = ""

                                'Get the XData associated with the RegApp "ISSObjekt"
                                Dim resbuf As ResultBuffer = dbObj.GetXDataForApplication("ISSObjekt")
                                ' The buffer is disposed right after copying it to an array; later
                                ' reads use only the array.
                                Dim xrecArray As TypedValue() = resbuf.AsArray()
                                resbuf.Dispose()

                                ' Index 0 holds the registered application name, matching the
                                ' layout that XDATA_upisi_u_objekt writes.
                                If DirectCast(xrecArray(0).Value, String) = "ISSObjekt" Then

                                    Dim legenda As String = ""

                                    Dim duljina_cijevi As Double

                                    ' Index 11 holds a short type code mapped to a display label;
                                    ' each If is independent, and an unknown code leaves the label
                                    ' empty.
                                    If xrecArray(11).Value = "L45" Then
                                        legenda = "Luk 45°"
                                    End If

                                    If xrecArray(11).Value = "L90" Then
                                        legenda = "Luk 90°"
                                    End If
                                    If xrecArray(11).Value = "R45" Then
                                        legenda = "Račva 45°"
                                    End If
                                    If xrecArray(11).Value = "R90" Then
                                        legenda = "Račva 90°"
                                    End If
                                    If xrecArray(11).Value = "DR90" Then
                                        legenda = "Dvostruka račva 90°"
                                    End If
                                    If xrecArray(11).Value = "DR45" Then
                                        legenda = "Dvostruka račva 45°"
                                    End If
                                    If xrecArray(11).Value = "Cijev" Then
                                        legenda = "Cijev"
                                    End If
                                    If xrecArray(11).Value = "Red" Then
                                        legenda = "Redukcija"
                                    End If
                                    If xrecArray(11).Value = "R" Then
                                        legenda = "Revizija"
                                    End If
                                    If xrecArray(11).Value = "Z" Then
                                        legenda = "Zavrsna kapa"
                                    End If
                                    If xrecArray(11).Value = "R45+L45" Then
                                        legenda = "Račva 45° + Luk45°"
                                    End If

                                    If xrecArray(11).Value = "S" Then
                                        legenda = "Sifon"
                                    End If


                                    If xrecArray(11).Value = "SS" Then
                                        legenda = "Suhi sifon°"
                                    End If

                                    If xrecArray(11).Value = "Cijev" Then
                                        ' Pipe length takes the first ';'-separated field of index
                                        ' 1, doubles it, divides by 100 and rounds to two
                                        ' decimals, e.g. "250;..." gives 250*2/100 = 5, shown as
                                        ' "L= 5m".
                                        duljina_cijevi = Math.Round((CDbl(CType(xrecArray(1).Value.Split({";"c}), String())(0)) * 2 / 100), 2)
                                        AcadTooltipString += "/ISScad podaci/" & vbLf
                                        AcadTooltipString += "Cijev: " & xrecArray(9).Value & " " & xrecArray(7).Value + vbLf
                                        AcadTooltipString = AcadTooltipString + "Duljina: L= " & duljina_cijevi.ToString & "m" & vbLf
                                        AcadTooltipString = AcadTooltipString + ent.Layer & vbLf

                                    Else
                                        ' When index 15 differs from that marker it is treated as
                                        ' a ';'-separated list read in groups of three.
                                        If xrecArray(15).Value <> "IssObjekt" Then
                                            'plinovod
                                            Dim deb() As String = xrecArray(15).Value.Split({";"c})
                                            ' Groups are visited from the end of the array
                                            ' backwards, showing the first two fields of each
                                            ' group; e.g. six fields (UBound 5, two groups) print
                                            ' deb(3) deb(4), then deb(0) deb(1).
                                            For j As Integer = 1 To ((UBound(deb) + 1) / 3)
                                                If j = 1 Then
                                                    AcadTooltipString += "/ISScad podaci/" & vbLf
                                                End If
                                                AcadTooltipString = AcadTooltipString + deb(UBound(deb) - ((j - 1) * 3) - 2) & " " & deb(UBound(deb) - ((j - 1) * 3) - 1) & vbLf

                                                ' The layer name is appended once, after the last
                                                ' group has been written.
                                                If j = ((UBound(deb) + 1) / 3) Then
                                                    AcadTooltipString = AcadTooltipString + ent.Layer & vbLf
                                                End If

                                            Next

                                        Else 'nije plinovod

                                            AcadTooltipString += "/ISScad podaci/" & vbLf
                                            ' For other objects a single line combines the label
                                            ' with indexes 9 and 7, followed by the layer.
                                            AcadTooltipString += legenda & " " & xrecArray(9).Value & " " & xrecArray(7).Value + vbLf
                                            AcadTooltipString = AcadTooltipString + ent.Layer & vbLf

                                        End If
                                    End If

                                End If

                            End If

                        Next
                    End If


                End Using
            End If
        Catch
        End Try

        If AcadTooltipString <> "" Then
            e.AppendToolTipText(AcadTooltipString)
        Else
            ' An empty string is appended when nothing was decoded.
            e.AppendToolTipText("")

        End If
        'Clear or erase the document lock
        doclock.Dispose()

        'Reenable undo recording
        acCurDb.DisableUndoRecording(False)

    End Sub

End Class
