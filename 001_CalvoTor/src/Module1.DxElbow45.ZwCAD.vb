' Builds a block of lines for a 45-degree fitting and lets the user place a reference to it by
' dragging. The block name joins a fixed prefix, imeLejera and the part of strdn after its first
' three characters. If a block with that name already exists, its geometry is reused untouched.
' Point positions come from decRad and the module-level sirinaDN, kf, udaljenost1 and udaljenost2,
' so those must be set before the call. The shared flag identifikator is cleared before each drag,
' and only a value of 1 afterwards commits the transaction and triggers Elbow45fordxelbow45; any
' other value leaves the transaction uncommitted when the Using block ends.
Imports System.Data.OleDb
Imports Newtonsoft.Json

Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' decRad only scales lengths along the run, through 2 * decRad * kf and 0.4 * decRad * kf.
    ''' dbRot goes straight to the reference's Rotation, in radians. strTocka is not used here and
    ''' is only passed on at the end.
    ''' </summary>
    Sub DxElbow45(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The origin is the base point for all block geometry and the start position of the
        ' reference before the jig moves it.
        Dim InsPt As Point3d = New Point3d(0, 0, 0)
        ' Keeps the text after the first three characters, for example "ABC123" gives "123". A
        ' three-character strdn gives an empty suffix, and a shorter one makes Mid throw because
        ' its length argument becomes negative.
        Dim strBrojDN As String = Mid(strdn, 4, Len(strdn) - 3)

        ' If the transaction is never committed, disposing it at End Using rolls back everything
        ' added here, including a newly created block definition.
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable
            blkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acLine As Line

            ' adding new
            If Not blkTbl.Has("ISSOdxe45_REAL" & imeLejera & "_" & strBrojDN) Then
                ' The table was opened ForRead, and it must be upgraded to write before Add can
                ' insert a record.
                blkTbl.UpgradeOpen()

                ' Add the new block to the block table
                Dim acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = "ISSOdxe45_REAL" & imeLejera & "_" & strBrojDN
                ' References to this block cannot be exploded into loose lines.
                acBlkTblRec.Explodable = False
                blkTbl.Add(acBlkTblRec)
                ' Registering the record with the transaction ties its fate to the commit below.
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                Dim OznakaDN, OznakaDN2 As Point3d
                Dim Elb11, Elb12, Elb13, Elb14, Elb15, Elb16, Elb17, Elb18, Elb19, Elb110, Elb111, Elb112, Elb113, Elb114, Elb115, Elb116 As Point3d
                Dim Elb21, Elb22, Elb23, Elb24, Elb25, Elb26, Elb27, Elb28, Elb29, Elb210 As Point3d
                Dim Elb31, Elb32, Elb33, Elb34, Elb35, Elb36, Elb37, Elb38, Elb39, Elb310, Elb311, Elb312, Elb313, Elb314, Elb315, Elb316 As Point3d

                ' First group anchor, udaljenost1 to the left of the origin; OznakaDN2 is the
                ' third group's anchor, udaljenost2 below the origin.
                OznakaDN = PolarPoint(InsPt, 3.141592653, udaljenost1) '180 stupnjeva u radijanima
                OznakaDN2 = PolarPoint(InsPt, 4.71238898, udaljenost2) '270 stupnjeva u radijanima
                ' Example with sirinaDN = 10 and decRad * kf = 5, relative to OznakaDN: Elb11 (0,
                ' 16), Elb12 (0, -16), Elb13 (6.627, 16), Elb14 (-6.627, -16), Elb15 (-16.627,
                ' -16).
                Elb11 = PolarPoint(OznakaDN, 1.57079633, 1.6 * sirinaDN) '90 stupnjeva u radijanima
                Elb12 = PolarPoint(OznakaDN, 4.71238898, 1.6 * sirinaDN) '270 stupnjeva u radijanima
                Elb13 = PolarPoint(Elb11, 0, 0.6627 * sirinaDN)
                Elb14 = PolarPoint(Elb12, 3.141592653, 0.6627 * sirinaDN) '180 stupnjeva u radijanima
                Elb15 = PolarPoint(Elb14, 3.14159265, 2 * decRad * kf)
                ' Bottom outline edge of the first group, 2 * decRad * kf long.
                acLine = New Line(Elb14, Elb15)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                Elb16 = PolarPoint(Elb15, 1.57079633, 3.2 * sirinaDN) '90 stupnjeva u radijanima
                ' Elb16 sits 3.2 * sirinaDN above Elb15, level with Elb13, so this top edge is
                ' horizontal and 1.3254 * sirinaDN longer than the bottom one (23.254 versus 10 in
                ' the example).
                acLine = New Line(Elb13, Elb16)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Elb17 and Elb112 extend 0.7 * sirinaDN beyond the outline. Together with Elb18
                ' and Elb113 they form a rectangle 0.4 * decRad * kf wide and 4.6 * sirinaDN tall.
                Elb17 = PolarPoint(Elb15, 4.71238898, 0.7 * sirinaDN) '270 stupnjeva u radijanima
                Elb18 = PolarPoint(Elb17, 3.14159265, 0.4 * decRad * kf) '180 stupnjeva u radijanima
                ' Elb19 and Elb114 step back 0.3 * sirinaDN, so the next rectangle is 4.0 *
                ' sirinaDN tall and 2 * decRad * kf wide.
                Elb19 = PolarPoint(Elb18, 1.57079633, 0.3 * sirinaDN) '90 stupnjeva u radijanima
                Elb110 = PolarPoint(Elb19, 3.14159265, 2 * decRad * kf)
                ' 0.5657 is about 0.4 times the square root of 2, so a 45-degree step moves 0.4 *
                ' sirinaDN on each axis. Elb111 and Elb116 therefore end 3.2 * sirinaDN apart,
                ' matching the outline height.
                Elb111 = PolarPoint(Elb110, 2.35619449, 0.5657 * sirinaDN) '135 stupnjeva u radijanima
                Elb112 = PolarPoint(Elb16, 1.57079633, 0.7 * sirinaDN) '90 stupnjeva u radijanima
                Elb113 = PolarPoint(Elb112, 3.14159265, 0.4 * decRad * kf) '180 stupnjeva u radijanima
                Elb114 = PolarPoint(Elb113, 4.71238898, 0.3 * sirinaDN) '270 stupnjeva u radijanima
                Elb115 = PolarPoint(Elb114, 3.14159265, 2 * decRad * kf)
                Elb116 = PolarPoint(Elb115, 3.92699082, 0.5657 * sirinaDN) '225 stupnjeva u radijanima
                ' Colour index 50 marks the detail lines; the outline lines keep the database
                ' default colour.
                acLine = New Line(Elb17, Elb112)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb17, Elb18)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb112, Elb113)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb113, Elb18)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)
                ' Setting the colour after registration still takes effect, because the line stays
                ' open for write until the transaction ends.
                acLine.ColorIndex = 50

                acLine = New Line(Elb19, Elb110)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb114, Elb115)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb110, Elb115)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb115, Elb116)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' These two diagonals and the closing vertical line form the chamfered far end of
                ' the first group.
                acLine = New Line(Elb110, Elb111)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb111, Elb116)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' The second group repeats the first group's pattern turned to the 315 and 45
                ' degree directions. It starts from the same Elb14 and Elb13 as the first group.
                Elb21 = PolarPoint(Elb14, 5.49778714, 2 * decRad * kf) '315 stupnjeva u radijanima
                acLine = New Line(Elb14, Elb21)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                Elb22 = PolarPoint(Elb21, 0.78539816, 3.2 * sirinaDN) '45 stupnjeva u radijanima
                acLine = New Line(Elb13, Elb22)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' A 270-degree step of 0.5657 * sirinaDN splits into 0.4 * sirinaDN along each of
                ' the 225 and 315 degree axes. This gives the same chamfer offset as in the first
                ' group, now in the turned frame.
                Elb23 = PolarPoint(Elb21, 4.71238898, 0.5657 * sirinaDN) '270 stupnjeva u radijanima
                Elb24 = PolarPoint(Elb23, 5.49778714, 2 * decRad * kf) '315 stupnjeva u radijanima
                Elb25 = PolarPoint(Elb24, 3.92699082, 0.3 * sirinaDN) '225 stupnjeva u radijanima
                ' Elb26 and Elb210 close the thin 0.4 * decRad * kf rectangle at the end of the
                ' turned leg, like Elb18 and Elb113 in the first group.
                Elb26 = PolarPoint(Elb25, 5.49778714, 0.4 * decRad * kf) '315 stupnjeva u radijanima
                Elb27 = PolarPoint(Elb22, 0, 0.5657 * sirinaDN)
                Elb28 = PolarPoint(Elb27, 5.49778714, 2 * decRad * kf) '315 stupnjeva u radijanima
                Elb29 = PolarPoint(Elb28, 0.78539816, 0.3 * sirinaDN) '45 stupnjeva u radijanima
                Elb210 = PolarPoint(Elb29, 5.49778714, 0.4 * decRad * kf) '315 stupnjeva u radijanima
                acLine = New Line(Elb21, Elb22)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb21, Elb23)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb22, Elb27)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb23, Elb27)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb23, Elb24)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb27, Elb28)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb25, Elb29)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb25, Elb26)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb29, Elb210)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb26, Elb210)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' The third group is centred on OznakaDN2: Elb31 and Elb32 are 3.2 * sirinaDN
                ' apart horizontally, and Elb33 and Elb34 are shifted 0.6627 * sirinaDN up and
                ' down.
                Elb31 = PolarPoint(OznakaDN2, 0, 1.6 * sirinaDN)
                Elb32 = PolarPoint(OznakaDN2, 3.141592653, 1.6 * sirinaDN) '180 stupnjeva u radijanima
                Elb33 = PolarPoint(Elb31, 1.57079633, 0.6627 * sirinaDN) '90 stupnjeva u radijanima
                Elb34 = PolarPoint(Elb32, 4.71238898, 0.6627 * sirinaDN) '270 stupnjeva u radijanima
                ' Elb35 and Elb36 draw a slanted outline at 135 and 45 degrees, while Elb37 and
                ' Elb38 give a straight outline running down from Elb34.
                Elb35 = PolarPoint(Elb34, 2.35619449, 2 * decRad * kf) '135 stupnjeva u radijanima
                acLine = New Line(Elb34, Elb35)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                Elb36 = PolarPoint(Elb35, 0.78539816, 3.2 * sirinaDN) '45 stupnjeva u radijanima
                acLine = New Line(Elb33, Elb36)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                Elb37 = PolarPoint(Elb34, 4.71238898, 2 * decRad * kf) '270 stupnjeva u radijanima
                acLine = New Line(Elb34, Elb37)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                Elb38 = PolarPoint(Elb37, 0, 3.2 * sirinaDN)
                acLine = New Line(Elb33, Elb38)
                acLine.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Here the chamfer comes first: Elb39 and Elb313 lie 0.4 * sirinaDN outward and
                ' downward from Elb37 and Elb38, so they are 4.0 * sirinaDN apart.
                Elb39 = PolarPoint(Elb37, 3.92699082, 0.5657 * sirinaDN) '225 stupnjeva u radijanima
                Elb310 = PolarPoint(Elb39, 4.71238898, 2 * decRad * kf) '270 stupnjeva u radijanima
                ' Elb311 and Elb315 widen by 0.3 * sirinaDN each side to 4.6 * sirinaDN, and the
                ' final rectangle runs 0.4 * decRad * kf further down.
                Elb311 = PolarPoint(Elb310, 3.14159265, 0.3 * sirinaDN) '180 stupnjeva u radijanima
                Elb312 = PolarPoint(Elb311, 4.71238898, 0.4 * decRad * kf) '270 stupnjeva u radijanima
                Elb313 = PolarPoint(Elb38, 5.49778714, 0.5657 * sirinaDN) '315 stupnjeva u radijanima
                Elb314 = PolarPoint(Elb313, 4.71238898, 2 * decRad * kf) '270 stupnjeva u radijanima
                Elb315 = PolarPoint(Elb314, 0, 0.3 * sirinaDN)
                Elb316 = PolarPoint(Elb315, 4.71238898, 0.4 * decRad * kf) '270 stupnjeva u radijanima
                acLine = New Line(Elb37, Elb38)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb37, Elb39)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb38, Elb313)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb39, Elb313)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb39, Elb310)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb313, Elb314)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb311, Elb315)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb311, Elb312)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb315, Elb316)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(Elb312, Elb316)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                Dim blkRecId As ObjectId
                ' Looks up the id of the record just added, by name, for the new reference.
                blkRecId = blkTbl(acBlkTblRec.Name)
                Dim acEd As Editor = doc.Editor
                Dim acBlkRef As BlockReference
                acBlkRef = New BlockReference(InsPt, blkRecId)

                ' Cleared before the drag so that only a value set during the drag counts as
                ' acceptance.
                identifikator = 0
                ' Rotation is applied before dragging, so the jig starts from the requested angle.
                acBlkRef.Rotation = dbRot
                Dim moveJig As New insertBlock(acBlkRef)
                ' The reference is handed to the insertBlock jig, and the block geometry stays
                ' relative to the origin set above.
                acEd.Drag(moveJig)

                If identifikator = 1 Then
                    ' The commit keeps both the new definition and whatever the jig added. Without
                    ' it, both are rolled back.
                    acTrans.Commit()
                    acTrans.Dispose()
                End If

            Else
                'update
                Dim ImeBloka As String = "ISSOdxe45_REAL" & imeLejera & "_" & strBrojDN
                ' This branch draws nothing, and the stored definition is used exactly as it was
                ' first built.
                Dim blkRecId As ObjectId = blkTbl(ImeBloka)

                ' Each call makes a fresh reference at the origin, which the jig then positions.
                Dim acBlkRef As New BlockReference(InsPt, blkRecId)

                identifikator = 0
                acBlkRef.Rotation = dbRot
                Dim acJig As New insertBlock(acBlkRef)
                doc.Editor.Drag(acJig)
                ' Same acceptance rule as in the creation branch.
                If identifikator = 1 Then
                    acTrans.Commit()
                    acTrans.Dispose()
                End If

            End If

        End Using
        ' Checked again after the transaction ends, so the follow-up runs only when the placement
        ' was committed.
        If identifikator = 1 Then
            ' Passes the module-level decRazlika, rotacija and strLejer rather than this method's
            ' decRad, dbRot and imeLejera, so those shared values must already hold what the
            ' follow-up needs.
            Elbow45fordxelbow45(strdn, decRazlika, rotacija, strTocka, strLejer)
        End If
    End Sub
End Module
