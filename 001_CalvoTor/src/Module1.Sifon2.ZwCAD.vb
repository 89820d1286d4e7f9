' Draws a ZwCAD block for a pipe fitting and lets the user place it by dragging. On the first call
' for a given name, Sifon2 builds the block definition from lines and a circle. It sizes them with
' a fixed factor of 1.5625 and the module-level kf1. It then wraps a rotated BlockReference in the
' insertBlock jig and reads the module-level identifikator after the drag to decide whether to
' keep the result. On acceptance it registers the ISSObjekt application, attaches 16 XData
' entries, puts the reference on strLejer in model space and commits. Otherwise nothing is
' committed.
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Windows

Partial Public Module Module1

    ''' <summary>
    ''' The definition name combines imeLejera and decDNveci, but the geometry depends only on kf1
    ''' and the fixed scale. A second call with the same name therefore reuses the block exactly as
    ''' it was first built, even if kf1 has changed since.
    ''' </summary>
    Public Sub Sifon2(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim acDoc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database


        ' dbScl and dScl hold the same value but are separate variables. dScl sizes the upper arm
        ' and the circle, and dbScl sizes the square, the left arm and the stored height. Changing
        ' only one of them would make those parts stop matching.
        Dim dbScl As Double = 1.5625
        Dim dScl As Double = 1.5625
        ' This point is the block's base point and also the initial insertion point of the
        ' reference. The jig moves the reference from here.
        Dim pPocetnaTacka As Point3d = New Point3d(0, 0, 0)


        Dim pnt3 As Point3d

        ' All work happens in one transaction. It is committed only when the user accepts the
        ' drag, so a cancelled drag also discards a block definition created during this call.
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            Dim line1 As Line

            Dim pc1, pc2, pc3, pc4, pc5, pc6, pc7, pc8, pc9, pc10 As Point3d


            Dim cir As Circle

            Dim pc11, pc12, pc13, pc14, pc15, pc16, pc17, pc18, pc19, pc20, pc21, pc22, pc23, pc24, pc25, pc26, pc27, pc28 As Point3d

            ' The block table is upgraded for write only when a new definition has to be added.
            ' The reuse branch below keeps it open for read.
            If bt.Has("ISSOsif2_REAL" & imeLejera & decDNveci.ToString) = False Then
                bt.UpgradeOpen()

                btr = New BlockTableRecord
                btr.Name = "ISSOsif2_REAL" & imeLejera & decDNveci.ToString

                ' Marking the definition non-explodable keeps each placed reference a single
                ' entity, so its XData stays attached to that one object.
                btr.Explodable = False

                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)

                ' The angle arguments are the radian values π/2 (up), π (left), 3π/2 (down), 0
                ' (right) and the diagonals π/4, 5π/4 and 7π/4. pc1 is 4×1.5625 = 6.25 up from the
                ' base point, on the top edge of the square drawn below. pc2 is a further
                ' 4.4×1.5625×kf1 + 0.4×1.5625 up, which is 7.5 when kf1 is 1.
                pc1 = PolarPoint(pPocetnaTacka, 1.57079633, 4 * dbScl)
                pc2 = PolarPoint(pc1, 1.57079633, 4.4 * dbScl * kf1 + 0.4 * dbScl)

                ' pc3 lies 2.3×1.5625 = 3.59375 to the right of pc2, and pc4 lies 7.1875 left of
                ' pc3. This makes a cap segment centred over pc2.
                pc3 = PolarPoint(pc2, 0, 2.3 * dScl)
                pc4 = PolarPoint(pc3, 3.14159265, 4.6 * dScl)
                pc5 = PolarPoint(pc3, 4.71238898, 0.4 * dScl * kf1)
                pc6 = PolarPoint(pc5, 3.14159265, 0.3 * dScl)
                pc7 = PolarPoint(pc6, 4.71238898, 2 * dScl * kf1)
                ' A diagonal length of 0.5657×1.5625 ≈ 0.884 at 5π/4 steps about 0.625 left and
                ' 0.625 down. The arm narrows by that amount on each side, and pc13 mirrors it at
                ' 7π/4.
                pc8 = PolarPoint(pc7, 3.92699082, 0.5657 * dScl)
                pc9 = PolarPoint(pc8, 4.71238898, 2 * dScl * kf1)
                ' pc10 through pc14 mirror pc5 through pc9 about the arm's centre line. The
                ' offsets are the same but point in the opposite horizontal direction.
                pc10 = PolarPoint(pc4, 4.71238898, 0.4 * dScl * kf1)
                pc11 = PolarPoint(pc10, 0, 0.3 * dScl)
                pc12 = PolarPoint(pc11, 4.71238898, 2 * dScl * kf1)
                pc13 = PolarPoint(pc12, 5.49778714, 0.5657 * dScl)
                pc14 = PolarPoint(pc13, 4.71238898, 2 * dScl * kf1)

                line1 = New Line(pc3, pc4)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc3, pc5)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc4, pc10)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc5, pc10)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc6, pc7)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc11, pc12)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc7, pc8)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc12, pc13)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc7, pc12)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc8, pc13)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                ' These two closing segments take their colour from SetDatabaseDefaults instead of
                ' colour 50. They stay distinguishable from the colour-50 outline.
                line1 = New Line(pc8, pc9)
                line1.SetDatabaseDefaults(db)
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc13, pc14)
                line1.SetDatabaseDefaults(db)
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                ' With a radius of 3×1.5625 = 4.6875, the circle sits inside the 12.5 × 12.5
                ' square built from pc15 to pc20. Both are centred on the base point.
                cir = New Circle
                cir.SetDatabaseDefaults(db)
                cir.Center = pPocetnaTacka
                cir.Radius = 3 * dScl
                cir.ColorIndex = 50
                btr.AppendEntity(cir)
                tr.AddNewlyCreatedDBObject(cir, True)

                ' pc15 and pc18 lie 6.25 left and right of the base point. pc16/pc17 and pc19/pc20
                ' lie 6.25 above and below each of them, giving the square's four corners.
                pc15 = PolarPoint(pPocetnaTacka, 3.14159265, 4 * dbScl)
                pc16 = PolarPoint(pc15, 1.57079633, 4 * dbScl)
                pc17 = PolarPoint(pc15, 4.71238898, 4 * dbScl)

                pc18 = PolarPoint(pPocetnaTacka, 0, 4 * dbScl)
                pc19 = PolarPoint(pc18, 1.57079633, 4 * dbScl)
                pc20 = PolarPoint(pc18, 4.71238898, 4 * dbScl)

                'Prvi otvor
                pc21 = PolarPoint(pc15, 1.57079633, 1.6 * dbScl)
                ' The gap between pc21 and pc22 spans 2.5 either side of pc15 on the square's left
                ' edge. The left arm's inner lines end exactly at these two points.
                pc22 = PolarPoint(pc15, 4.71238898, 1.6 * dbScl)

                line1 = New Line(pc16, pc17)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc19, pc20)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc17, pc20)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc16, pc19)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                ' The left arm uses the same length as the pc1-to-pc2 step, 7.5 when kf1 is 1. It
                ' repeats the upper arm's profile turned by a quarter turn.
                pc23 = PolarPoint(pc15, 3.14159265, 4.4 * dbScl * kf1 + 0.4 * dbScl)


                pc24 = PolarPoint(pc23, 4.71238898, 1.6 * dbScl)

                ' pc24 is 2.5 below pc23, and pc25 is 3.2×1.5625 = 5 above pc24, so pc25 ends 2.5
                ' above pc23. This mirrors the cap from pc3 to pc4.
                pc25 = PolarPoint(pc24, 1.57079633, 3.2 * dbScl)

                line1 = New Line(pc24, pc25)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                ' Stepping 0.625 right and 0.625 down, then 0.46875 down at pc28, puts the outer
                ' line pc28–pc29 at 2.5 + 0.625 + 0.46875 = 3.59375 below the axis. This matches
                ' the half-width of the upper arm's cap.
                pc26 = PolarPoint(pc24, 5.49778714, 0.5657 * dbScl)

                line1 = New Line(pc24, pc26)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                pc27 = PolarPoint(pc26, 0, 2 * dbScl * kf1)

                line1 = New Line(pc26, pc27)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                pc28 = PolarPoint(pc27, 4.71238898, 0.3 * dbScl)

                line1 = New Line(pc27, pc28)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                Dim pc29 As Point3d
                pc29 = PolarPoint(pc28, 0, 0.4 * dbScl * kf1)

                line1 = New Line(pc28, pc29)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                Dim pc30 As Point3d
                pc30 = PolarPoint(pc25, 0.78539816, 0.5657 * dbScl)
                line1 = New Line(pc25, pc30)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                Dim pc31 As Point3d
                pc31 = PolarPoint(pc30, 0, 2 * dbScl * kf1)

                line1 = New Line(pc30, pc31)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                Dim pc32 As Point3d
                pc32 = PolarPoint(pc31, 1.57079633, 0.3 * dbScl)

                line1 = New Line(pc31, pc32)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                Dim pc33 As Point3d
                pc33 = PolarPoint(pc32, 0, 0.4 * dbScl * kf1)

                line1 = New Line(pc32, pc33)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc28, pc32)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc26, pc30)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc29, pc33)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                ' pc34 is 0.7×1.5625 = 1.09375 below pc33 and pc35 is the same distance above
                ' pc29. For example, pc29 sits 3.59375 below pc15, so pc35 lands 2.5 below it,
                ' level with pc22. Each connecting line is therefore horizontal.
                Dim pc34 As Point3d
                pc34 = PolarPoint(pc33, 4.71238898, 0.7 * dbScl)

                Dim pc35 As Point3d
                pc35 = PolarPoint(pc29, 1.57079633, 0.7 * dbScl)

                line1 = New Line(pc34, pc21)
                line1.SetDatabaseDefaults(db)
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                line1 = New Line(pc35, pc22)
                line1.SetDatabaseDefaults(db)
                btr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                ' The definition is looked up again by name from the block table to get the
                ' ObjectId the BlockReference needs.
                Dim acId1 As ObjectId = bt(btr.Name)
                Dim acBlkRef As BlockReference


                acBlkRef = New BlockReference(pPocetnaTacka, acId1)

                ' identifikator is module state that the code reads after the drag. Resetting it
                ' first stops a value left from an earlier placement from being taken as
                ' acceptance.
                identifikator = 0
                acBlkRef.Rotation = dbRot
                Dim jig As New insertBlock(acBlkRef)
                acDoc.Editor.Drag(jig)

                ' A value of 1 is the only case treated as acceptance. Any other value leads to
                ' disposal below without a commit.
                If identifikator = 1 Then

                    Dim rgTable As RegAppTable
                    rgTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    ' The application name must exist in the RegAppTable before XData that starts
                    ' with it under group code 1001 can be attached. It is added only once per
                    ' drawing.
                    If rgTable.Has("ISSObjekt") = False Then
                        rgTable.UpgradeOpen()
                        Dim rgNewTableRec As New RegAppTableRecord

                        rgNewTableRec.Name = "ISSObjekt"
                        rgTable.Add(rgNewTableRec)
                        tr.AddNewlyCreatedDBObject(rgNewTableRec, True)
                    End If

                    Dim strtip_kan As String
                    strtip_kan = "S"

                    Dim strPodtip_kan As String
                    strPodtip_kan = "IssObjekt"

                    Dim strMat_rog As String
                    strMat_rog = "IssObjekt"

                    Dim strDNZapis As String
                    strDNZapis = strdn
                    ' An "As" material with DN 50 is stored as DN 56. Every other combination
                    ' keeps the diameter text passed in.
                    If strdn = "DN 50" And Mat_kan = "As" Then strDNZapis = "DN 56"

                    Dim strTISummary As String
                    strTISummary = "IssObjekt"

                    Dim dblVisinaZdenca As Double
                    ' The stored height repeats the arm length used for pc2 and pc23, so it stays
                    ' equal to the drawn length. It becomes text with the current culture's number
                    ' format, joined to the angle by a semicolon.
                    dblVisinaZdenca = 4.4 * dbScl * kf1 + 0.4 * dbScl

                    Dim dblUgaoZdenca As Double
                    dblUgaoZdenca = 0

                    ' The array declared with upper bound 15 holds 16 entries. Entry 0 is the 1001
                    ' application name and entries 1 to 15 are 1000 strings placed by index, so
                    ' changing an index moves a value to a different position in the stored list.
                    Dim rgXData(15) As TypedValue

                    rgXData.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    rgXData.SetValue(New TypedValue(1000, dblVisinaZdenca.ToString & ";" & dblUgaoZdenca.ToString), 1)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 2)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 3)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 4)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 5)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 6)
                    rgXData.SetValue(New TypedValue(1000, strDNZapis), 7)
                    ' Tip_kan, Mat_kan and Pro_kan are module-level values. They are copied as
                    ' they stand at the moment of acceptance, not when the definition was built.
                    rgXData.SetValue(New TypedValue(1000, Tip_kan), 8)
                    rgXData.SetValue(New TypedValue(1000, Mat_kan), 9)
                    rgXData.SetValue(New TypedValue(1000, Pro_kan), 10)

                    rgXData.SetValue(New TypedValue(1000, strtip_kan), 11)
                    rgXData.SetValue(New TypedValue(1000, "ISSOsif2_"), 12)
                    rgXData.SetValue(New TypedValue(1000, "0"), 13)
                    rgXData.SetValue(New TypedValue(1000, strPodtip_kan), 14)
                    rgXData.SetValue(New TypedValue(1000, strTISummary), 15)


                    Dim rb As New ResultBuffer(rgXData)

                    acBlkRef.XData = rb

                    ' The drag may leave a non-zero Z, so the reference is flattened onto Z = 0
                    ' while keeping the X and Y the user chose.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    ' SetDatabaseDefaults assigns the current layer, so the layer has to be set
                    ' after it. The reverse order would lose strLejer. imeLejera only shapes the
                    ' block name and does not choose the layer.
                    acBlkRef.SetDatabaseDefaults(db)
                    acBlkRef.Layer = strLejer

                    Dim btblRecRz As BlockTableRecord
                    btblRecRz = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch resets the model space origin to the base point before the
                    ' reference is appended. The reuse branch leaves the origin untouched.
                    btblRecRz.Origin = pPocetnaTacka
                    btblRecRz.AppendEntity(acBlkRef)
                    tr.AddNewlyCreatedDBObject(acBlkRef, True)

                    rgTable.Dispose()
                    ' Committing here is what keeps the new block definition, the registered
                    ' application and the placed reference. The Exit Sub then leaves through the
                    ' Using block.
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                Else
                    ' The reference was never added to the database, so it is disposed directly.
                    ' The uncommitted transaction ends at End Using and rolls back the definition
                    ' created above.
                    acBlkRef.Dispose()
                End If
            Else
                ' When the definition already exists, no geometry is drawn. The existing record is
                ' reused with whatever kf1 was in effect when it was first built.
                Dim acId1 As ObjectId = bt("ISSOsif2_REAL" & imeLejera & decDNveci.ToString)
                Dim acBlkRef As BlockReference

                acBlkRef = New BlockReference(pPocetnaTacka, acId1)

                identifikator = 0
                acBlkRef.Rotation = dbRot
                Dim jig As New insertBlock(acBlkRef)
                acDoc.Editor.Drag(jig)

                If identifikator = 1 Then

                    Dim rgTable As RegAppTable
                    rgTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If rgTable.Has("ISSObjekt") = False Then
                        rgTable.UpgradeOpen()
                        Dim rgNewTableRec As New RegAppTableRecord

                        rgNewTableRec.Name = "ISSObjekt"
                        rgTable.Add(rgNewTableRec)
                        tr.AddNewlyCreatedDBObject(rgNewTableRec, True)
                    End If

                    Dim strtip_kan As String
                    strtip_kan = "S"

                    Dim strPodtip_kan As String
                    strPodtip_kan = "IssObjekt"

                    Dim strMat_rog As String
                    strMat_rog = "IssObjekt"

                    Dim strDNZapis As String
                    strDNZapis = strdn
                    ' The reuse branch writes the same DN substitution and XData layout as the
                    ' creation branch, so references placed from either path carry identical
                    ' entries.
                    If strdn = "DN 50" And Mat_kan = "As" Then strDNZapis = "DN 56"

                    Dim strTISummary As String
                    strTISummary = "IssObjekt"

                    Dim dblVisinaZdenca As Double
                    dblVisinaZdenca = 4.4 * dbScl * kf1 + 0.4 * dbScl

                    Dim dblUgaoZdenca As Double
                    dblUgaoZdenca = 0

                    Dim rgXData(15) As TypedValue

                    rgXData.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    rgXData.SetValue(New TypedValue(1000, dblVisinaZdenca.ToString & ";" & dblUgaoZdenca.ToString), 1)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 2)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 3)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 4)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 5)
                    rgXData.SetValue(New TypedValue(1000, "0" & ";" & "0"), 6)
                    rgXData.SetValue(New TypedValue(1000, strDNZapis), 7)
                    rgXData.SetValue(New TypedValue(1000, Tip_kan), 8)
                    rgXData.SetValue(New TypedValue(1000, Mat_kan), 9)
                    rgXData.SetValue(New TypedValue(1000, Pro_kan), 10)

                    rgXData.SetValue(New TypedValue(1000, strtip_kan), 11)
                    rgXData.SetValue(New TypedValue(1000, "ISSOsif2_"), 12)
                    rgXData.SetValue(New TypedValue(1000, "0"), 13)
                    rgXData.SetValue(New TypedValue(1000, strPodtip_kan), 14)
                    rgXData.SetValue(New TypedValue(1000, strTISummary), 15)


                    Dim rb As New ResultBuffer(rgXData)

                    acBlkRef.XData = rb

                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    acBlkRef.SetDatabaseDefaults(db)
                    acBlkRef.Layer = strLejer

                    Dim btblRecRz As BlockTableRecord
                    btblRecRz = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Unlike the creation branch, the model space origin is not set here before
                    ' the accepted reference is appended and committed.
                    btblRecRz.AppendEntity(acBlkRef)
                    tr.AddNewlyCreatedDBObject(acBlkRef, True)
                    rgTable.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' As in the creation branch, a cancelled drag disposes the unadded reference
                    ' and leaves the transaction uncommitted.
                    acBlkRef.Dispose()
                End If
            End If


        End Using


    End Sub
End Module
