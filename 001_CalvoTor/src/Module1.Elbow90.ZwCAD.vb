' Builds a named block definition for a 90-degree bend on demand, then lets the user drag a
' rotated reference of it into place. The bend is drawn as two concentric quarter arcs with a
' straight end piece at each arc end. Elbow90 does all of this in one transaction. If the block
' name, built from imeLejera and the size text in strdn, is missing, it draws the definition
' first; otherwise it reuses the existing one. Geometry and XData sizes come from the decRad
' argument and the module-level sirinaDN, kf and decRazlika. The reference is given XData, put on
' layer strLejer, appended to model space and committed only when the module-level identifikator
' is 1 after the drag.
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.Geometry
Imports System.EventArgs
Partial Public Module Module1

    ''' <summary>
    ''' strdn must carry three leading characters before the size, because only the text after them
    ''' enters the block name. For example, "DN 110" gives "110", and with imeLejera "K" the block
    ''' is "ISSOe90_REALK_110". dbRot goes straight into BlockReference.Rotation, so it is in
    ''' radians.
    ''' </summary>
    Public Sub Elbow90(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim ptXYZ As Point3d = New Point3d(0, 0, 0)
        Dim strOznaka As String

        ' Mid starts at the fourth character and takes the rest. A three-character strdn gives an
        ' empty suffix, and a shorter one makes the length negative, so Mid throws.
        strOznaka = Mid(strdn, 4, Len(strdn) - 3)

        ' Nothing here is kept unless Commit runs. Commit happens only on the accepted-drag paths,
        ' so a rejected drag also rolls back a block definition created in this call.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As blockTable
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            If bt.Has("ISSOe90_REAL" + imeLejera + "_" + strOznaka) = False Then
                ' The block table was opened for read, so it must be upgraded before a record can
                ' be added.
                bt.UpgradeOpen()

                Dim btrElbow As New BlockTableRecord
                btrElbow.Name = "ISSOe90_REAL" + imeLejera + "_" + strOznaka

                ' References to this definition cannot be exploded by the user.
                btrElbow.Explodable = False
                bt.Add(btrElbow)
                tr.AddNewlyCreatedDBObject(btrElbow, True)

                ' The angle arguments are radian values: 1.5708 ≈ π/2 (up), 3.1416 ≈ π (left),
                ' 4.7124 ≈ 3π/2 (down), 0 (right), 2.3562 ≈ 3π/4, 3.9270 ≈ 5π/4 and 5.4978 ≈ 7π/4.
                ' The traces below read each PolarPoint call as a step from its base point along
                ' that angle, with s = sirinaDN and r = decRad*kf.
                Dim ptA As Point3d = PolarPoint(ptXYZ, 1.57079633, 1.6 * sirinaDN)
                Dim ptB As Point3d = PolarPoint(ptXYZ, 4.71238898, 1.6 * sirinaDN)
                Dim ptC As Point3d = PolarPoint(ptA, 0, 1.6 * sirinaDN)
                ' ptD is (-1.6s, -1.6s). With s = 10 that is (-16, -16).
                Dim ptD As Point3d = PolarPoint(ptB, 3.141592653, 1.6 * sirinaDN)

                ' ptE is (-1.6s-2r, -1.6s) and ptF is (-1.6s-2r, -1.6s-2r). With s = 10 and r = 20
                ' these are (-56, -16) and (-56, -56).
                Dim ptE As Point3d = PolarPoint(ptD, 3.14159265, 2 * decRad * kf)
                Dim ptF As Point3d = PolarPoint(ptE, 4.71238898, 2 * decRad * kf)

                Dim ptS As Point3d
                Dim arc1, arc2 As Arc

                ptS = ptF
                ' The inner arc has radius 2r and sweeps from 0 to π/2 around ptF. Its ends are
                ' ptE at the top and (-1.6s, -1.6s-2r) on the right, which is ptAa below. In the
                ' example the radius is 40 and the ends are (-56, -16) and (-16, -56).
                arc1 = New Arc(ptS, 2 * decRad * kf, 0, 1.57079633)
                arc1.Center = ptS
                arc1.SetDatabaseDefaults(db)
                btrElbow.AppendEntity(arc1)
                tr.AddNewlyCreatedDBObject(arc1, True)

                ' The outer arc is 3.2s larger, so the band between the arcs is 3.2s wide, and
                ' every end piece below spans that width. In the example the radius is 72 and the
                ' ends are (-56, 16), equal to ptG, and (16, -56), equal to ptBb.
                arc2 = New Arc(ptS, 2 * decRad * kf + (3.2 * sirinaDN), 0, 1.57079633)
                arc2.Center = ptS
                arc2.SetDatabaseDefaults(db)
                btrElbow.AppendEntity(arc2)
                tr.AddNewlyCreatedDBObject(arc2, True)

                Dim ptG As Point3d = PolarPoint(ptE, 1.57079633, 3.2 * sirinaDN)

                ' For the first end piece, ptH and ptM stick out 0.7s past the band on each side.
                ' ptI and ptN then step 0.4r left, ptJ and ptO step 0.3s back inward, and ptK and
                ' ptP run 2r further left. In the example: H(-56, -23), I(-64, -23), J(-64, -20),
                ' K(-104, -20).
                Dim ptH As Point3d = PolarPoint(ptE, 4.71238898, 0.7 * sirinaDN)
                Dim ptI As Point3d = PolarPoint(ptH, 3.14159265, 0.4 * decRad * kf)
                Dim ptJ As Point3d = PolarPoint(ptI, 1.57079633, 0.3 * sirinaDN)
                Dim ptK As Point3d = PolarPoint(ptJ, 3.14159265, 2 * decRad * kf)
                ' 0.5657 ≈ 0.4·√2, so a 135° step of 0.5657s moves 0.4s left and 0.4s up. That
                ' puts ptL level with ptE, and ptR level with ptG by the 225° step. The far edge
                ' L–R therefore matches the band width, with chamfered corners. In the example L
                ' is (-108, -16).
                Dim ptL As Point3d = PolarPoint(ptK, 2.35619449, 0.5657 * sirinaDN)

                Dim ptM As Point3d = PolarPoint(ptG, 1.57079633, 0.7 * sirinaDN)
                Dim ptN As Point3d = PolarPoint(ptM, 3.14159265, 0.4 * decRad * kf)
                Dim ptO As Point3d = PolarPoint(ptN, 4.71238898, 0.3 * sirinaDN)
                Dim ptP As Point3d = PolarPoint(ptO, 3.14159265, 2 * decRad * kf)
                Dim ptR As Point3d = PolarPoint(ptP, 3.92699082, 0.5657 * sirinaDN)

                Dim acLine As Line
                acLine = New Line(ptH, ptM)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptH, ptI)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptM, ptN)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptN, ptI)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptJ, ptK)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptO, ptP)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptK, ptP)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptP, ptR)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptK, ptL)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptL, ptR)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                ' The second end piece starts at the other arc ends, ptAa and ptBb, and runs
                ' downward. Its order is reversed from the first: the 0.4s chamfer (Cc, A1) sits
                ' next to the arcs, and the 0.3s by 0.4r step sits at the far end. In the example:
                ' Aa(-16, -56), Bb(16, -56), Cc(-20, -60), Dd(-20, -100), Ee(-23, -100), Ff(-23,
                ' -108).
                Dim ptAa As Point3d = PolarPoint(ptD, 4.71238898, 2 * decRad * kf)
                Dim ptBb As Point3d = PolarPoint(ptAa, 0, 3.2 * sirinaDN)
                Dim ptCc As Point3d = PolarPoint(ptAa, 3.92699082, 0.5657 * sirinaDN)
                Dim ptDd As Point3d = PolarPoint(ptCc, 4.71238898, 2 * decRad * kf)
                Dim ptEe As Point3d = PolarPoint(ptDd, 3.14159265, 0.3 * sirinaDN)
                Dim ptFf As Point3d = PolarPoint(ptEe, 4.71238898, 0.4 * decRad * kf)
                Dim ptA1 As Point3d = PolarPoint(ptBb, 5.49778714, 0.5657 * sirinaDN)
                Dim ptGg As Point3d = PolarPoint(ptA1, 4.71238898, 2 * decRad * kf)
                Dim ptHh As Point3d = PolarPoint(ptGg, 0, 0.3 * sirinaDN)
                Dim ptJj As Point3d = PolarPoint(ptHh, 4.71238898, 0.4 * decRad * kf)

                acLine = New Line(ptAa, ptBb)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptAa, ptCc)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptBb, ptA1)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptCc, ptA1)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptCc, ptDd)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptA1, ptGg)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptEe, ptHh)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptEe, ptFf)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptHh, ptJj)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(ptFf, ptJj)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                btrElbow.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                Dim acblkTblId As ObjectId
                ' Looking the name up returns the id of the record just added in this transaction.
                acblkTblId = bt.Item(btrElbow.Name)
                Dim acBlkRef As BlockReference
                ' The reference starts at the origin with the requested rotation, and the drag
                ' moves it from there.
                acBlkRef = New BlockReference(ptXYZ, acblkTblId)
                ' The flag is reset before the drag so that a 1 left over from an earlier call
                ' cannot count as acceptance here. Only a 1 set during this drag lets the
                ' reference be added.
                identifikator = 0

                acBlkRef.Rotation = dbRot

                'insert and rotate block reference
                Dim acInsertBlk As New insertBlock(acBlkRef)
                doc.Editor.Drag(acInsertBlk)

                If identifikator = 1 Then
                    'dodela XDATA
                    Dim acRegAppTbl As RegAppTable
                    ' An XData application name must be registered in the RegAppTable before XData
                    ' using it can be attached. It is added once per drawing and reused
                    ' afterwards.
                    acRegAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim strDimDN As String

                    ' The size label defaults to strdn. For SML and As materials some sizes are
                    ' relabelled; for example, SML with "DN 110" becomes "DN 100". Each
                    ' material/size pair is distinct, so at most one override applies, and other
                    ' combinations keep strdn.
                    strDimDN = strdn

                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        strDimDN = "DN 80"
                    End If

                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        strDimDN = "DN 100"
                    End If

                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        strDimDN = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strDimDN = "DN 56"
                    End If

                    If strdn = "DN 75" And Mat_kan = "As" Then
                        strDimDN = "DN 70"
                    End If

                    If strdn = "DN 110" And Mat_kan = "As" Then
                        strDimDN = "DN 100"
                    End If

                    If strdn = "DN 160" And Mat_kan = "As" Then
                        strDimDN = "DN 150"
                    End If

                    Dim dblSirinaX As Double
                    Dim dblVisinaY As Double

                    ' These sizes use the module-level decRazlika, not the decRad argument. For
                    ' decRazlika 10, kf 1 and sirinaDN 5: X = 44 + 10 = 54 and Y = 24 + 2 = 26,
                    ' stored as "54;26". ToString follows the current culture, so the decimal
                    ' separator can vary.
                    dblSirinaX = (4.4 * decRazlika * kf) + (2 * sirinaDN)
                    dblVisinaY = (2.4 * decRazlika * kf) + (0.4 * sirinaDN)

                    ' The array has 16 slots (0–15). Slot 0 is the 1001 application name, and
                    ' every later slot is a 1000 string. Because the values share one code, only
                    ' their positions tell them apart, so keep the order and count. Slots 1 and 2
                    ' hold the same size pair, slots 3–6 hold "0;0", slot 7 the size label, slots
                    ' 8–10 the module's Tip_kan, Mat_kan and Pro_kan, and slots 11–15 fixed text.
                    Dim acXDataA(15) As TypedValue
                    acXDataA.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    acXDataA.SetValue(New TypedValue(1000, dblSirinaX.ToString + ";" + dblVisinaY.ToString), 1)
                    acXDataA.SetValue(New TypedValue(1000, dblSirinaX.ToString + ";" + dblVisinaY.ToString), 2)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 3)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 4)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 5)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 6)
                    acXDataA.SetValue(New TypedValue(1000, strDimDN), 7)
                    acXDataA.SetValue(New TypedValue(1000, Tip_kan), 8)
                    acXDataA.SetValue(New TypedValue(1000, Mat_kan), 9)
                    acXDataA.SetValue(New TypedValue(1000, Pro_kan), 10)
                    acXDataA.SetValue(New TypedValue(1000, "L90"), 11)
                    acXDataA.SetValue(New TypedValue(1000, "ISSOe90_"), 12)
                    acXDataA.SetValue(New TypedValue(1000, "0"), 13)
                    acXDataA.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    acXDataA.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rbA As New ResultBuffer(acXDataA)
                    acBlkRef.XData = rbA

                    ' The drag may leave a Z value, so the position is flattened onto Z = 0 while
                    ' X and Y are kept.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                    ' SetDatabaseDefaults resets the layer to the drawing's current layer, so the
                    ' layer must be assigned after it. The layer comes from strLejer, not
                    ' imeLejera.
                    acBlkRef.SetDatabaseDefaults(db)
                    acBlkRef.Layer = strLejer

                    ' the model(paper)space block table record for the active drawing
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                                                               OpenMode.ForWrite)
                    ' Only this path resets the model space record's origin to (0, 0, 0); the
                    ' reuse branch leaves it as is.
                    acBlkTblRec.Origin = ptXYZ
                    acBlkTblRec.AppendEntity(acBlkRef)

                    tr.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()
                    ' Commit keeps both the new definition and the placed reference. Exit Sub then
                    ' skips the Dispose below, which is meant only for a rejected drag.
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                End If
                ' On a rejected drag the reference was never added to the database, so it is
                ' disposed here. Because the transaction is not committed, the new definition is
                ' discarded too, and the next call rebuilds it.
                acBlkRef.Dispose()
            Else
                Dim strKoleno As String
                ' This name must be built exactly as on the definition path, or an existing block
                ' would not be found and a duplicate definition would be attempted.
                strKoleno = "ISSOe90_REAL" + imeLejera + "_" + strOznaka
                Dim objKoleno As ObjectId

                objKoleno = bt.Item(strKoleno)

                Dim blkRef As BlockReference
                blkRef = New BlockReference(ptXYZ, objKoleno)
                ' As on the other path, the flag is cleared so that only this drag's outcome
                ' counts.
                identifikator = 0

                blkRef.Rotation = dbRot

                'insert and rotate block reference
                Dim insertBlocks As New insertBlock(blkRef)
                doc.Editor.Drag(insertBlocks)

                ' This XData and placement sequence must stay identical to the first branch, so
                ' that references from either path carry the same data.
                If identifikator = 1 Then

                    'dodela XDATA
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim strDimDN As String

                    strDimDN = strdn

                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        strDimDN = "DN 80"
                    End If

                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        strDimDN = "DN 100"
                    End If

                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        strDimDN = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strDimDN = "DN 56"
                    End If

                    If strdn = "DN 75" And Mat_kan = "As" Then
                        strDimDN = "DN 70"
                    End If

                    If strdn = "DN 110" And Mat_kan = "As" Then
                        strDimDN = "DN 100"
                    End If

                    If strdn = "DN 160" And Mat_kan = "As" Then
                        strDimDN = "DN 150"
                    End If

                    Dim dblSirinaX As Double
                    Dim dblVisinaY As Double

                    dblSirinaX = (4.4 * decRazlika * kf) + (2 * sirinaDN)
                    dblVisinaY = (2.4 * decRazlika * kf) + (0.4 * sirinaDN)

                    Dim acXDataA(15) As TypedValue
                    acXDataA.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    acXDataA.SetValue(New TypedValue(1000, dblSirinaX.ToString + ";" + dblVisinaY.ToString), 1)
                    acXDataA.SetValue(New TypedValue(1000, dblSirinaX.ToString + ";" + dblVisinaY.ToString), 2)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 3)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 4)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 5)
                    acXDataA.SetValue(New TypedValue(1000, "0;0"), 6)
                    acXDataA.SetValue(New TypedValue(1000, strDimDN), 7)
                    acXDataA.SetValue(New TypedValue(1000, Tip_kan), 8)
                    acXDataA.SetValue(New TypedValue(1000, Mat_kan), 9)
                    acXDataA.SetValue(New TypedValue(1000, Pro_kan), 10)
                    acXDataA.SetValue(New TypedValue(1000, "L90"), 11)
                    acXDataA.SetValue(New TypedValue(1000, "ISSOe90_"), 12)
                    acXDataA.SetValue(New TypedValue(1000, "0"), 13)
                    acXDataA.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    acXDataA.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rbA As New ResultBuffer(acXDataA)
                    blkRef.XData = rbA

                    blkRef.Position = New Point3d(blkRef.Position.X, blkRef.Position.Y, 0)

                    blkRef.SetDatabaseDefaults(db)
                    blkRef.Layer = strLejer

                    ' the model(paper)space block table record for the active drawing
                    Dim BlkTblRec As BlockTableRecord
                    BlkTblRec = tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                                                               OpenMode.ForWrite)
                    ' Unlike the first branch, the model space origin is not set here.
                    BlkTblRec.AppendEntity(blkRef)

                    tr.AddNewlyCreatedDBObject(blkRef, True)

                    acRegAppTbl.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' Nothing was added, and the uncommitted transaction ends with the Using
                    ' block, so the existing definition is untouched.
                    blkRef.Dispose()
                End If

            End If

        End Using

    End Sub

End Module
