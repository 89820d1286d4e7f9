' Builds a block definition from lines and one circle if the drawing does not already have it,
' then lets the user drag a rotated reference to it into place. The block name joins a fixed
' prefix, imeLejera and decDNveci, so each combination gets its own definition. The module-level
' identifikator is reset to 0 before the drag and checked afterwards; only a value of 1 leads to
' ISSObjekt xdata being attached and the reference being added to model space. The geometry and
' the xdata also read the module-level values kf1, Mat_kan, Tip_kan and Pro_kan. The transaction
' is committed only after a successful placement, so on cancel a newly created definition is
' rolled back along with the reference.
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Partial Public Module Module1

    ''' <summary>
    ''' Of the parameters, strdn goes into the xdata, decDNveci and imeLejera into the block name,
    ''' and dbRot is the starting rotation for the drag.
    ''' </summary>
    Sub Sifon2(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim Dokument As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim Baza As Database = Dokument.Database

        ' Both unit lengths come to 1.5625, since 40 / 25.6 = 1.5625. The top fitting is scaled by
        ' dblvisdelj and the square and left fitting by dblsirdelj, so the two can be tuned apart.
        Dim dblsirdelj As Double = 1.5625
        Dim dblvisdelj As Double = (40 / 25.6)

        Dim ptZero As New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)
        ' Everything below runs in one transaction, which commits only in the accepted-placement
        ' branches and is otherwise ended without a commit by End Using.
        Using tr As Transaction = Baza.TransactionManager.StartTransaction
            Dim bt As BlockTable
            bt = tr.GetObject(Baza.BlockTableId, OpenMode.ForRead)

            ' The definition is created only once per name, and later calls reuse it through the
            ' Else branch.
            If bt.Has("MELREMEXOsif2_REAL" & imeLejera & decDNveci.ToString) = False Then

                bt.UpgradeOpen()
                Dim btr As BlockTableRecord = New BlockTableRecord
                btr.Name = "MELREMEXOsif2_REAL" & imeLejera & decDNveci.ToString

                ' The angles passed to PolarPoint are multiples of π/4 in radians: 0 is right,
                ' 1.5708 up, 3.1416 left, 4.7124 down, with 0.7854, 3.927 and 5.4978 as the
                ' diagonals. ptS sits 4 × 1.5625 = 6.25 above the origin, on the top edge of the
                ' square drawn later.
                Dim ptS As Point3d = (PolarPoint(ptZero, 1.57079633, 4 * dblsirdelj))          '4D
                ' pt0 is 6.875·kf1 + 0.625 above ptS. The drops below it (0.625·kf1 + 3.125·kf1 +
                ' 0.625 + 3.125·kf1) add up to exactly that, so ptF1 and ptH1 end on the square's
                ' top edge at y = 6.25.
                Dim pt0 As Point3d = (PolarPoint(ptS, 1.57079633, 4.4 * dblsirdelj * kf1 + 0.4 * dblsirdelj))

                ' ptA1 and ptB1 sit 3.59375 right and left of pt0, forming a top bar 7.1875 long
                ' centred over the origin.
                Dim ptA1 As Point3d = (PolarPoint(pt0, 0, 2.3 * dblvisdelj))
                Dim ptB1 As Point3d = (PolarPoint(ptA1, 3.14159265, 4.6 * dblvisdelj))
                ' The side at the right end of the top bar drops 0.625·kf1 to ptB11. ptC1 then
                ' steps 0.3 units inward, and a stem 3.125·kf1 long runs down to ptD1.
                Dim ptB11 As Point3d = (PolarPoint(ptA1, 4.71238898, 0.4 * dblvisdelj * kf1))
                Dim ptC1 As Point3d = (PolarPoint(ptB11, 3.14159265, 0.3 * dblvisdelj))
                Dim ptD1 As Point3d = (PolarPoint(ptC1, 4.71238898, 2 * dblvisdelj * kf1))

                ' The length 0.5657 is about 0.4·√2, so each diagonal moves 0.4 units across and
                ' 0.4 down, here 0.625 each way after scaling, narrowing the stem toward the
                ' centre.
                Dim ptE1 As Point3d = (PolarPoint(ptD1, 3.92699082, 0.5657 * dblvisdelj))
                Dim ptF1 As Point3d = (PolarPoint(ptE1, 4.71238898, 2 * dblvisdelj * kf1))

                ' These points mirror the right-hand ones on the ptB1 side: ptC1D steps right
                ' where ptC1 stepped left, and ptG1 heads down-right where ptE1 heads down-left.
                Dim ptB1D As Point3d = (PolarPoint(ptB1, 4.71238898, 0.4 * dblvisdelj * kf1))
                Dim ptC1D As Point3d = (PolarPoint(ptB1D, 0, 0.3 * dblvisdelj))
                Dim ptD1D As Point3d = (PolarPoint(ptC1D, 4.71238898, 2 * dblvisdelj * kf1))

                Dim ptG1 As Point3d = (PolarPoint(ptD1D, 5.49778714, 0.5657 * dblvisdelj))
                Dim ptH1 As Point3d = (PolarPoint(ptG1, 4.71238898, 2 * dblvisdelj * kf1))

                ' The top fitting is drawn as a closed bar rectangle, two stems, the diagonal
                ' shoulders, and cross lines at the shoulder top and bottom. Each line gets the
                ' database defaults first and then colour index 50.
                Dim ln As Line
                ln = New Line(ptA1, ptB1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptA1, ptB11)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptB1, ptB1D)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptB11, ptB1D)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptC1, ptD1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ln = New Line(ptC1D, ptD1D)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptD1, ptE1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ln = New Line(ptD1D, ptG1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptD1, ptD1D)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptE1, ptG1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' These last two drops to the square keep the colour from SetDatabaseDefaults
                ' instead of index 50.
                ln = New Line(ptE1, ptF1)
                ln.SetDatabaseDefaults(Baza)
                btr.AppendEntity(ln)
                ln = New Line(ptG1, ptH1)
                ln.SetDatabaseDefaults(Baza)
                btr.AppendEntity(ln)

                ' The circle sits on the block's insertion point (the origin) with radius 3 ×
                ' 1.5625 = 4.6875, inside the square.
                Dim krug As Circle
                krug = New Circle()
                krug.SetDatabaseDefaults(Baza)
                krug.Center = ptZero
                krug.Radius = 3 * dblvisdelj
                krug.ColorIndex = 50
                btr.AppendEntity(krug)

                ' The square has corners at ±6.25 on both axes. ptSV is the midpoint of its left
                ' edge and ptSV_v1 the midpoint of its right edge.
                Dim ptSV As Point3d = (PolarPoint(ptZero, 3.14159265, 4 * dblsirdelj))         '4D
                Dim ptSV_v1gor As Point3d = (PolarPoint(ptSV, 1.57079633, 4 * dblsirdelj))
                Dim ptSV_v2gor As Point3d = (PolarPoint(ptSV, 4.71238898, 4 * dblsirdelj))

                Dim ptSV_v1 As Point3d = (PolarPoint(ptZero, 0, 4 * dblsirdelj))        '4D
                Dim ptSV_v11 As Point3d = (PolarPoint(ptSV_v1, 1.57079633, 4 * dblsirdelj))
                Dim ptSV_v12 As Point3d = (PolarPoint(ptSV_v1, 4.71238898, 4 * dblsirdelj))

                ' These two points, 2.5 above and below ptSV on the left edge, are where the left
                ' fitting's final lines end.
                Dim ptSV_v2D As Point3d = (PolarPoint(ptSV, 1.57079633, 1.6 * dblsirdelj))
                Dim ptSV_v22D As Point3d = (PolarPoint(ptSV, 4.71238898, 1.6 * dblsirdelj))

                ln = New Line(ptSV_v1gor, ptSV_v2gor)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptSV_v11, ptSV_v12)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptSV_v2gor, ptSV_v12)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptSV_v1gor, ptSV_v11)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' ptSVDim is the left-hand counterpart of pt0: it lies 6.875·kf1 + 0.625 to the
                ' left of ptSV, the same expression later stored as koordx in the xdata.
                Dim ptSVDim As Point3d = (PolarPoint(ptSV, 3.14159265, 4.4 * dblsirdelj * kf1 + 0.4 * dblsirdelj))
                ' The left fitting's outer end is a vertical bar from 2.5 below to 2.5 above
                ' ptSVDim, 5 units tall.
                Dim ptSV_v1D As Point3d = (PolarPoint(ptSVDim, 4.71238898, 1.6 * dblsirdelj))
                Dim ptSV_v52Da As Point3d = (PolarPoint(ptSV_v1D, 1.57079633, 3.2 * dblsirdelj))

                ln = New Line(ptSV_v1D, ptSV_v52Da)           'desen
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' From the bottom of that bar the outline runs down-right 0.625 each way, right
                ' 3.125·kf1, outward 0.3·1.5625 and right again 0.625·kf1. The top side repeats
                ' this upward from ptSV_v52Da.
                Dim ptSV51M_v1 As Point3d = (PolarPoint(ptSV_v1D, 5.49778714, 0.5657 * dblsirdelj))
                ln = New Line(ptSV_v1D, ptSV51M_v1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim ptSV52M_v1 As Point3d = (PolarPoint(ptSV51M_v1, 0, 2 * dblsirdelj * kf1))
                ln = New Line(ptSV51M_v1, ptSV52M_v1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim ptSV53M_v1 As Point3d = (PolarPoint(ptSV52M_v1, 4.71238898, 0.3 * dblsirdelj))
                ln = New Line(ptSV52M_v1, ptSV53M_v1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim ptSV54M_v1 As Point3d = (PolarPoint(ptSV53M_v1, 0, 0.4 * dblsirdelj * kf1))
                ln = New Line(ptSV53M_v1, ptSV54M_v1)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim ptSV51M_v4a4 As Point3d = (PolarPoint(ptSV_v52Da, 0.78539816, 0.5657 * dblsirdelj))
                ln = New Line(ptSV_v52Da, ptSV51M_v4a4)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim ptSV52M_v4a4 As Point3d = (PolarPoint(ptSV51M_v4a4, 0, 2 * dblsirdelj * kf1))
                ln = New Line(ptSV51M_v4a4, ptSV52M_v4a4)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim ptSV53M_v4a4 As Point3d = (PolarPoint(ptSV52M_v4a4, 1.57079633, 0.3 * dblsirdelj))
                ln = New Line(ptSV52M_v4a4, ptSV53M_v4a4)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim ptSV54M_v4a4 As Point3d = (PolarPoint(ptSV53M_v4a4, 0, 0.4 * dblsirdelj * kf1))
                ln = New Line(ptSV53M_v4a4, ptSV54M_v4a4)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' These three cross lines join the matching top and bottom points of the left
                ' fitting, closing the bar and the shoulder.
                ln = New Line(ptSV53M_v1, ptSV53M_v4a4)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptSV51M_v1, ptSV51M_v4a4)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(ptSV54M_v1, ptSV54M_v4a4)
                ln.SetDatabaseDefaults(Baza)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' ptSV55M points move 0.7 × 1.5625 = 1.09375 back toward the fitting's centre
                ' line, so the final lines start inside the fitting's outline.
                Dim ptSV55M_v4a4 As Point3d = (PolarPoint(ptSV54M_v4a4, 4.71238898, 0.7 * dblsirdelj))
                Dim ptSV55M_v1 As Point3d = (PolarPoint(ptSV54M_v1, 1.57079633, 0.7 * dblsirdelj))

                'DETALJ M
                ln = New Line(ptSV55M_v4a4, ptSV_v2D)
                ' Like the top fitting's drops, these two connectors to the square's left edge
                ' keep the default colour.
                ln.SetDatabaseDefaults(Baza)
                btr.AppendEntity(ln)
                ln = New Line(ptSV55M_v1, ptSV_v22D)
                ln.SetDatabaseDefaults(Baza)
                btr.AppendEntity(ln)

                ' With Explodable set to False, references to this block cannot be exploded into
                ' their lines.
                btr.Explodable = False
                ' The record must be added to the block table and registered with the transaction
                ' before bt(btr.Name) can resolve its ObjectId below.
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)

                Dim objid As ObjectId
                objid = bt(btr.Name)

                'vmetni vtorichen blok
                Dim br As BlockReference = New BlockReference(ptZero, objid)
                ' identifikator is cleared before the drag so that a stale 1 from an earlier call
                ' cannot count as an acceptance.
                identifikator = 0
                br.Rotation = dbRot
                Dim insertMgr As New insertBlock(br)

                ' The reference is not yet in any database during the drag. The Drag return value
                ' is ignored, and success is read only from identifikator.
                Dokument.Editor.Drag(insertMgr)
                If identifikator = 1 Then

                    ' The ISSObjekt application name must be registered in the RegApp table before
                    ' xdata using it is assigned, or AutoCAD rejects the xdata.
                    Dim rat As RegAppTable = tr.GetObject(Baza.RegAppTableId, OpenMode.ForRead)
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    ' A "DN 50" label is stored as "DN 56" only when Mat_kan is "As"; any other
                    ' input is stored unchanged.
                    Dim strdn1 As String = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then strdn1 = "DN 56"

                    ' For example, with kf1 = 1 this gives 6.875 + 0.625 = 7.5, and the value is
                    ' stored as "7.5;0" in slot 1.
                    Dim koordx As Double = 4.4 * dblsirdelj * kf1 + 0.4 * dblsirdelj
                    Dim koordy As Double = 0
                    ' The array holds 16 entries: code 1001 for the application name in slot 0,
                    ' then 15 strings of code 1000. Slots 2–6 are fixed "0;0" pairs and slots
                    ' 11–15 are fixed tags.
                    Dim xdataValues As Autodesk.AutoCAD.DatabaseServices.TypedValue() = New Autodesk.AutoCAD.DatabaseServices.TypedValue(15) {}
                    xdataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    xdataValues.SetValue(New TypedValue(1000, koordx.ToString + ";" + koordy.ToString), 1)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 2)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 3)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 4)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 5)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 6)
                    ' Slots 7–10 carry the diameter label and the three module-level values. If
                    ' any of these were Nothing, building the string TypedValue could fail.
                    xdataValues.SetValue(New TypedValue(1000, strdn1), 7)
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "S"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOsif2_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(xdataValues)

                    br.XData = rb

                    ' The drag result keeps its X and Y, but Z is forced to 0 so the reference
                    ' lies on the plane of the block's origin.
                    br.Position = New Autodesk.AutoCAD.Geometry.Point3d(br.Position.X, br.Position.Y, 0)
                    Dim modelSpace As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch resets the model space origin to the world origin before
                    ' appending the reference.
                    modelSpace.Origin = ptZero

                    modelSpace.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)
                    rat.Dispose()
                    ' Commit keeps the new block definition, the RegApp record and the reference
                    ' together. The later End Using dispose then has nothing left to roll back.
                    tr.Commit()
                    tr.Dispose()

                Else
                    ' On cancel the reference is disposed, and the uncommitted transaction also
                    ' discards the block definition created above.
                    br.Dispose()
                End If

            Else

                ' The name is rebuilt with the same expression used for creation, so the lookup
                ' matches the stored definition.
                Dim ime_blok As String = "MELREMEXOsif2_REAL" & imeLejera & decDNveci.ToString

                Dim objid As ObjectId
                objid = bt(ime_blok)

                'vmetni vtorichen blok
                Dim br As BlockReference = New BlockReference(ptZero, objid)
                ' From here the placement steps are the same as in the creation branch, so changes
                ' to the xdata layout or the acceptance check must be made in both places.
                identifikator = 0
                br.Rotation = dbRot
                Dim insertMgr As New insertBlock(br)

                Dokument.Editor.Drag(insertMgr)
                If identifikator = 1 Then

                    Dim rat As RegAppTable = tr.GetObject(Baza.RegAppTableId, OpenMode.ForRead)
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim strdn1 As String = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then strdn1 = "DN 56"

                    Dim koordx As Double = 4.4 * dblsirdelj * kf1 + 0.4 * dblsirdelj
                    Dim koordy As Double = 0
                    Dim xdataValues As Autodesk.AutoCAD.DatabaseServices.TypedValue() = New Autodesk.AutoCAD.DatabaseServices.TypedValue(15) {}
                    xdataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    xdataValues.SetValue(New TypedValue(1000, koordx.ToString + ";" + koordy.ToString), 1)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 2)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 3)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 4)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 5)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 6)
                    xdataValues.SetValue(New TypedValue(1000, strdn1), 7)
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "S"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOsif2_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(xdataValues)

                    br.XData = rb

                    ' Unlike the creation branch, the model space origin is left as it is here.
                    br.Position = New Autodesk.AutoCAD.Geometry.Point3d(br.Position.X, br.Position.Y, 0)

                    Dim modelSpace As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    modelSpace.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)
                    rat.Dispose()
                    ' Only this commit makes the new reference and any new ISSObjekt registration
                    ' permanent. On the other path nothing from this call is kept.
                    tr.Commit()
                    tr.Dispose()

                Else
                    ' The unplaced reference was never added to a database, so disposing it here
                    ' is all the cleanup it needs.
                    br.Dispose()
                End If


            End If

        End Using

    End Sub

End Module
