' Draws a 45-degree elbow symbol and lets the user place it in model space with data attached. The
' symbol is built once per block name from line segments whose widths scale with the module-level
' sirinaDN and whose leg lengths scale with decRad times kf. Later calls reuse the stored
' definition. A BlockReference rotated by dbRot is handed to the insertBlock drag. The reference
' gets XData, is appended to model space and the transaction is committed only when the shared
' flag identifikator reads 1 afterwards. The XData combines fields returned by
' ISSdllv17.racunanje_elbow45_S with the size label and the module's Tip_kan, Mat_kan and Pro_kan
' values.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Runtime

Partial Public Module Module1

    ''' <summary>
    ''' strdn is expected as "DN " followed by a size, because its first three characters are cut
    ''' off for the block name. dbRot goes straight into BlockReference.Rotation, which AutoCAD
    ''' reads in radians.
    ''' </summary>
    Public Sub Elbow45(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim insPt As New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0)

        Dim strDN2 As String
        ' For example, "DN 110" has length 6, so Mid takes 3 characters from position 4 and gives
        ' "110". If strdn is shorter than three characters the length is negative and Mid throws.
        strDN2 = Mid(strdn, 4, Len(strdn) - 3)

        Using tran As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = DirectCast(tran.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' The definition name joins imeLejera and the size, so each pair gets its own block.
            ' When the name already exists the geometry is not rebuilt, and the Else branch only
            ' inserts it.
            If bt.Has("ISSOe45_REAL" & imeLejera & "_" & strDN2) = False Then
                bt.UpgradeOpen()
                Dim btr As BlockTableRecord = New BlockTableRecord
                btr.Name = "ISSOe45_REAL" & imeLejera & "_" & strDN2
                bt.UpgradeOpen()
                Dim line As Line
                'spoj

                Dim p1, p2, p3, p4, p5, p7, p8, p9, p10, p11, p12, p13, p14, p15, p16, p17, p18, p19, p20 As Point3d
                ' Angles are in radians: 1.5708 is up, 4.7124 down, π left, 0 right, 2.3562 and
                ' 3.9270 the 135° and 225° diagonals, 0.7854 and 5.4978 the 45° and 315°
                ' diagonals. With sirinaDN = 10, p1 is (0, 16) and p2 is (0, -16), so the straight
                ' part is 3.2 × sirinaDN high and centred on the insertion point.
                p1 = PolarPoint(insPt, 1.57079633, 1.6 * sirinaDN) 'sirinaDN
                p2 = PolarPoint(insPt, 4.71238898, 1.6 * sirinaDN) 'sirinaDN
                p3 = PolarPoint(p1, 0, 0.6627 * sirinaDN)
                p4 = PolarPoint(p2, 3.141592653, 0.6627 * sirinaDN)
                ' p5 lies 2 × decRad × kf left of p4. This step and the 0.4 × decRad × kf steps
                ' below are the only lengths that use decRad, so leg lengths follow decRad while
                ' widths follow sirinaDN.
                p5 = PolarPoint(p4, 3.14159265, 2 * decRad * kf)
                line = New Line(p4, p5)
                line.SetDatabaseDefaults(db)
                btr.AppendEntity(line)
                ' p7 sits 3.2 × sirinaDN above p5, so p3–p7 is the horizontal top edge. It is
                ' parallel to the p4–p5 bottom edge and reaches 2 × 0.6627 × sirinaDN further to
                ' the right.
                p7 = PolarPoint(p5, 1.57079633, 3.2 * sirinaDN) 'sirinaDN
                line = New Line(p3, p7)
                line.SetDatabaseDefaults(db)
                btr.AppendEntity(line)

                ' p8 and p13 lie 0.7 × sirinaDN beyond the edges, at y = ±2.3 × sirinaDN. The
                ' outline then steps 0.4 × decRad × kf left, comes 0.3 × sirinaDN back in, runs
                ' another 2 × decRad × kf left and ends with a diagonal.
                p8 = PolarPoint(p5, 4.71238898, 0.7 * sirinaDN) 'sirinaDN
                p9 = PolarPoint(p8, 3.14159265, 0.4 * decRad * kf)
                p10 = PolarPoint(p9, 1.57079633, 0.3 * sirinaDN) 'sirinaDN
                p11 = PolarPoint(p10, 3.14159265, 2 * decRad * kf)

                ' 0.5657 is 0.4 × √2, so a 0.5657 × sirinaDN diagonal at 135° moves 0.4 × sirinaDN
                ' both left and up. p12 therefore lands at y = −2.3 + 0.3 + 0.4 = −1.6 × sirinaDN,
                ' the bottom-edge height, and p17 likewise lands at +1.6 × sirinaDN.
                p12 = PolarPoint(p11, 2.35619449, 0.5657 * sirinaDN) 'sirinaDN
                p13 = PolarPoint(p7, 1.57079633, 0.7 * sirinaDN) 'sirinaDN
                p14 = PolarPoint(p13, 3.14159265, 0.4 * decRad * kf)
                p15 = PolarPoint(p14, 4.71238898, 0.3 * sirinaDN) 'sirinaDN
                p16 = PolarPoint(p15, 3.14159265, 2 * decRad * kf)
                p17 = PolarPoint(p16, 3.92699082, 0.5657 * sirinaDN) 'sirinaDN

                ' Every line in this group gets colour index 50, including p14–p9, whose colour is
                ' set after appending. The edge lines p4–p5, p3–p7, p4–p18 and p3–p19 keep the
                ' database default colour.
                line = New Line(p8, p13)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p8, p9)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p13, p14)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p14, p9)
                line.SetDatabaseDefaults(db)
                btr.AppendEntity(line)
                line.ColorIndex = 50
                line = New Line(p10, p11)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p15, p16)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p11, p16)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p16, p17)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p11, p12)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p12, p17)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)

                'coskovi

                p18 = PolarPoint(p4, 5.49778714, 2 * decRad * kf)
                line = New Line(p4, p18)
                line.SetDatabaseDefaults(db)
                btr.AppendEntity(line)
                ' p18 leaves p4 at 315°, so the second leg runs 45 degrees down and to the right.
                ' p19 is 3.2 × sirinaDN from p18 at 45°, perpendicular to that leg, so the leg
                ' keeps the same width as the straight part.
                p19 = PolarPoint(p18, 0.78539816, 3.2 * sirinaDN) 'sirinaDN
                line = New Line(p3, p19)
                line.SetDatabaseDefaults(db)
                btr.AppendEntity(line)
                ' p20 and p24 step 0.5657 × sirinaDN down and right from the leg's corners, which
                ' is 0.4 × sirinaDN outward along the 45° line. The p20–p24 end therefore spans
                ' 3.2 + 2 × 0.4 = 4.0 × sirinaDN. The stepped outlines through p21–p23 and p25–p27
                ' repeat the pattern used on the straight leg.
                p20 = PolarPoint(p18, 4.71238898, 0.5657 * sirinaDN) 'sirinaDN
                Dim p21 As Point3d = PolarPoint(p20, 5.49778714, 2 * decRad * kf)
                Dim p22 As Point3d = PolarPoint(p21, 3.92699082, 0.3 * sirinaDN) ' sirinaDN
                Dim p23 As Point3d = PolarPoint(p22, 5.49778714, 0.4 * decRad * kf)
                Dim p24 As Point3d = PolarPoint(p19, 0, 0.5657 * sirinaDN) ' sirinaDN
                Dim p25 As Point3d = PolarPoint(p24, 5.49778714, 2 * decRad * kf)
                Dim p26 As Point3d = PolarPoint(p25, 0.78539816, 0.3 * sirinaDN) ' sirinaDN
                Dim p27 As Point3d = PolarPoint(p26, 5.49778714, 0.4 * decRad * kf)
                line = New Line(p18, p19)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p18, p20)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p19, p24)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p20, p24)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p20, p21)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p24, p25)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p22, p26)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p22, p23)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p26, p27)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)
                line = New Line(p23, p27)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                btr.AppendEntity(line)

                ' Explodable False stops placed references being exploded into loose lines. bt.Add
                ' and AddNewlyCreatedDBObject register the definition in this transaction, and it
                ' becomes permanent only if the transaction commits.
                btr.Explodable = False
                bt.Add(btr)
                tran.AddNewlyCreatedDBObject(btr, True)
                Dim btrid1 As ObjectId

                ' The new record is looked up by name, which works because bt.Add has already
                ' given it an ObjectId.
                btrid1 = bt(btr.Name)
                Dim br As BlockReference = New BlockReference(insPt, btrid1)

                ' identifikator is module-level state. Resetting it before the drag stops a 1 left
                ' from an earlier placement being read as this drag's outcome.
                identifikator = 0

                br.Rotation = dbRot
                ' The reference is not yet in the database. The insertBlock drag works on it
                ' directly, and its Position afterwards is what gets stored.
                Dim ips As New insertBlock(br)
                Dim pr As PromptResult
                pr = doc.Editor.Drag(ips)
                ' Any other value leaves the transaction uncommitted, so disposing it at End Using
                ' also rolls back the new block definition.
                If identifikator = 1 Then


                    ' XData is accepted only under a registered application name, so ISSObjekt is
                    ' added to the RegAppTable if the drawing lacks it.
                    Dim rt As RegAppTable = DirectCast(tran.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If rt.Has("ISSObjekt") = False Then
                        rt.UpgradeOpen()
                        Dim rtr As New RegAppTableRecord
                        rtr.Name = "ISSObjekt"
                        rt.Add(rtr)
                        tran.AddNewlyCreatedDBObject(rtr, True)
                    End If

                    Dim strdn1 As String = strdn
                    ' The size label stored in XData is remapped for Mat_kan "SML" or "As". For
                    ' example, "DN 75" is stored as "DN 80" with SML and as "DN 70" with As, and
                    ' other combinations keep strdn. The block name still uses the unmapped strdn.
                    If strdn = "DN 75" And Mat_kan = "SML" Then strdn1 = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strdn1 = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strdn1 = "DN 150"
                    If strdn = "DN 50" And Mat_kan = "As" Then strdn1 = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strdn1 = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strdn1 = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strdn1 = "DN 150"

                    Dim strTemp As String
                    ' The result is split on "/" below, and array(0) to array(6) are read, so it
                    ' must hold at least seven fields or the indexing throws.
                    strTemp = ISSdllv17.racunanje_elbow45_S(decRad, kf, sirinaDN)
                    ' When kf has one integer digit, the second character of kf.ToString is its
                    ' decimal separator, and the returned numbers are rewritten to match it. For
                    ' example, with kf = 0.5 formatted as "0,5", "1.25" becomes "1,25". A
                    ' whole-number kf, or one with two integer digits, changes nothing.
                    If Mid(kf.ToString, 2, 1) = "." Then strTemp = strTemp.Replace(",", ".")
                    If Mid(kf.ToString, 2, 1) = "," Then strTemp = strTemp.Replace(".", ",")
                    Dim array As String()
                    array = strTemp.Split("/"c)

                    ' values(15) allocates 16 entries, indices 0–15. Index 0 carries group code
                    ' 1001, the application-name entry that heads XData, and the rest are 1000
                    ' strings.
                    Dim values(15) As TypedValue
                    values.SetValue(New TypedValue(1001, array(0)), 0)
                    values.SetValue(New TypedValue(1000, array(1)), 1)
                    values.SetValue(New TypedValue(1000, array(2)), 2)
                    values.SetValue(New TypedValue(1000, array(3)), 3)
                    values.SetValue(New TypedValue(1000, array(4)), 4)
                    values.SetValue(New TypedValue(1000, array(5)), 5)
                    values.SetValue(New TypedValue(1000, array(6)), 6)

                    ' Entries 7–15 come from the size label, the module's Tip_kan, Mat_kan and
                    ' Pro_kan, and fixed labels. Only entries 0–6 depend on the computed string.
                    values.SetValue(New TypedValue(1000, strdn1), 7)
                    values.SetValue(New TypedValue(1000, Tip_kan), 8)
                    values.SetValue(New TypedValue(1000, Mat_kan), 9)
                    values.SetValue(New TypedValue(1000, Pro_kan), 10)
                    values.SetValue(New TypedValue(1000, "L45"), 11)
                    values.SetValue(New TypedValue(1000, "ISSOe45_"), 12)
                    values.SetValue(New TypedValue(1000, "0"), 13)
                    values.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    values.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim rb As New ResultBuffer(values)
                    br.XData = rb

                    ' Z is forced to 0 so the reference lies on the XY plane whatever elevation
                    ' the drag left.
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)

                    ' Model space is opened for write only after the placement is accepted, and
                    ' only this branch sets its Origin to insPt.
                    Dim btr1 As BlockTableRecord = DirectCast(tran.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    btr1.Origin = insPt
                    btr1.AppendEntity(br)
                    tran.AddNewlyCreatedDBObject(br, True)
                    ' Committing makes the new definition, the RegApp record and the reference
                    ' permanent together. Exit Sub leaves before the shared End If.
                    rt.Dispose()
                    tran.Commit()
                    tran.Dispose()
                    Exit Sub

                Else
                    ' The reference was never added to the database, so it has to be disposed
                    ' here.
                    br.Dispose()
                End If 'Identifikator


            Else
                ' This branch reuses the existing definition. It follows the same drag, label
                ' remap and XData steps, without rebuilding geometry and without setting the model
                ' space Origin.
                Dim strBlockName As String
                strBlockName = "ISSOe45_REAL" & imeLejera & "_" & strDN2
                Dim btrid As ObjectId = bt(strBlockName)
                Dim br As BlockReference = New BlockReference(insPt, btrid)
                identifikator = 0
                br.Rotation = dbRot
                Dim ips As New insertBlock(br)
                Dim pr As PromptResult
                pr = doc.Editor.Drag(ips)
                If identifikator = 1 Then

                    Dim rt As RegAppTable = DirectCast(tran.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If rt.Has("ISSObjekt") = False Then
                        rt.UpgradeOpen()
                        Dim rtr As New RegAppTableRecord
                        rtr.Name = "ISSObjekt"
                        rt.Add(rtr)
                        tran.AddNewlyCreatedDBObject(rtr, True)
                    End If

                    Dim strdn1 As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then strdn1 = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strdn1 = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strdn1 = "DN 150"
                    If strdn = "DN 50" And Mat_kan = "As" Then strdn1 = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strdn1 = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strdn1 = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strdn1 = "DN 150"

                    Dim strTemp As String
                    strTemp = ISSdllv17.racunanje_elbow45_S(decRad, kf, sirinaDN)
                    If Mid(kf.ToString, 2, 1) = "." Then strTemp = strTemp.Replace(",", ".")
                    If Mid(kf.ToString, 2, 1) = "," Then strTemp = strTemp.Replace(".", ",")
                    Dim array As String()
                    array = strTemp.Split("/"c)

                    Dim values(15) As TypedValue
                    values.SetValue(New TypedValue(1001, array(0)), 0)
                    values.SetValue(New TypedValue(1000, array(1)), 1)
                    values.SetValue(New TypedValue(1000, array(2)), 2)
                    values.SetValue(New TypedValue(1000, array(3)), 3)
                    values.SetValue(New TypedValue(1000, array(4)), 4)
                    values.SetValue(New TypedValue(1000, array(5)), 5)
                    values.SetValue(New TypedValue(1000, array(6)), 6)

                    values.SetValue(New TypedValue(1000, strdn1), 7)
                    values.SetValue(New TypedValue(1000, Tip_kan), 8)
                    values.SetValue(New TypedValue(1000, Mat_kan), 9)
                    values.SetValue(New TypedValue(1000, Pro_kan), 10)
                    values.SetValue(New TypedValue(1000, "L45"), 11)
                    values.SetValue(New TypedValue(1000, "ISSOe45_"), 12)
                    values.SetValue(New TypedValue(1000, "0"), 13)
                    values.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    values.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim rb As New ResultBuffer(values)
                    br.XData = rb

                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)

                    Dim btr As BlockTableRecord = DirectCast(tran.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    btr.AppendEntity(br)
                    tran.AddNewlyCreatedDBObject(br, True)
                    rt.Dispose()
                    tran.Commit()
                    tran.Dispose()
                Else
                    ' The placement was rejected, so the detached reference is freed and nothing
                    ' in the drawing changes.
                    br.Dispose()
                End If

            End If
        End Using
    End Sub

End Module
