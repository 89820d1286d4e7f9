Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Geometry
Imports System.Math
Imports ZwSoft.Internal
Imports ZwSoft.ZwCAD.Colors
Imports System.Windows.Forms
Imports ZwSoft.ZwCAD.Windows
Partial Public Module Module1
    ''' <summary>
    ''' Asks for a point, then places a reference to a block whose name joins imeLejera with both DN
    ''' values, rotated by dbRot radians. The block definition is drawn only on the first call for a
    ''' given name, and every later call inserts another reference to it. Each call adds one
    ''' reference inside a single transaction.
    ''' </summary>
    Sub RotBranche90_2(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim strSat As String = TimeOfDay.Hour.ToString
        Dim strMinuta As Object = TimeOfDay.Minute.ToString
        Dim strSekunda As Object = TimeOfDay.Second.ToString
        Dim strVrijeme As String = strSat & strMinuta & strSekunda
        Dim strDan As String = Date.Now.Day.ToString
        Dim strMjesec As String = Date.Now.Month.ToString
        Dim strGodina As String = Date.Now.Year.ToString
        Dim promptPointOptions As New PromptPointOptions("")
        promptPointOptions.Message = vbLf & "Enter insertion point of the object: "
        Dim promptPointResult As PromptPointResult = doc.Editor.GetPoint(promptPointOptions)
        Dim ptText As Point3d = promptPointResult.Value
        ' Z is set to 0 so the insertion point lies at elevation zero, whatever Z the pick
        ' returned.
        Dim ptInsert As New Point3d(ptText.X, ptText.Y, 0)
        ' A cancelled prompt leaves before the transaction starts, so nothing in the drawing
        ' changes.
        If promptPointResult.Status = PromptStatus.Cancel Then Exit Sub
        ' Both sizes are DN divided by 32 in floating point. DN 160 gives 5 and DN 110 gives
        ' 3.4375.
        Dim dbVelicCrte As Double = decDNveci / 32
        Dim dbScale As Double = decDNveci / decDNmanji
        Dim dbVelicSlova As Double = decDNmanji / 32
        ' ptZ1 and ptZ2 lie 6.6*dbVelicCrte from the pick, forward and back along dbRot, which is
        ' 33 units each way with DN 160. The block's end lines sit at x -6.6 and 6.6 in the same
        ' units. Inserting at ptZ1 therefore puts the left end on the picked point, and inserting
        ' at ptZ2 puts the right end there.
        Dim ptZ1 As Point3d = PolarPoint(ptInsert, (0 + dbRot), 6.6 * dbVelicCrte)
        Dim ptZ2 As Point3d = PolarPoint(ptInsert, (3.14159265 + dbRot), 6.6 * dbVelicCrte)
        Dim ptTemp As Point3d = ptInsert
        ' "M" and "G" choose which end lands on the pick, and any other value centres the symbol
        ' on it.
        If strTocka = "M" Then ptTemp = ptZ1
        If strTocka = "G" Then ptTemp = ptZ2
        Dim ptZero As New Point3d(0, 0, 0)
        ' The definition and the reference are created in one transaction, so nothing is kept
        ' unless Commit is reached.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            'crtanje bloka
            If Not bt.Has("MELREMEXOb903_REAL" & imeLejera & Str(decDNveci) & Str(decDNmanji)) Then
                ' The table was opened for read. Write access is needed only when a definition is
                ' added.
                bt.UpgradeOpen()
                Dim btrLD As New BlockTableRecord
                btrLD.Name = "MELREMEXOb903_REAL" & imeLejera & Str(decDNveci) & Str(decDNmanji)
                ' Explodable False keeps references to this definition from being exploded in the
                ' editor.
                btrLD.Explodable = False
                ' The record is added to the table and registered before its entities are
                ' appended. The entities themselves are registered with the transaction in the
                ' loop further down.
                bt.Add(btrLD)
                tr.AddNewlyCreatedDBObject(btrLD, True)
                Dim csR1 As New Circle
                csR1.SetDatabaseDefaults(db)
                csR1.Center = ptZero
                ' Circle radii follow the smaller DN while the end lines follow the larger one.
                ' With DN 160/110 the radii are 5.5 and about 7.9, against end half-heights of 8
                ' and 11.5.
                csR1.Radius = 1.6 * dbVelicSlova
                btrLD.AppendEntity(csR1)
                Dim csR2 As New Circle
                csR2.SetDatabaseDefaults(db)
                csR2.Center = ptZero
                csR2.Radius = 2.3 * dbVelicSlova
                btrLD.AppendEntity(csR2)
                '--- linija 3 ---
                '---> 3.1
                Dim ptLR2 As Point3d = PolarPoint(ptZero, 3.14159265, 6.6 * dbVelicCrte)
                ' Angles are in radians: 4.71238898 points down and 1.57079633 up. Going down 1.6
                ' and then up 3.2 gives a vertical line from y -1.6 to 1.6, centred on the X axis.
                Dim ptL3_1 As Point3d = PolarPoint(ptLR2, 4.71238898, 1.6 * dbVelicCrte)
                Dim ptL3_2 As Point3d = PolarPoint(ptL3_1, 1.57079633, 3.2 * dbVelicCrte)
                Dim ln3_1 As New Line(ptL3_1, ptL3_2)
                ln3_1.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_1)
                ' 0.5657 is 0.4 times the square root of 2, so each 45° step moves 0.4 along both
                ' axes. Here ptL3_3 lands at (-6.2, -2.0) in dbVelicCrte units.
                Dim ptL3_3 As Point3d = PolarPoint(ptL3_1, 5.49778714, 0.5657 * dbVelicCrte)
                Dim ln3_2 As New Line(ptL3_1, ptL3_3)
                ln3_2.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_2)
                Dim ptL3_4 As Point3d = PolarPoint(ptL3_3, 0, 2 * dbVelicCrte)
                Dim ln3_3 As New Line(ptL3_3, ptL3_4)
                ln3_3.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_3)
                Dim ptL3_5 As Point3d = PolarPoint(ptL3_4, 4.71238898, 0.3 * dbVelicCrte)
                Dim ln3_4 As New Line(ptL3_4, ptL3_5)
                ln3_4.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_4)
                Dim ptL3_6 As Point3d = PolarPoint(ptL3_5, 0, 0.4 * dbVelicCrte)
                Dim ln3_5 As New Line(ptL3_5, ptL3_6)
                ln3_5.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_5)
                '---> 3.2
                Dim ptL3_7 As Point3d = PolarPoint(ptL3_2, 0.78539816, 0.5657 * dbVelicCrte)
                Dim ln3_6 As New Line(ptL3_2, ptL3_7)
                ln3_6.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_6)
                Dim ptL3_8 As Point3d = PolarPoint(ptL3_7, 0, 2 * dbVelicCrte)
                Dim ln3_7 As New Line(ptL3_7, ptL3_8)
                ln3_7.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_7)
                Dim ptL3_9 As Point3d = PolarPoint(ptL3_8, 1.57079633, 0.3 * dbVelicCrte)
                Dim ln3_8 As New Line(ptL3_8, ptL3_9)
                ln3_8.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_8)
                Dim ptL3_10 As Point3d = PolarPoint(ptL3_9, 0, 0.4 * dbVelicCrte)
                Dim ln3_9 As New Line(ptL3_9, ptL3_10)
                ln3_9.SetDatabaseDefaults(db)
                btrLD.AppendEntity(ln3_9)
                ' These three lines close the stepped end with verticals at x -4.2 from -2.3 to
                ' 2.3, at x -6.2 from -2 to 2, and at x -3.8 from -2.3 to 2.3.
                Dim lin3_10 As New Line(ptL3_5, ptL3_9)
                lin3_10.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin3_10)
                Dim lin3_11 As New Line(ptL3_3, ptL3_7)
                lin3_11.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin3_11)
                Dim lin3_12 As New Line(ptL3_6, ptL3_10)
                lin3_12.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin3_12)
                ' ptL3_13 and ptL3_14 are not drawn here. They sit at (-3.8, 1.6) and (-3.8, -1.6)
                ' and anchor the body lines that join the two ends.
                Dim ptL3_13 As Point3d = PolarPoint(ptL3_10, 4.71238898, 0.7 * dbVelicCrte)
                Dim ptL3_14 As Point3d = PolarPoint(ptL3_6, 1.57079633, 0.7 * dbVelicCrte)
                '--- linija 6 ---
                '---> L6.1
                Dim ptL6_1 As Point3d = PolarPoint(ptZero, 0, 6.6 * dbVelicCrte)
                Dim ptL6_2 As Point3d = PolarPoint(ptL6_1, 4.71238898, 2.3 * dbVelicCrte)
                Dim ptL6_3 As Point3d = PolarPoint(ptL6_2, 1.57079633, 4.6 * dbVelicCrte)
                Dim lin6_1 As New Line(ptL6_2, ptL6_3)
                lin6_1.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_1)
                '---> L6.2
                Dim ptL6_4 As Point3d = PolarPoint(ptL6_2, 3.14159265, 0.4 * dbVelicCrte)
                Dim lin6_2 As New Line(ptL6_2, ptL6_4)
                lin6_2.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_2)
                '---> L6.3
                Dim ptL6_5 As Point3d = PolarPoint(ptL6_4, 1.57079633, 0.3 * dbVelicCrte)
                Dim lin6_3 As New Line(ptL6_4, ptL6_5)
                lin6_3.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_3)
                '---> L6.4
                Dim ptL6_6 As Point3d = PolarPoint(ptL6_5, 3.14159265, 2 * dbVelicCrte)
                Dim lin6_4 As New Line(ptL6_5, ptL6_6)
                lin6_4.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_4)
                '---> L6.5
                Dim ptL6_7 As Point3d = PolarPoint(ptL6_6, 2.35619449, 0.5657 * dbVelicCrte)
                Dim lin6_5 As New Line(ptL6_6, ptL6_7)
                lin6_5.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_5)
                '---> L6.6
                Dim ptL6_8 As Point3d = PolarPoint(ptL6_3, 3.14159265, 0.4 * dbVelicCrte)
                Dim lin6_6 As New Line(ptL6_3, ptL6_8)
                lin6_6.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_6)
                '---> L6.7
                Dim ptL6_9 As Point3d = PolarPoint(ptL6_8, 4.71238898, 0.3 * dbVelicCrte)
                Dim lin6_7 As New Line(ptL6_8, ptL6_4)
                lin6_7.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_7)
                Dim ptL6_10 As Point3d = PolarPoint(ptL6_9, 3.14159265, 2 * dbVelicCrte)
                Dim lin6_8 As New Line(ptL6_9, ptL6_10)
                lin6_8.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_8)
                ' The 225 degree chamfer ends at (3.8, 1.6), level with ptL3_13, just as ptL6_7 at
                ' (3.8, -1.6) is level with ptL3_14.
                Dim ptL6_11 As Point3d = PolarPoint(ptL6_10, 3.92699082, 0.5657 * dbVelicCrte)
                Dim lin6_9 As New Line(ptL6_10, ptL6_11)
                lin6_9.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_9)
                Dim lin6_10 As New Line(ptL6_6, ptL6_10)
                lin6_10.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_10)
                Dim lin6_11 As New Line(ptL6_7, ptL6_11)
                lin6_11.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin6_11)
                ' lin7_1 and lin7_2 are the body's top and bottom, horizontal at y 1.6 and -1.6
                ' from x -3.8 to 3.8. With DN 160 they are 38 units long and 16 apart.
                Dim lin7_1 As New Line(ptL3_13, ptL6_11)
                lin7_1.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin7_1)
                Dim lin7_2 As New Line(ptL3_14, ptL6_7)
                lin7_2.SetDatabaseDefaults(db)
                btrLD.AppendEntity(lin7_2)
                ' Each of the 27 entities appended above is registered here. A new entity added to
                ' the drawing steps must also be listed here to be registered like the others.
                For Each entNew As Entity In New Entity() {csR1, csR2, ln3_1, ln3_2, ln3_3, ln3_4, ln3_5, ln3_6, ln3_7, ln3_8, ln3_9, lin3_10, lin3_11, lin3_12, _
                        lin6_1, lin6_2, lin6_3, lin6_4, lin6_5, lin6_6, lin6_7, lin6_8, lin6_9, lin6_10, lin6_11, lin7_1, lin7_2}
                    tr.AddNewlyCreatedDBObject(entNew, True)
                Next
                Dim blref As BlockReference
                Dim vrTemp As ObjectId
                ' The id is looked up by name from the table, which finds the record added above
                ' because it was added in this same transaction.
                vrTemp = bt(btrLD.Name)
                blref = New BlockReference(ptTemp, vrTemp)
                ' Model space is opened for write so it can take the new reference.
                Dim btrR As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                btrR.Origin = ptZero
                btrR.AppendEntity(blref)
                ' Rotation is in radians about ptTemp, matching the directions used for ptZ1 and
                ' ptZ2.
                blref.Rotation = dbRot
                tr.AddNewlyCreatedDBObject(blref, True)
                tr.Commit()
                ' Leaving here stops the insertion code below from adding a second reference. The
                ' Using block still disposes the transaction.
                Exit Sub
            End If
            ' The definition already exists, so only a reference is added. Its geometry is not
            ' redrawn, so changes to the drawing steps above leave existing definitions as they
            ' are.
            Dim strNameZ As String = "MELREMEXOb903_REAL" & imeLejera & Str(decDNveci) & Str(decDNmanji)
            Dim vrZCTemp As ObjectId
            vrZCTemp = bt(strNameZ)
            Dim blrefZ As BlockReference
            blrefZ = New BlockReference(ptTemp, vrZCTemp)
            Dim btrRZ As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            btrRZ.AppendEntity(blrefZ)
            ' This is the same rotation as in the new-definition path, so both paths place the
            ' symbol identically.
            blrefZ.Rotation = dbRot
            tr.AddNewlyCreatedDBObject(blrefZ, True)
            ' Commit keeps the new reference; without it the transaction would end with no change.
            tr.Commit()
            tr.Dispose()
        End Using
    End Sub
End Module
