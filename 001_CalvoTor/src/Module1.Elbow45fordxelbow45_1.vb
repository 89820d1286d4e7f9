' Draws a 45-degree elbow fitting into the active AutoCAD drawing by building, or reusing, a named
' block of line geometry and inserting two references of it into model space. One transaction
' carries the whole path: look up the block by a name made from imeLejera and the numeric part of
' the DN string, create its lines if they are missing, then in either branch register the
' "ISSObjekt" application, fetch XData values from an external calculation, attach them, and
' append both references. Sizes, insertion points and descriptive fields come from module-level
' state shared across Module1 (centralna_tocka, rotacija, udaljenost1, udaljenost2, sirinaDN, kf,
' Mat_kan, Tip_kan, Pro_kan), so callers must set it first. Nothing is committed until the end, so
' an exception anywhere leaves the drawing unchanged.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Partial Public Module Module1

    ''' <summary>
    ''' strdn is expected to look like "DN 110"; decRad feeds the 2 * decRad * kf lengths and the
    ''' calculation; dbRot is the rotation in radians of the first reference, and the second gets
    ''' dbRot plus 45 degrees.
    ''' </summary>
    Public Sub Elbow45fordxelbow45_1(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim nulta_tocka As New Point3d(0, 0, 0)
        ' Both insertion points depend only on the module-level centre point, rotation and
        ' distances, not on the arguments: the first lies opposite rotacija (plus pi) at
        ' udaljenost1, the second a quarter turn from it (plus pi/2) at udaljenost2.
        Dim centralna_tocka3_2 As Point3d = PolarPoint(centralna_tocka, rotacija + 3.141592653, udaljenost1)
        Dim centralna_tocka3_3 As Point3d = PolarPoint(centralna_tocka, rotacija + 1.57079633, udaljenost2)
        ' Drops the first three characters, so "DN 110" gives "110"; a strdn shorter than three
        ' characters makes the length argument negative and Mid throws.
        Dim strISSDN As String = Mid(strdn, 4, Len(strdn) - 3)
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' The block name encodes imeLejera and the size, so each combination builds its lines
            ' once; later calls with the same values take the Else branch and only insert
            ' references.
            If acBlkTbl.Has("ISSOe451_REAL" + imeLejera + "_" + strISSDN) = False Then
                acBlkTbl.UpgradeOpen()
                Dim acBlkTblRec As New BlockTableRecord()
                acBlkTblRec.Name = "ISSOe451_REAL" + imeLejera + "_" + strISSDN
                ' Points are chained from the origin with PolarPoint, whose angles are radians
                ' (1.5708 up, 3.1416 left, 4.7124 down, 0 right). With sirinaDN = 10 and decRad *
                ' kf = 5: bp02 (0,16), bp03 (0,-16), bp04 (-6.627,16), bp05 (6.627,-16), bp06
                ' (-16.627,16).
                Dim bp02 As Point3d = PolarPoint(nulta_tocka, 1.57079633, 1.6 * sirinaDN)
                Dim bp03 As Point3d = PolarPoint(nulta_tocka, 4.71238898, 1.6 * sirinaDN)
                Dim bp04 As Point3d = PolarPoint(bp02, 3.14159265, 0.6627 * sirinaDN)
                Dim bp05 As Point3d = PolarPoint(bp03, 0, 0.6627 * sirinaDN)
                Dim bp06 As Point3d = PolarPoint(bp04, 3.14159265, 2 * decRad * kf)
                ' Upper edge of the straight leg, running left from bp04 for 2 * decRad * kf.
                Dim acLin3 As New Line(bp04, bp06)
                acLin3.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin3)
                ' bp07 drops 3.2 * sirinaDN from bp06 to the same height as bp05; in the example
                ' it is (-16.627,-16), so acLin4 is the horizontal lower edge.
                Dim bp07 As Point3d = PolarPoint(bp06, 4.71238898, 3.2 * sirinaDN)
                Dim acLin4 As New Line(bp05, bp07)
                acLin4.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin4)
                ' End detail past the straight leg: bp08 and bp15 stand 0.7 * sirinaDN beyond the
                ' lower and upper edges, and the chain through bp09 to bp12 and bp16 to bp19
                ' returns inward by 0.3 * sirinaDN; 2.3562 and 3.9270 are 135 and 225 degrees.
                Dim bp08 As Point3d = PolarPoint(bp07, 4.71238898, 0.7 * sirinaDN)
                Dim bp09 As Point3d = PolarPoint(bp08, 3.14159265, 0.4 * decRad * kf)
                Dim bp10 As Point3d = PolarPoint(bp09, 1.57079633, 0.3 * sirinaDN)
                Dim bp11 As Point3d = PolarPoint(bp10, 3.14159265, 2 * decRad * kf)
                Dim bp12 As Point3d = PolarPoint(bp11, 2.35619449, 0.5657 * sirinaDN)
                Dim bp15 As Point3d = PolarPoint(bp06, 1.57079633, 0.7 * sirinaDN)
                Dim bp16 As Point3d = PolarPoint(bp15, 3.14159265, 0.4 * decRad * kf)
                Dim bp17 As Point3d = PolarPoint(bp16, 4.71238898, 0.3 * sirinaDN)
                Dim bp18 As Point3d = PolarPoint(bp17, 3.14159265, 2 * decRad * kf)
                Dim bp19 As Point3d = PolarPoint(bp18, 3.92699082, 0.5657 * sirinaDN)
                Dim acLin8 As New Line(bp08, bp15)
                acLin8.SetDatabaseDefaults(db)
                ' Detail lines override the colour from SetDatabaseDefaults with index 50; the
                ' main edges keep the database default.
                acLin8.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin8)
                Dim acLin9 As New Line(bp08, bp09)
                acLin9.SetDatabaseDefaults(db)
                acLin9.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin9)
                Dim acLin10 As New Line(bp15, bp16)
                acLin10.SetDatabaseDefaults(db)
                acLin10.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin10)
                Dim acLin11 As New Line(bp16, bp09)
                acLin11.SetDatabaseDefaults(db)
                acLin11.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin11)
                Dim acLin13 As New Line(bp10, bp11)
                acLin13.SetDatabaseDefaults(db)
                acLin13.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin13)
                Dim acLin14 As New Line(bp17, bp18)
                acLin14.SetDatabaseDefaults(db)
                acLin14.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin14)
                Dim acLin15 As New Line(bp11, bp18)
                acLin15.SetDatabaseDefaults(db)
                acLin15.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin15)
                Dim acLin16 As New Line(bp18, bp19)
                acLin16.SetDatabaseDefaults(db)
                acLin16.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin16)
                Dim acLin17 As New Line(bp11, bp12)
                acLin17.SetDatabaseDefaults(db)
                acLin17.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin17)
                Dim acLin18 As New Line(bp12, bp19)
                acLin18.SetDatabaseDefaults(db)
                acLin18.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin18)
                ' Second leg at 45 degrees (0.7854 rad) from the shared corner bp04; bp25 steps
                ' 3.2 * sirinaDN at 315 degrees (5.4978 rad) to the lower side.
                Dim bp24 As Point3d = PolarPoint(bp04, 0.78539816, 2 * decRad * kf)
                Dim acLin20 As New Line(bp04, bp24)
                acLin20.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin20)
                Dim bp25 As Point3d = PolarPoint(bp24, 5.49778714, 3.2 * sirinaDN)
                ' Lower edge of the angled leg, from the same bp05 the straight leg's lower edge
                ' starts at, so both legs meet at bp04 and bp05.
                Dim acLin21 As New Line(bp05, bp25)
                acLin21.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin21)
                ' Detail points for the angled leg, built like bp08 to bp19 but rotated: steps
                ' along 45 degrees use 2 * decRad * kf and 0.4 * decRad * kf, and offsets across
                ' the leg use 0.3 and 0.5657 times sirinaDN.
                Dim bp26 As Point3d = PolarPoint(bp25, 0, 0.5657 * sirinaDN)
                Dim bp27 As Point3d = PolarPoint(bp26, 0.78539816, 2 * decRad * kf)
                Dim bp28 As Point3d = PolarPoint(bp27, 5.49778714, 0.3 * sirinaDN)
                Dim bp29 As Point3d = PolarPoint(bp28, 0.78539816, 0.4 * decRad * kf)
                Dim bp30 As Point3d = PolarPoint(bp24, 1.57079633, 0.5657 * sirinaDN)
                Dim bp31 As Point3d = PolarPoint(bp30, 0.78539816, 2 * decRad * kf)
                Dim bp32 As Point3d = PolarPoint(bp31, 2.35619449, 0.3 * sirinaDN)
                Dim bp33 As Point3d = PolarPoint(bp32, 0.78539816, 0.4 * decRad * kf)
                Dim acLin23 As New Line(bp25, bp24)
                acLin23.SetDatabaseDefaults(db)
                acLin23.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin23)
                Dim acLin24 As New Line(bp25, bp26)
                acLin24.SetDatabaseDefaults(db)
                acLin24.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin24)
                Dim acLin25 As New Line(bp24, bp30)
                acLin25.SetDatabaseDefaults(db)
                acLin25.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin25)
                Dim acLin26 As New Line(bp26, bp30)
                acLin26.SetDatabaseDefaults(db)
                acLin26.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin26)
                Dim acLin27 As New Line(bp26, bp27)
                acLin27.SetDatabaseDefaults(db)
                acLin27.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin27)
                Dim acLin28 As New Line(bp30, bp31)
                acLin28.SetDatabaseDefaults(db)
                acLin28.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin28)
                Dim acLin29 As New Line(bp28, bp32)
                acLin29.SetDatabaseDefaults(db)
                acLin29.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin29)
                Dim acLin30 As New Line(bp28, bp29)
                acLin30.SetDatabaseDefaults(db)
                acLin30.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin30)
                Dim acLin31 As New Line(bp32, bp33)
                acLin31.SetDatabaseDefaults(db)
                acLin31.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin31)
                Dim acLin32 As New Line(bp29, bp33)
                acLin32.SetDatabaseDefaults(db)
                acLin32.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin32)
                ' Inserted references of this block cannot be exploded by the user.
                acBlkTblRec.Explodable = False
                ' The record must be added to the block table before AddNewlyCreatedDBObject
                ' registers it with the transaction, and before the name lookup below can return
                ' its ObjectId.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                ' Get the ID of the block we just created
                Dim acObjId As ObjectId = acBlkTbl(acBlkTblRec.Name)
                ' Insert the block into the current space
                Dim acBlkRef As New BlockReference(centralna_tocka3_2, acObjId)
                ' The two references share one definition and differ only in position and
                ' rotation; they are not yet in the database, so they can be set up before being
                ' appended.
                Dim acBlkRef2 As New BlockReference(centralna_tocka3_3, acObjId)
                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                ' Check to see if the RegApp is present in the RegApp table
                If acRegAppTbl.Has("ISSObjekt") = False Then
                    ' The table is opened for read and upgraded only when "ISSObjekt" is absent,
                    ' so repeated calls add no duplicate record.
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppRecDTX As New RegAppTableRecord()
                    acRegAppRecDTX.Name = "ISSObjekt"
                    acRegAppTbl.Add(acRegAppRecDTX)
                    acTrans.AddNewlyCreatedDBObject(acRegAppRecDTX, True)
                End If
                Dim strISSDN2 As String
                ' The XData size label defaults to strdn but is remapped for two materials, e.g.
                ' "DN 110" with Mat_kan "SML" or "As" becomes "DN 100", and "DN 50" with "As"
                ' becomes "DN 56"; the block name still uses the unmapped strISSDN.
                strISSDN2 = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    strISSDN2 = "DN 80"
                End If

                If strdn = "DN 110" And Mat_kan = "SML" Then
                    strISSDN2 = "DN 100"
                End If

                If strdn = "DN 160" And Mat_kan = "SML" Then
                    strISSDN2 = "DN 150"
                End If
                If strdn = "DN 50" And Mat_kan = "As" Then
                    strISSDN2 = "DN 56"
                End If

                If strdn = "DN 75" And Mat_kan = "As" Then
                    strISSDN2 = "DN 70"
                End If

                If strdn = "DN 110" And Mat_kan = "As" Then
                    strISSDN2 = "DN 100"
                End If

                If strdn = "DN 160" And Mat_kan = "As" Then
                    strISSDN2 = "DN 150"
                End If

                Dim acRESAS As String
                Dim acRESASpod() As String
                ' The external calculation returns one "/"-separated string built from the radius,
                ' kf and sirinaDN.
                acRESAS = ISSdllv17.racunanje_REVelbow45_S(CDbl(decRad), kf, sirinaDN)
                ' Aligns the decimal separator in the result with the one in kf's text by checking
                ' only its second character: kf = 1.5 gives "1.5" and commas become dots; for a
                ' value like 12.5 that character is a digit and neither branch runs.
                If Mid(kf.ToString, 2, 1) = "." Then
                    acRESAS = acRESAS.Replace(",", ".")

                End If
                If Mid(kf.ToString, 2, 1) = "," Then
                    acRESAS = acRESAS.Replace(".", ",")

                End If
                ' At least seven parts are needed, since indexes 0 to 6 are read below; fewer
                ' makes the array access throw and the transaction is discarded.
                acRESASpod = acRESAS.Split("/"c)
                'array XData
                Dim acArray(0 To 15) As TypedValue
                ' Code 1001 marks the application name that heads the XData and must match a name
                ' in the RegApp table; the remaining entries are 1000 strings.
                acArray.SetValue(New TypedValue(1001, acRESASpod(0)), 0)
                acArray.SetValue(New TypedValue(1000, acRESASpod(1)), 1)
                acArray.SetValue(New TypedValue(1000, acRESASpod(2)), 2)
                acArray.SetValue(New TypedValue(1000, acRESASpod(3)), 3)
                acArray.SetValue(New TypedValue(1000, acRESASpod(4)), 4)
                acArray.SetValue(New TypedValue(1000, acRESASpod(5)), 5)
                acArray.SetValue(New TypedValue(1000, acRESASpod(6)), 6)
                ' Slots 7 to 15 hold the mapped size label, the three module-level descriptive
                ' fields, and fixed tags, in a fixed order that readers of this XData depend on.
                acArray.SetValue(New TypedValue(1000, strISSDN2), 7)
                acArray.SetValue(New TypedValue(1000, Tip_kan), 8)
                acArray.SetValue(New TypedValue(1000, Mat_kan), 9)
                acArray.SetValue(New TypedValue(1000, Pro_kan), 10)
                acArray.SetValue(New TypedValue(1000, "L45"), 11)
                acArray.SetValue(New TypedValue(1000, "ISSOe451_"), 12)
                acArray.SetValue(New TypedValue(1000, "0"), 13)
                acArray.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                acArray.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                'Build the ResultBuffer from the array
                Dim acRb As New ResultBuffer(acArray)
                ' Add XData
                acBlkRef.XData = acRb
                ' Both references receive the same result buffer before it is disposed.
                acBlkRef2.XData = acRb
                acRb.Dispose()
                ' Forces Z to zero so both references lie in the XY plane whatever the Z of
                ' centralna_tocka.
                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                acBlkRef2.Position = New Point3d(acBlkRef2.Position.X, acBlkRef2.Position.Y, 0)
                Dim acBlkTblRec2 As BlockTableRecord
                acBlkTblRec2 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)
                ' Only this branch resets the model space origin; the Else branch leaves it as it
                ' is.
                acBlkTblRec2.Origin = nulta_tocka
                acBlkTblRec2.AppendEntity(acBlkRef)
                ' Rotation is set after appending; the second reference is turned a further 45
                ' degrees (0.7854 rad).
                acBlkRef.Rotation = dbRot
                acBlkTblRec2.AppendEntity(acBlkRef2)
                acBlkRef2.Rotation = dbRot + 0.78539816

                ' Each appended reference must be registered with the transaction, or it would not
                ' be managed by the commit.
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                acTrans.AddNewlyCreatedDBObject(acBlkRef2, True)
                acRegAppTbl.Dispose()
                ' One commit stores the new block definition, any new RegApp record and both
                ' references together.
                acTrans.Commit()
            Else
                ' Reuse path: the definition already exists, so only the lookup, RegApp check,
                ' XData and insertion steps are repeated, with the same values as the creation
                ' branch.
                Dim strimel As String = "ISSOe451_REAL" + imeLejera + "_" + strISSDN
                Dim acObjId As ObjectId = acBlkTbl(strimel)
                Dim acBlkRef As New BlockReference(centralna_tocka3_2, acObjId)
                Dim acBlkRef2 As New BlockReference(centralna_tocka3_3, acObjId)
                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                ' Check to see if the RegApp is present in the RegApp table
                If acRegAppTbl.Has("ISSObjekt") = False Then
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppRecDTX As New RegAppTableRecord()
                    acRegAppRecDTX.Name = "ISSObjekt"
                    acRegAppTbl.Add(acRegAppRecDTX)
                    acTrans.AddNewlyCreatedDBObject(acRegAppRecDTX, True)
                End If
                Dim strISSDN2 As String
                strISSDN2 = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    strISSDN2 = "DN 80"
                End If

                If strdn = "DN 110" And Mat_kan = "SML" Then
                    strISSDN2 = "DN 100"
                End If

                If strdn = "DN 160" And Mat_kan = "SML" Then
                    strISSDN2 = "DN 150"
                End If
                If strdn = "DN 50" And Mat_kan = "As" Then
                    strISSDN2 = "DN 56"
                End If

                If strdn = "DN 75" And Mat_kan = "As" Then
                    strISSDN2 = "DN 70"
                End If

                If strdn = "DN 110" And Mat_kan = "As" Then
                    strISSDN2 = "DN 100"
                End If

                If strdn = "DN 160" And Mat_kan = "As" Then
                    strISSDN2 = "DN 150"
                End If

                Dim acRESAS As String
                Dim acRESASpod() As String
                ' Same calculation and separator alignment as in the creation branch, so both
                ' paths write identical XData for equal inputs.
                acRESAS = ISSdllv17.racunanje_REVelbow45_S(CDbl(decRad), kf, sirinaDN)
                If Mid(kf.ToString, 2, 1) = "." Then
                    acRESAS = acRESAS.Replace(",", ".")

                End If
                If Mid(kf.ToString, 2, 1) = "," Then
                    acRESAS = acRESAS.Replace(".", ",")

                End If
                acRESASpod = acRESAS.Split("/"c)
                'array XData
                Dim acArray(0 To 15) As TypedValue
                acArray.SetValue(New TypedValue(1001, acRESASpod(0)), 0)
                acArray.SetValue(New TypedValue(1000, acRESASpod(1)), 1)
                acArray.SetValue(New TypedValue(1000, acRESASpod(2)), 2)
                acArray.SetValue(New TypedValue(1000, acRESASpod(3)), 3)
                acArray.SetValue(New TypedValue(1000, acRESASpod(4)), 4)
                acArray.SetValue(New TypedValue(1000, acRESASpod(5)), 5)
                acArray.SetValue(New TypedValue(1000, acRESASpod(6)), 6)
                acArray.SetValue(New TypedValue(1000, strISSDN2), 7)
                acArray.SetValue(New TypedValue(1000, Tip_kan), 8)
                acArray.SetValue(New TypedValue(1000, Mat_kan), 9)
                acArray.SetValue(New TypedValue(1000, Pro_kan), 10)
                acArray.SetValue(New TypedValue(1000, "L45"), 11)
                acArray.SetValue(New TypedValue(1000, "ISSOe451_"), 12)
                acArray.SetValue(New TypedValue(1000, "0"), 13)
                acArray.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                acArray.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                'Build the ResultBuffer from the array
                Dim acRb As New ResultBuffer(acArray)
                ' Add XData
                acBlkRef.XData = acRb
                acBlkRef2.XData = acRb
                acRb.Dispose()
                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                acBlkRef2.Position = New Point3d(acBlkRef2.Position.X, acBlkRef2.Position.Y, 0)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite)
                ' Here each reference is registered with the transaction right after it is
                ' appended and rotated; the result matches the creation branch.
                acBlkTblRec.AppendEntity(acBlkRef)
                acBlkRef.Rotation = dbRot
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                acBlkTblRec.AppendEntity(acBlkRef2)
                acBlkRef2.Rotation = dbRot + 0.78539816
                acTrans.AddNewlyCreatedDBObject(acBlkRef2, True)
                acRegAppTbl.Dispose()
                ' Commits only the references and any new RegApp record, since the block
                ' definition was already stored.
                acTrans.Commit()
            End If
        End Using
    End Sub

End Module
