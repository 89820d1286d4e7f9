' Draws a 45-degree elbow into the active AutoCAD drawing as a non-explodable block, then inserts
' one reference to it in model space. The block definition is built from Line entities scaled by
' decRad and kf2 only the first time its name (from imeLejera and the DN digits) is missing. Later
' calls with the same name reuse that geometry. The reference is placed using module-level
' centralna_tocka, rotacija and udaljenost6, and is turned by dbRot minus 45 degrees. It carries
' XData built from text returned by ISSdllv17.racunanje_elbow45_S, a material-adjusted DN label,
' and the module-level Tip_kan, Mat_kan and Pro_kan. All work runs inside one transaction that is
' committed at the end of either branch.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Module Module1

    ''' <summary>
    ''' strdn is expected to start with a three-character prefix such as "DN ", because the
    ''' characters from the fourth one on become part of the block name. decRad scales every length
    ''' in the definition. dbRot is in radians, like BlockReference.Rotation.
    ''' </summary>
    Public Sub Elbow45forBrancheElbow(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)

        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' centralna_tocka2 is the block-local origin that every definition point is built around;
        ' the creation branch also assigns it to the model space Origin.
        Dim centralna_tocka2 = New Point3d(0, 0, 0)
        ' The insertion point lies udaljenost6 away from centralna_tocka at rotacija plus
        ' 4.71238898 radians (three quarters of a turn). For example, rotacija 0 and udaljenost6
        ' 10 give a point 10 units straight below centralna_tocka.
        Dim centralnatocka As Point3d = Module1.PolarPoint(centralna_tocka, rotacija + 4.71238898, udaljenost6)
        ' Mid from position 4 for Len-3 characters keeps everything after the prefix, so "DN 110"
        ' gives "110". A string shorter than three characters makes the length negative, and Mid
        ' raises an error.
        Dim dnBroj As String = Mid(strdn, 4, Len(strdn) - 3)
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Because the name depends only on imeLejera and the DN digits, a later call with the
            ' same pair reuses the stored geometry even if decRad or kf2 have changed since.
            If acBlkTbl.Has("ISSOe45_REAL" + imeLejera + "_" + dnBroj) = False Then

                ' The block table was opened for read and is upgraded only when a new record has
                ' to be added.
                acBlkTbl.UpgradeOpen()

                Dim acBlkTblRec As New BlockTableRecord
                acBlkTblRec.Name = "ISSOe45_REAL" + imeLejera + "_" + dnBroj

                ' With decRad 10, t1 is (0,16) and t0 is (0,-16), then t2 is (6.627,16) and t3 is
                ' (-6.627,-16). t2, the origin and t3 lie on one line at 67.5 degrees, which
                ' bisects the two leg directions (180 and 315 degrees), so the edges of both legs
                ' meet there.
                Dim t1 As Point3d = PolarPoint(centralna_tocka2, 1.57079633, 1.6 * Convert.ToDouble(decRad))
                Dim t0 As Point3d = PolarPoint(centralna_tocka2, 4.71238898, 1.6 * Convert.ToDouble(decRad))
                Dim t2 As Point3d = PolarPoint(t1, 0, 0.6627 * Convert.ToDouble(decRad))
                Dim t3 As Point3d = PolarPoint(t0, 3.141592653, 0.6627 * Convert.ToDouble(decRad))
                ' The horizontal leg runs 2*decRad*kf2 to the left of t3. With decRad 10 and kf2
                ' 1, t4 is (-26.627,-16).
                Dim t4 As Point3d = PolarPoint(t3, 3.14159265, Convert.ToDouble(2 * decRad) * kf2)

                Dim acLine As Line = New Line(t3, t4)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                ' t5 lies 3.2*decRad above t4, so it is level with t2. The line t2–t5 is the upper
                ' edge of the horizontal leg, and t3–t4 is its lower edge.
                Dim t5 As Point3d = PolarPoint(t4, 1.57079633, 3.2 * Convert.ToDouble(decRad))

                acLine = New Line(t2, t5)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                ' t6 to t15 outline the end of the horizontal leg. t6 and t11 sit 0.7*decRad
                ' outside the pipe edges, then step in by 0.4*decRad*kf2 and 0.3*decRad and run a
                ' further 2*decRad*kf2. The outline closes with 45-degree chamfers of
                ' 0.5657*decRad, which is 0.4*decRad along each axis.
                Dim t6 As Point3d = PolarPoint(t4, 4.71238898, 0.7 * Convert.ToDouble(decRad))
                Dim t7 As Point3d = PolarPoint(t6, 3.14159265, 0.4 * Convert.ToDouble(decRad) * kf2)
                Dim t8 As Point3d = PolarPoint(t7, 1.57079633, 0.3 * Convert.ToDouble(decRad))
                Dim t9 As Point3d = PolarPoint(t8, 3.14159265, Convert.ToDouble(2 * decRad) * kf2)
                Dim t10 As Point3d = PolarPoint(t9, 2.35619449, 0.5657 * Convert.ToDouble(decRad))
                Dim t11 As Point3d = PolarPoint(t5, 1.57079633, 0.7 * Convert.ToDouble(decRad))
                Dim t12 As Point3d = PolarPoint(t11, 3.14159265, 0.4 * Convert.ToDouble(decRad) * kf2)
                Dim t13 As Point3d = PolarPoint(t12, 4.71238898, 0.3 * Convert.ToDouble(decRad))
                Dim t14 As Point3d = PolarPoint(t13, 3.14159265, Convert.ToDouble(2 * decRad) * kf2)
                Dim t15 As Point3d = PolarPoint(t14, 3.92699082, 0.5657 * Convert.ToDouble(decRad))

                ' Colour index 50 sets this end outline apart from the pipe edges, which keep the
                ' database default colour from SetDatabaseDefaults.
                acLine = New Line(t6, t11)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t6, t7)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t11, t12)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t12, t7)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)
                ' Setting the colour after AppendEntity still takes effect, because the line stays
                ' open in the transaction until the commit.
                acLine.ColorIndex = 50

                acLine = New Line(t8, t9)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t13, t14)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t9, t14)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t14, t15)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t9, t10)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t10, t15)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' t20 lies 2*decRad*kf2 from t3 at 315 degrees, and t21 lies 3.2*decRad from t20
                ' at 45 degrees, straight across the pipe. This makes t3–t20 and t2–t21 the
                ' parallel edges of the leg that runs at -45 degrees.
                Dim t20 As Point3d = PolarPoint(t3, 5.49778714, Convert.ToDouble(2 * decRad) * kf2)
                acLine = New Line(t3, t20)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)
                Dim t21 As Point3d = PolarPoint(t20, 0.78539816, 3.2 * Convert.ToDouble(decRad))
                acLine = New Line(t2, t21)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)
                ' t16 and t22 sit 0.5657*decRad straight below t20 and right of t21, which is
                ' 0.4*decRad both outside the edge and along the leg. From there, runs of
                ' 2*decRad*kf2, inward steps of 0.3*decRad and runs of 0.4*decRad*kf2 follow the
                ' 315-degree direction.
                Dim t16 As Point3d = PolarPoint(t20, 4.71238898, 0.5657 * Convert.ToDouble(decRad))
                Dim t17 As Point3d = PolarPoint(t16, 5.49778714, Convert.ToDouble(2 * decRad) * kf2)
                Dim t18 As Point3d = PolarPoint(t17, 3.92699082, 0.3 * Convert.ToDouble(decRad))
                Dim t19 As Point3d = PolarPoint(t18, 5.49778714, 0.4 * Convert.ToDouble(decRad) * kf2)
                Dim t22 As Point3d = PolarPoint(t21, 0, 0.5657 * Convert.ToDouble(decRad))
                Dim t23 As Point3d = PolarPoint(t22, 5.49778714, Convert.ToDouble(2 * decRad) * kf2)
                Dim t24 As Point3d = PolarPoint(t23, 0.78539816, 0.3 * Convert.ToDouble(decRad))
                Dim t25 As Point3d = PolarPoint(t24, 5.49778714, 0.4 * Convert.ToDouble(decRad) * kf2)

                acLine = New Line(t20, t21)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t20, t16)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t21, t22)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t16, t22)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t16, t17)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t22, t23)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t18, t24)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t18, t19)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t24, t25)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t19, t25)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' With Explodable False, references to this block cannot be exploded into loose
                ' lines.
                acBlkTblRec.Explodable = False

                ' The new record must be added to the table and registered with the transaction
                ' before the commit, or it is not stored with the drawing.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' Definiraj Block Reference i dodaj podatke
                Dim acblkId As ObjectId

                acblkId = acBlkTbl(acBlkTblRec.Name)

                ' The reference is created at centralnatocka; its Z and rotation are adjusted
                ' further down.
                Dim acBlkRef As New BlockReference(centralnatocka, acblkId)

                Dim regAppTable As RegAppTable

                regAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                ' AutoCAD accepts XData only when its leading 1001 item names a registered
                ' application. This block makes sure "ISSObjekt" exists; the 1001 value written
                ' below comes from ar2(0).
                If regAppTable.Has("ISSObjekt") = False Then

                    regAppTable.UpgradeOpen()

                    Dim acRegAppTblRec = New RegAppTableRecord With {
                        .Name = "ISSObjekt"
                    }
                    regAppTable.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                End If
                ' Only the DN label stored in XData is swapped by material: "DN 75" is stored as
                ' "DN 80" for "SML" and as "DN 70" for "As". Other combinations keep strdn, and
                ' the block name always uses the original digits.
                Dim dn As String = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    dn = "DN 80"
                End If
                If strdn = "DN 110" And Mat_kan = "SML" Then
                    dn = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "SML" Then
                    dn = "DN 150"
                End If
                If strdn = "DN 50" And Mat_kan = "As" Then
                    dn = "DN 56"
                End If
                If strdn = "DN 75" And Mat_kan = "As" Then
                    dn = "DN 70"
                End If
                If strdn = "DN 110" And Mat_kan = "As" Then
                    dn = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "As" Then
                    dn = "DN 150"
                End If

                Dim txtdim As String = ISSdllv17.racunanje_elbow45_S(decRad, kf2, sirinaDN)
                ' The second character of kf2's text decides the decimal separator. If kf2 reads
                ' "1.5", every comma in txtdim becomes a dot; if it reads "1,5", every dot becomes
                ' a comma. Text such as "1" or "12.5" has no separator at that position and leaves
                ' txtdim unchanged.
                If Mid((kf2.ToString), 2, 1) = "." Then
                    txtdim = txtdim.Replace(",", ".")
                End If
                If Mid((kf2.ToString), 2, 1) = "," Then
                    txtdim = txtdim.Replace(".", ",")
                End If
                ' At least seven "/"-separated pieces are needed, because ar2(0) to ar2(6) are
                ' read; fewer pieces raise an IndexOutOfRangeException.
                Dim ar2() As String = txtdim.Split("/")

                ' The array holds 16 slots, 0 to 15. Slot 0 is the application name (code 1001)
                ' and the rest are strings (code 1000), so each value's position in the XData is
                ' fixed by this order.
                Dim acXDataSet(15) As TypedValue
                acXDataSet.SetValue(New TypedValue(1001, ar2(0)), 0)
                acXDataSet.SetValue(New TypedValue(1000, ar2(1)), 1)
                acXDataSet.SetValue(New TypedValue(1000, ar2(2)), 2)
                acXDataSet.SetValue(New TypedValue(1000, ar2(3)), 3)
                acXDataSet.SetValue(New TypedValue(1000, ar2(4)), 4)
                acXDataSet.SetValue(New TypedValue(1000, ar2(5)), 5)
                acXDataSet.SetValue(New TypedValue(1000, ar2(6)), 6)
                acXDataSet.SetValue(New TypedValue(1000, dn), 7)
                acXDataSet.SetValue(New TypedValue(1000, Tip_kan), 8)
                acXDataSet.SetValue(New TypedValue(1000, Mat_kan), 9)
                acXDataSet.SetValue(New TypedValue(1000, Pro_kan), 10)
                acXDataSet.SetValue(New TypedValue(1000, "L45"), 11)
                acXDataSet.SetValue(New TypedValue(1000, "ISSOe45_"), 12)
                acXDataSet.SetValue(New TypedValue(1000, "0"), 13)
                acXDataSet.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                acXDataSet.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                Dim acRb As New ResultBuffer(acXDataSet)
                acBlkRef.XData = acRb

                ' Forcing Z to 0 keeps the insertion point in the XY plane whatever the Z of
                ' centralna_tocka is.
                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                Dim acBlkTblRec2 As BlockTableRecord
                acBlkTblRec2 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Only this branch resets the model space Origin to (0,0,0).
                acBlkTblRec2.Origin = centralna_tocka2

                acBlkTblRec2.AppendEntity(acBlkRef)
                ' The reference is rotated by dbRot minus 0.78539816 radians (45 degrees).
                acBlkRef.Rotation = dbRot - 0.78539816
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                regAppTable.Dispose()
                ' The commit stores the new definition, the application record and the reference
                ' together.
                acTrans.Commit()
                acTrans.Dispose()
            Else
                ' The existing definition is reused here, and the same reference and XData steps
                ' as the creation branch follow. The two branches must be changed together to keep
                ' their XData identical.
                Dim blokPrikaz = "ISSOe45_REAL" + imeLejera + "_" + dnBroj

                Dim acblkId As ObjectId

                acblkId = acBlkTbl(blokPrikaz)

                Dim acBlkRef As New BlockReference(centralnatocka, acblkId)

                Dim regAppTable As RegAppTable
                regAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                If regAppTable.Has("ISSObjekt") = False Then

                    regAppTable.UpgradeOpen()

                    Dim acRegAppTblRec = New RegAppTableRecord With {
                        .Name = "ISSObjekt"
                    }
                    regAppTable.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                End If

                ' This applies the same material-based DN relabelling as the creation branch.
                Dim dn As String = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    dn = "DN 80"
                End If
                If strdn = "DN 110" And Mat_kan = "SML" Then
                    dn = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "SML" Then
                    dn = "DN 150"
                End If
                If strdn = "DN 50" And Mat_kan = "As" Then
                    dn = "DN 56"
                End If
                If strdn = "DN 75" And Mat_kan = "As" Then
                    dn = "DN 70"
                End If
                If strdn = "DN 110" And Mat_kan = "As" Then
                    dn = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "As" Then
                    dn = "DN 150"
                End If

                ' This applies the same separator alignment as the creation branch and has the
                ' same seven-piece requirement for the split below.
                Dim txtdim As String = ISSdllv17.racunanje_elbow45_S(decRad, kf2, sirinaDN)
                If Mid((kf2.ToString), 2, 1) = "." Then
                    txtdim = txtdim.Replace(",", ".")
                End If
                If Mid((kf2.ToString), 2, 1) = "," Then
                    txtdim = txtdim.Replace(".", ",")
                End If

                Dim ar2() As String = txtdim.Split("/")

                ' The layout is the same 16-slot one as in the creation branch, so anything that
                ' reads these values by position sees identical data whichever branch ran.
                Dim acXDataSet(15) As TypedValue
                acXDataSet.SetValue(New TypedValue(1001, ar2(0)), 0)
                acXDataSet.SetValue(New TypedValue(1000, ar2(1)), 1)
                acXDataSet.SetValue(New TypedValue(1000, ar2(2)), 2)
                acXDataSet.SetValue(New TypedValue(1000, ar2(3)), 3)
                acXDataSet.SetValue(New TypedValue(1000, ar2(4)), 4)
                acXDataSet.SetValue(New TypedValue(1000, ar2(5)), 5)
                acXDataSet.SetValue(New TypedValue(1000, ar2(6)), 6)
                acXDataSet.SetValue(New TypedValue(1000, dn), 7)
                acXDataSet.SetValue(New TypedValue(1000, Tip_kan), 8)
                acXDataSet.SetValue(New TypedValue(1000, Mat_kan), 9)
                acXDataSet.SetValue(New TypedValue(1000, Pro_kan), 10)
                acXDataSet.SetValue(New TypedValue(1000, "L45"), 11)
                acXDataSet.SetValue(New TypedValue(1000, "ISSOe45_"), 12)
                acXDataSet.SetValue(New TypedValue(1000, "0"), 13)
                acXDataSet.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                acXDataSet.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                Dim acRb As New ResultBuffer(acXDataSet)
                acBlkRef.XData = acRb

                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                Dim acBlkTblRec2 As BlockTableRecord
                acBlkTblRec2 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Unlike the creation branch, this one leaves the model space Origin untouched.
                acBlkTblRec2.AppendEntity(acBlkRef)

                ' The same 45-degree offset is applied as in the creation branch.
                acBlkRef.Rotation = dbRot - 0.78539816
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                regAppTable.Dispose()
                acTrans.Commit()
                acTrans.Dispose()

            End If

        End Using

    End Sub

End Module
