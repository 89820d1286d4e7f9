' Builds a siphon-style symbol as a block and lets the user place it in the active ZwCAD drawing.
' Sifon first looks up a block definition whose name combines a fixed prefix, imeLejera and
' decDNveci. If there is none, it draws one from a circle and lines laid out with PolarPoint
' around the origin; otherwise it reuses the stored definition. Either way a rotated
' BlockReference goes to the insertBlock jig through Editor.Drag. Only if the shared identifikator
' flag is 1 afterwards is the reference tagged with sixteen ISSObjekt xdata values, put on layer
' strLejer and added to model space inside the same transaction.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry


Partial Public Module Module1

    ''' <summary>
    ''' Example of the block name: imeLejera "K" with decDNveci 200 gives "ISSOsif_REALK200". strdn
    ''' only reaches xdata slot 7, and dbRot becomes the reference rotation in radians.
    ''' </summary>
    Public Sub Sifon(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' dbIspust is the unit length behind every line offset, and dbDebljina gives the circle
        ' radius: 3 * 1.5625 = 4.6875.
        Dim dbIspust As Double = 1.5625
        Dim dbDebljina As Double = 1.5625
        Dim txtSirinaN2 As Double
        Dim txtVisinaN2 As Double

        ' Serves as the block's base point and as the reference's starting position before the jig
        ' moves it.
        Dim varCentar As New Point3d(0.0, 0.0, 0.0)

        ' If nothing is committed, for example when the jig is cancelled, disposing at End Using
        ' aborts the transaction. That also drops a block definition created in this call.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            Dim btr As BlockTableRecord
            Dim ln As Line
            Dim circ As Circle
            Dim varp1 As Point3d
            Dim varp2 As Point3d
            Dim varp3 As Point3d
            Dim varp4 As Point3d
            Dim varp5 As Point3d
            Dim varp6 As Point3d
            Dim varP7 As Point3d
            Dim varP8 As Point3d
            Dim varP9 As Point3d
            Dim varP10 As Point3d
            Dim varP11 As Point3d
            Dim varP12 As Point3d
            Dim varP13 As Point3d
            Dim varP14 As Point3d
            Dim varP15 As Point3d

            Dim objId As ObjectId
            Dim br As BlockReference

            ' The lookup is by name only, so once a definition exists for a layer name and DN,
            ' changes to the geometry below do not affect drawings that already hold it.
            If Not bt.Has("ISSOsif_REAL" + imeLejera + decDNveci.ToString) Then

                'define symbol table record
                bt.UpgradeOpen()
                btr = New BlockTableRecord With {
                    .Name = "ISSOsif_REAL" + imeLejera + decDNveci.ToString(),
                    .Explodable = False
                }
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)

                'define entites and add to block
                circ = New Circle
                circ.SetDatabaseDefaults(db)
                circ.Center = varCentar
                circ.Radius = 3 * dbDebljina
                circ.ColorIndex = 50
                btr.AppendEntity(circ)
                tr.AddNewlyCreatedDBObject(circ, True)

                ' Angles are in radians (3.14159265 = pi, 1.57079633 = pi/2, 4.71238898 = 3pi/2),
                ' taken in the usual polar sense. With 4 * 1.5625 = 6.25, varp1 is (-6.25,0),
                ' varp2/varp4 are (-6.25,±6.25) and varp3, varp5 and varp6 mirror them at x =
                ' 6.25. The four lines below therefore make a 12.5 square around the circle.
                varp1 = PolarPoint(varCentar, 3.14159265, 4 * dbIspust)
                varp2 = PolarPoint(varp1, 1.57079633, 4 * dbIspust)
                varp4 = PolarPoint(varp1, 4.71238898, 4 * dbIspust)

                varp3 = PolarPoint(varCentar, 0.0, 4 * dbIspust)
                varp5 = PolarPoint(varp3, 1.57079633, 4 * dbIspust)
                varp6 = PolarPoint(varp3, 4.71238898, 4 * dbIspust)

                ' varP7 and varP8 sit at (-6.25, ±2.5) on the square's left side. They are taken
                ' now because varp1 is overwritten further down and both points are needed by the
                ' last two lines.
                varP7 = PolarPoint(varp1, 1.57079633, 1.6 * dbIspust)
                varP8 = PolarPoint(varp1, 4.71238898, 1.6 * dbIspust)

                'lijeva_strana
                ln = New Line(varp2, varp4)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(varp5, varp6)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                'donja_strana
                ln = New Line(varp4, varp6)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                'gornja_strana
                ln = New Line(varp2, varp5)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)


                ' The offset is 4.4 * 1.5625 * kf1 + 0.4 * 1.5625 = 6.875 * kf1 + 0.625. With kf1
                ' = 1 that is 7.5, so varP9 is at x = -13.75, and varP10/varP11 span y = -2.5 to
                ' 2.5 there. Only the horizontal extent scales with kf1.
                varP9 = PolarPoint(varp1, 3.14159265, 4.4 * dbIspust * kf1 + 0.4 * dbIspust)
                varP10 = PolarPoint(varP9, 4.71238898, 1.6 * dbIspust)
                varP11 = PolarPoint(varP10, 1.57079633, 3.2 * dbIspust)
                'linija1
                ln = New Line(varP10, varP11)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija2
                varP12 = PolarPoint(varP10, 5.49778714, 0.5657 * dbIspust)
                ln = New Line(varP10, varP12)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija3
                varP13 = PolarPoint(varP12, 0.0, 2 * dbIspust * kf1)
                ln = New Line(varP12, varP13)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija5
                varP14 = PolarPoint(varP13, 4.71238898, 0.3 * dbIspust)
                ln = New Line(varP13, varP14)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija19
                varp1 = PolarPoint(varP14, 0.0, 0.4 * dbIspust * kf1)
                ln = New Line(varP14, varp1)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija4
                varp2 = PolarPoint(varP11, 0.78539816, 0.5657 * dbIspust)
                ln = New Line(varP11, varp2)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija6
                varp3 = PolarPoint(varp2, 0.0, 2 * dbIspust * kf1)
                ln = New Line(varp2, varp3)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija7
                varp4 = PolarPoint(varp3, 1.57079633, 0.3 * dbIspust)
                ln = New Line(varp3, varp4)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija8
                varp5 = PolarPoint(varp4, 0.0, 0.4 * dbIspust * kf1)
                ln = New Line(varp4, varp5)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija20
                ln = New Line(varP14, varp4)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija21
                ln = New Line(varP12, varp2)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                ln = New Line(varp1, varp5)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                'linija24
                varp6 = PolarPoint(varp5, 4.71238898, 0.7 * dbIspust)
                varP15 = PolarPoint(varp1, 1.57079633, 0.7 * dbIspust)
                ln = New Line(varp6, varP7)
                ln.SetDatabaseDefaults(db)
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)
                ln = New Line(varP15, varP8)
                ln.SetDatabaseDefaults(db)
                btr.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ' The id is fetched through the table by name; it is the record just added.
                objId = bt(btr.Name)
                br = New BlockReference(varCentar, objId)

                ' Reset before dragging, so only a value of 1 seen after Drag leads to placement.
                ' Any other value disposes the reference and leaves the transaction uncommitted.
                identifikator = 0
                ' Rotation is set before the jig, so the preview is already rotated.
                br.Rotation = dbRot

                'create jig
                Dim ib As New insertBlock(br)

                ' The returned drag status is not used; the placement decision rests on
                ' identifikator alone.
                doc.Editor.Drag(ib)

                If identifikator = 1 Then
                    ' open the xdata regapp table for read
                    Dim acRegAppTbl As RegAppTable
                    ' The application name must be registered in the RegApp table before xdata
                    ' under that name can be attached.
                    acRegAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    ' check to see if the CalvoTor regapp name has
                    ' been previously added to this table; if not, add it
                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()

                        ' append the CalvoTor regapp name to the regapp table record
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim decCevData2 As Double
                    Dim decCevData4 As Double
                    Dim mmppp1 As Double
                    Dim mjstPrikljucka As Double
                    Dim strPaketData1 As String

                    strPaketData1 = strdn
                    ' Example: strdn "DN 50" with Mat_kan "As" stores "DN 56"; any other pair
                    ' stores strdn unchanged. VB's And evaluates both comparisons.
                    If strdn = "DN 50" And Mat_kan = "As" Then strPaketData1 = "DN 56"

                    ' This is the same length as the varP9 offset, e.g. 7.5 when kf1 = 1.
                    ' Double.ToString follows the current culture, so slot 1 may read "7,5;0" or
                    ' "7.5;0".
                    mmppp1 = 4.4 * dbIspust * kf1 + 0.4 * dbIspust 'BL
                    mjstPrikljucka = 0.0  'TK

                    'izmjere 8x + koordinate 4x + poz. sila 1x + debljina isp. 3x =16x
                    'define the xdata buffer to attach to the block reference  tr
                    Dim acXdb2(15) As TypedValue
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, mmppp1.ToString() + ";" + mjstPrikljucka.ToString()), 1)   'x 
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)    'y   6,9;1,9 'first TK, second VO for spiro and DumS
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)  'dxf
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)  'dyf
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)  'dxt
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)  'dyt
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strPaketData1), 7)  'dn
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)   'IZVOR
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)   'MATERIJAL
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'PROFIL

                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "SS"), 11)   'NULA
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif_"), 12)    'NULA
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)   'NULA
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14) 'NULA 
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15) 'NULA 

                    ' attach the xdata to the block
                    Dim rb2 As ResultBuffer

                    rb2 = New ResultBuffer(acXdb2)
                    br.XData = rb2
                    ' Keeps the position chosen during the drag but forces Z to 0.
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0.0)

                    ' Defaults come first; otherwise SetDatabaseDefaults would replace the
                    ' strLejer layer set on the next line with the current layer.
                    br.SetDatabaseDefaults(db)
                    br.Layer = strLejer
                    Dim btr2 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch sets the model space Origin to (0,0,0).
                    btr2.Origin = varCentar
                    btr2.AppendEntity(br)

                    tr.AddNewlyCreatedDBObject(br, True)

                    acRegAppTbl.Dispose()
                    ' Commit keeps both the new block definition and the placed reference. Exit
                    ' Sub then leaves through End Using.
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                Else
                    ' The reference was never added to the database, so it is freed here. The new
                    ' definition is discarded when the uncommitted transaction ends.
                    br.Dispose()
                End If

            Else

                ' Reuse path: the name is built exactly as in the existence check, so the lookup
                ' cannot miss.
                Dim strBlock As String = "ISSOsif_REAL" + imeLejera + decDNveci.ToString
                Dim btr1 As ObjectId
                btr1 = bt.Item(strBlock)

                Dim br1 As New BlockReference(varCentar, btr1)

                ' As in the first branch, only identifikator = 1 after the drag places the
                ' reference.
                identifikator = 0
                br1.Rotation = dbRot

                Dim ib As New insertBlock(br1)

                doc.Editor.Drag(ib)

                If identifikator = 1 Then
                    ' open the xdata regapp table for read
                    Dim acRegAppTbl As RegAppTable
                    ' Same registration step as in the first branch, needed when the drawing lacks
                    ' the ISSObjekt regapp.
                    acRegAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    ' check to see if the CalvoTor regapp name has
                    ' been previously added to this table; if not, add it
                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()

                        ' append the CalvoTor regapp name to the regapp table record
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim decCevData2 As Double
                    Dim decCevData4 As Double
                    Dim mmppp1 As Double
                    Dim mjstPrikljucka As Double
                    Dim strPaketData1 As String

                    strPaketData1 = strdn
                    ' Same remapping as in the first branch: "DN 50" with material "As" is stored
                    ' as "DN 56".
                    If strdn = "DN 50" And Mat_kan = "As" Then strPaketData1 = "DN 56"

                    ' Uses the current kf1, not the value in effect when the stored definition was
                    ' drawn, so slot 1 can differ from that block's geometry.
                    mmppp1 = 4.4 * dbIspust * kf1 + 0.4 * dbIspust 'BL
                    mjstPrikljucka = 0.0  'TK

                    'izmjere 8x + koordinate 4x + poz. sila 1x + debljina isp. 3x =16x
                    'define the xdata buffer to attach to the block reference  tr
                    Dim acXdb2(15) As TypedValue
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, mmppp1.ToString() + ";" + mjstPrikljucka.ToString()), 1)   'x 
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)    'y   6,9;1,9 'first TK, second VO for spiro and DumS
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)  'dxf
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)  'dyf
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)  'dxt
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)  'dyt
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strPaketData1), 7)  'dn
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)   'IZVOR
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)   'MATERIJAL
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'PROFIL

                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "SS"), 11)   'NULA
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif_"), 12)    'NULA
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)   'NULA
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14) 'NULA 
                    acXdb2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15) 'NULA 

                    ' attach the xdata to the block
                    Dim rb2 As ResultBuffer

                    rb2 = New ResultBuffer(acXdb2)
                    br1.XData = rb2
                    ' Flattens the dragged position to Z = 0, as in the first branch.
                    br1.Position = New Point3d(br1.Position.X, br1.Position.Y, 0.0)

                    ' Defaults again precede the layer assignment so strLejer is not overwritten.
                    br1.SetDatabaseDefaults(db)
                    br1.Layer = strLejer
                    Dim btr2 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr2.AppendEntity(br1)

                    tr.AddNewlyCreatedDBObject(br1, True)

                    acRegAppTbl.Dispose()
                    ' This branch has no Exit Sub, but nothing follows the If, so control also
                    ' leaves through End Using.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' Cancelled placement: the unused reference is freed and nothing is committed.
                    br1.Dispose()
                End If

            End If

        End Using

    End Sub


End Module
