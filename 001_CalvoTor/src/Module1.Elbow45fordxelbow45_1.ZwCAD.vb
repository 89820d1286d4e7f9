' Inserts two references of a pipe-elbow block, a straight run plus a second run turned a quarter
' pi, into model space of the active drawing. The block definition is drawn from lines only the
' first time its name is missing and is reused on later calls. Both branches then build the same
' XData from strdn, Mat_kan, Tip_kan, Pro_kan and the string from
' ISSdllv17.racunanje_REVelbow45_S, attach it to both references, put them on layer strLejer and
' commit one transaction. Size and placement come from module-level values (sirinaDN, kf,
' centralna_tocka, rotacija, udaljenost1, udaljenost2), which must hold usable values before the
' call.
Imports System
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.DatabaseServices
Imports Newtonsoft.Json
Imports ZwSoft.ZwCAD.ApplicationServices

Partial Public Module Module1
	''' <summary>
	''' strdn is expected as "DN " followed by the size, because its first three characters are
	''' dropped for the block name; decRad and kf together scale the straight lengths, and dbRot
	''' sets the first reference's rotation.
	''' </summary>
	Public Sub Elbow45fordxelbow45_1(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
		Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
		Dim db As Database = doc.Database
		Dim ptco As New Point3d(0, 0, 0)
		' Both insertion points are worked out before the transaction so both branches share them:
		' the first lies at rotacija + pi from centralna_tocka, the second at rotacija + pi/2.
		Dim centerPnt1 As Point3d = PolarPoint(centralna_tocka, rotacija + 3.141592653, udaljenost1)
		Dim centerPnt2 As Point3d = PolarPoint(centralna_tocka, rotacija + 1.57079633, udaljenost2)

		Dim strDn1 As String
		' Keeps everything after the "DN " prefix, e.g. "DN 110" has length 6, so Mid takes 3
		' characters from position 4 and gives "110".
		strDn1 = Mid(strdn, 4, Len(strdn) - 3)
		Using oTrans As Transaction = db.TransactionManager.StartTransaction()
			Dim oBlkTbl As BlockTable
			Dim oBlkTblRec As BlockTableRecord
			oBlkTbl = DirectCast(oTrans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
			' The name joins the prefix, imeLejera and the size, so each layer name and size pair
			' gets one definition; once it exists, later calls with a different sirinaDN, decRad
			' or kf reuse the old geometry unchanged.
			If oBlkTbl.Has("MELREMEXOe451_REAL" + imeLejera + "_" + strDn1) = False Then

				' The table was opened ForRead, and Add needs it open for write.
				oBlkTbl.UpgradeOpen()

				oBlkTblRec = New BlockTableRecord
				oBlkTblRec.Name = "MELREMEXOe451_REAL" + imeLejera + "_" + strDn1
				' References to this block cannot be exploded into separate lines.
				oBlkTblRec.Explodable = False
				oBlkTbl.Add(oBlkTblRec)
				oTrans.AddNewlyCreatedDBObject(oBlkTblRec, True)
				'pocetna tocka
				Dim oLine As Line
				Dim pnt1 As Point3d
				Dim pnt2 As Point3d
				Dim pnt3 As Point3d
				Dim pnt4 As Point3d
				Dim pnt5 As Point3d
				Dim pnt6 As Point3d
				Dim pnt7 As Point3d
				Dim pnt8 As Point3d
				Dim pnt9 As Point3d
				Dim pnt10 As Point3d
				Dim pnt11 As Point3d
				Dim pnt12 As Point3d
				Dim pnt13 As Point3d
				Dim pnt14 As Point3d
				Dim pnt15 As Point3d
				Dim pnt16 As Point3d
				Dim pnt18 As Point3d
				Dim pnt19 As Point3d
				Dim pnt20 As Point3d
				Dim pnt21 As Point3d

				' pnt1 and pnt2 sit 1.6*sirinaDN above and below the origin, so the run is
				' 3.2*sirinaDN wide; with sirinaDN = 10 they are 32 apart.
				pnt1 = PolarPoint(ptco, 1.57079633, 1.6 * sirinaDN)

				pnt2 = PolarPoint(ptco, 4.71238898, 1.6 * sirinaDN)

				pnt3 = PolarPoint(pnt1, 3.14159265, 0.6627 * sirinaDN)

				pnt4 = PolarPoint(pnt2, 0, 0.6627 * sirinaDN)

				' The straight length is 2*decRad*kf, e.g. decRad = 50 and kf = 1 give 100.
				pnt5 = PolarPoint(pnt3, 3.14159265, 2 * decRad * kf)

				oLine = New Line(pnt3, pnt5)
				oLine.SetDatabaseDefaults(db)
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				' pnt6 drops the same 3.2*sirinaDN as the pnt1 to pnt2 gap, so the line from pnt4
				' ends level with it and runs parallel to the pnt3 to pnt5 edge.
				pnt6 = PolarPoint(pnt5, 4.71238898, 3.2 * sirinaDN)

				oLine = New Line(pnt4, pnt6)
				oLine.SetDatabaseDefaults(db)
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)
				'Line 2

				pnt7 = PolarPoint(pnt6, 4.71238898, 0.7 * sirinaDN)

				' pnt7 and pnt12 stand 0.7*sirinaDN past each edge; the steps that follow step
				' back in by 0.3*sirinaDN, making the end piece 0.4*sirinaDN wider than the run on
				' each side.
				pnt8 = PolarPoint(pnt7, 3.14159265, 0.4 * decRad * kf)

				pnt9 = PolarPoint(pnt8, 1.57079633, 0.3 * sirinaDN)

				pnt10 = PolarPoint(pnt9, 3.14159265, 2 * decRad * kf)

				' 0.5657 is about 0.4 times root two, so this 45-degree step moves 0.4*sirinaDN
				' along each axis and brings pnt11 back to the level of the run's lower edge;
				' pnt16 mirrors it on the upper edge.
				pnt11 = PolarPoint(pnt10, 2.35619449, 0.5657 * sirinaDN)

				'Line3

				pnt12 = PolarPoint(pnt5, 1.57079633, 0.7 * sirinaDN)

				pnt13 = PolarPoint(pnt12, 3.14159265, 0.4 * decRad * kf)

				pnt14 = PolarPoint(pnt13, 4.71238898, 0.3 * sirinaDN)

				pnt15 = PolarPoint(pnt14, 3.14159265, 2 * decRad * kf)

				pnt16 = PolarPoint(pnt15, 3.92699082, 0.5657 * sirinaDN)

				' Every line of the end pieces gets color index 50, while the run edges keep the
				' defaults from SetDatabaseDefaults.
				oLine = New Line(pnt7, pnt12)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt7, pnt8)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt12, pnt13)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt13, pnt8)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt9, pnt10)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt14, pnt15)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt10, pnt15)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt15, pnt16)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt10, pnt11)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt11, pnt16)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				'Line4
				pnt18 = PolarPoint(pnt3, 0.78539816, 2 * decRad * kf)
				' The second run leaves pnt3 at pi/4 with the same 2*decRad*kf length as the
				' first.
				oLine = New Line(pnt3, pnt18)
				oLine.SetDatabaseDefaults(db)
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)
				' 7pi/4 is square to the pi/4 run, and the 3.2*sirinaDN step keeps the second run
				' as wide as the first.
				pnt19 = PolarPoint(pnt18, 5.49778714, 3.2 * sirinaDN)
				oLine = New Line(pnt4, pnt19)
				oLine.SetDatabaseDefaults(db)
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				pnt20 = PolarPoint(pnt19, 0, 0.5657 * sirinaDN)

				pnt21 = PolarPoint(pnt20, 0.78539816, 2 * decRad * kf)

				' pnt1 to pnt6 are reused for the second end piece; lines drawn earlier already
				' hold the old coordinates, so only lines added after this point see the new ones.
				pnt1 = PolarPoint(pnt21, 5.49778714, 0.3 * sirinaDN)

				pnt2 = PolarPoint(pnt1, 0.78539816, 0.4 * decRad * kf)

				pnt3 = PolarPoint(pnt18, 1.57079633, 0.5657 * sirinaDN)

				pnt4 = PolarPoint(pnt3, 0.78539816, 2 * decRad * kf)

				pnt5 = PolarPoint(pnt4, 2.35619449, 0.3 * sirinaDN)

				pnt6 = PolarPoint(pnt5, 0.78539816, 0.4 * decRad * kf)

				oLine = New Line(pnt19, pnt18)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt19, pnt20)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt18, pnt3)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt20, pnt3)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt20, pnt21)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt3, pnt4)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt1, pnt5)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt1, pnt2)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt5, pnt6)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				oLine = New Line(pnt2, pnt6)
				oLine.SetDatabaseDefaults(db)
				oLine.ColorIndex = 50
				oBlkTblRec.AppendEntity(oLine)
				oTrans.AddNewlyCreatedDBObject(oLine, True)

				Dim oLid As ObjectId
				' Fetches the id of the record just added, so both references use the new
				' definition.
				oLid = oBlkTbl.Item(oBlkTblRec.Name)
				Dim oBlkRef As New BlockReference(centerPnt1, oLid)
				Dim oBlkRef1 As New BlockReference(centerPnt2, oLid)
				Dim regTbl As RegAppTable

				' The application name must be registered before XData naming it can be set on the
				' references.
				regTbl = oTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
				If regTbl.Has("MELREMEXObjekt") = False Then
					regTbl.UpgradeOpen()
					Dim regRec As New RegAppTableRecord
					regRec.Name = "MELREMEXObjekt"
					regTbl.Add(regRec)
					oTrans.AddNewlyCreatedDBObject(regRec, True)
				End If

				' Xdaati
				Dim strAx As String
				' Relabels the size for two materials, e.g. "DN 110" with Mat_kan "SML" becomes
				' "DN 100"; any other pair keeps strdn as given.
				strAx = strdn

				If strdn = "DN 75" And Mat_kan = "SML" Then
					strAx = "DN 80"
				End If
				If strdn = "DN 110" And Mat_kan = "SML" Then
					strAx = "DN 100"
				End If
				If strdn = "DN 160" And Mat_kan = "SML" Then
					strAx = "DN 150"
				End If

				If strdn = "DN 50" And Mat_kan = "As" Then
					strAx = "DN 56"
				End If
				If strdn = "DN 75" And Mat_kan = "As" Then
					strAx = "DN 70"
				End If
				If strdn = "DN 110" And Mat_kan = "As" Then
					strAx = "DN 100"
				End If
				If strdn = "DN 160" And Mat_kan = "As" Then
					strAx = "DN 150"
				End If

				Dim re1 As String
				' The result is a string split on "/" below, which must give at least seven
				' fields, or reading recoodrinate(6) throws.
				re1 = ISSdllv17.racunanje_REVelbow45_S(decRad, kf, sirinaDN)
				' Matches re1's decimal separator to the one in kf's text: kf = 1.5 shown as "1,5"
				' turns dots in re1 into commas. The test reads the second character, so a kf of
				' 10 or more, e.g. "12.5", runs neither branch and re1 stays as returned.
				If Mid(kf.ToString(), 2, 1) = "." Then
					re1 = re1.Replace(",", ".")
				End If
				If Mid(kf.ToString(), 2, 1) = "," Then
					re1 = re1.Replace(".", ",")
				End If
				Dim recoodrinate() As String
				recoodrinate = re1.Split(New Char() {CChar("/")})
				Dim pv() As TypedValue
				Dim rb As ResultBuffer

				' ReDim to 15 gives sixteen slots, 0 through 15, one per XData item.
				ReDim pv(15)
				' A 1001 group must name an application already in the RegAppTable, or assigning
				' XData fails. Only "MELREMEXObjekt" is registered above, so the first field of
				' re1 has to match a registered name.
				pv.SetValue(New TypedValue(1001, recoodrinate(0)), 0)
				pv.SetValue(New TypedValue(1000, recoodrinate(1)), 1)
				pv.SetValue(New TypedValue(1000, recoodrinate(2)), 2)
				pv.SetValue(New TypedValue(1000, recoodrinate(3)), 3)
				pv.SetValue(New TypedValue(1000, recoodrinate(4)), 4)
				pv.SetValue(New TypedValue(1000, recoodrinate(5)), 5)
				pv.SetValue(New TypedValue(1000, recoodrinate(6)), 6)
				' After the seven computed fields come the size label, the three module-level
				' values and fixed text for the rest.
				pv.SetValue(New TypedValue(1000, strAx), 7)
				pv.SetValue(New TypedValue(1000, Tip_kan), 8)
				pv.SetValue(New TypedValue(1000, Mat_kan), 9)
				pv.SetValue(New TypedValue(1000, Pro_kan), 10)
				pv.SetValue(New TypedValue(1000, "L45"), 11)
				pv.SetValue(New TypedValue(1000, "MELREMEXOe451_"), 12)
				pv.SetValue(New TypedValue(1000, "0"), 13)
				pv.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)
				pv.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)
				rb = New ResultBuffer(pv)

				' Both references get the same sixteen items.
				oBlkRef.XData = rb
				oBlkRef1.XData = rb
				rb.Dispose()
				' Keeps X and Y but forces Z to 0, whatever Z centralna_tocka carried.
				oBlkRef.Position = New Point3d(oBlkRef.Position.X, oBlkRef.Position.Y, 0)
				oBlkRef1.Position = New Point3d(oBlkRef1.Position.X, oBlkRef1.Position.Y, 0)
				oBlkRef.SetDatabaseDefaults(db)
				' The layer is set after SetDatabaseDefaults because that call applies the current
				' layer; strLejer must name a layer that exists in the drawing.
				oBlkRef.Layer = strLejer
				oBlkRef1.SetDatabaseDefaults(db)
				oBlkRef1.Layer = strLejer
				Dim oBlkTblRecc As BlockTableRecord
				' Model space is opened ForWrite because both references are appended to it.
				oBlkTblRecc = DirectCast(oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace),
											OpenMode.ForWrite), BlockTableRecord)

				' Only this branch resets the model space origin to (0,0,0).
				oBlkTblRecc.Origin = ptco
				oBlkTblRecc.AppendEntity(oBlkRef)
				oBlkRef.Rotation = dbRot
				oBlkTblRecc.AppendEntity(oBlkRef1)
				' The second reference is turned a further pi/4 from dbRot.
				oBlkRef1.Rotation = dbRot + 0.78539816
				oTrans.AddNewlyCreatedDBObject(oBlkRef, True)
				oTrans.AddNewlyCreatedDBObject(oBlkRef1, True)
				regTbl.Dispose()

				' Without the commit, disposing the transaction rolls back the new definition, the
				' registration and both references.
				oTrans.Commit()
				oTrans.Dispose()


			Else
				' Reuses the existing definition and repeats the insertion, registration and XData
				' steps of the first branch, but leaves the model space origin as it is.
				Dim akstrr As String = "MELREMEXOe451_REAL" + imeLejera + "_" + strDn1

				Dim oboj As ObjectId

				oboj = oBlkTbl.Item(akstrr)
				Dim oBlkRef As New BlockReference(centerPnt1, oboj)
				Dim oBlkRef1 As New BlockReference(centerPnt2, oboj)
				Dim regTbl As RegAppTable

				regTbl = oTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
				If regTbl.Has("MELREMEXObjekt") = False Then
					regTbl.UpgradeOpen()
					Dim regRec As New RegAppTableRecord
					regRec.Name = "MELREMEXObjekt"
					regTbl.Add(regRec)
					oTrans.AddNewlyCreatedDBObject(regRec, True)
				End If

				' Xdaati
				Dim strAx As String
				strAx = strdn

				If strdn = "DN 75" And Mat_kan = "SML" Then
					strAx = "DN 80"
				End If
				If strdn = "DN 110" And Mat_kan = "SML" Then
					strAx = "DN 100"
				End If
				If strdn = "DN 160" And Mat_kan = "SML" Then
					strAx = "DN 150"
				End If

				If strdn = "DN 50" And Mat_kan = "As" Then
					strAx = "DN 56"
				End If
				If strdn = "DN 75" And Mat_kan = "As" Then
					strAx = "DN 70"
				End If
				If strdn = "DN 110" And Mat_kan = "As" Then
					strAx = "DN 100"
				End If
				If strdn = "DN 160" And Mat_kan = "As" Then
					strAx = "DN 150"
				End If

				Dim re1 As String
				' Same call and separator handling as the first branch, so both branches write
				' identical XData for the same inputs.
				re1 = ISSdllv17.racunanje_REVelbow45_S(decRad, kf, sirinaDN)
				If Mid(kf.ToString(), 2, 1) = "." Then
					re1 = re1.Replace(",", ".")
				End If
				If Mid(kf.ToString(), 2, 1) = "," Then
					re1 = re1.Replace(".", ",")
				End If
				Dim recoodrinate() As String
				recoodrinate = re1.Split(New Char() {CChar("/")})
				Dim pv() As TypedValue
				Dim rb As ResultBuffer

				ReDim pv(15)
				pv.SetValue(New TypedValue(1001, recoodrinate(0)), 0)
				pv.SetValue(New TypedValue(1000, recoodrinate(1)), 1)
				pv.SetValue(New TypedValue(1000, recoodrinate(2)), 2)
				pv.SetValue(New TypedValue(1000, recoodrinate(3)), 3)
				pv.SetValue(New TypedValue(1000, recoodrinate(4)), 4)
				pv.SetValue(New TypedValue(1000, recoodrinate(5)), 5)
				pv.SetValue(New TypedValue(1000, recoodrinate(6)), 6)
				pv.SetValue(New TypedValue(1000, strAx), 7)
				pv.SetValue(New TypedValue(1000, Tip_kan), 8)
				pv.SetValue(New TypedValue(1000, Mat_kan), 9)
				pv.SetValue(New TypedValue(1000, Pro_kan), 10)
				pv.SetValue(New TypedValue(1000, "L45"), 11)
				pv.SetValue(New TypedValue(1000, "MELREMEXOe451_"), 12)
				pv.SetValue(New TypedValue(1000, "0"), 13)
				pv.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)
				pv.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)
				rb = New ResultBuffer(pv)

				oBlkRef.XData = rb
				oBlkRef1.XData = rb
				rb.Dispose()
				oBlkRef.Position = New Point3d(oBlkRef.Position.X, oBlkRef.Position.Y, 0)
				oBlkRef1.Position = New Point3d(oBlkRef1.Position.X, oBlkRef1.Position.Y, 0)
				oBlkRef.SetDatabaseDefaults(db)
				oBlkRef.Layer = strLejer
				oBlkRef1.SetDatabaseDefaults(db)
				oBlkRef1.Layer = strLejer
				Dim oBlkTblRecc As BlockTableRecord
				oBlkTblRecc = DirectCast(oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace),
											OpenMode.ForWrite), BlockTableRecord)

				oBlkTblRecc.AppendEntity(oBlkRef)
				oBlkRef.Rotation = dbRot
				oTrans.AddNewlyCreatedDBObject(oBlkRef, True)
				oBlkTblRecc.AppendEntity(oBlkRef1)
				' As in the first branch, the second reference is turned pi/4 past dbRot.
				oBlkRef1.Rotation = dbRot + 0.78539816
				oTrans.AddNewlyCreatedDBObject(oBlkRef1, True)
				regTbl.Dispose()
				' The commit is needed here too, or the two new references are rolled back.
				oTrans.Commit()
				oTrans.Dispose()

			End If
		End Using
	End Sub
End Module
