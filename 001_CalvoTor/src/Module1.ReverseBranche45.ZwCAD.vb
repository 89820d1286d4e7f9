' Draws a block made of line segments, one group of them set at 45 degrees, with its size taken
' from two nominal diameters (DN). The user then drags a reference to that block into the active
' ZwCAD drawing. ReverseBranche45 first looks up the constants kf3 and kf4 for the diameter pair.
' If the named block definition does not exist yet, it builds one in the same transaction. It then
' runs an insertBlock jig and checks the module-level identifikator flag afterwards. Only on
' success does it attach extended data, put the reference in model space and commit. The method
' reads kf1, kf2, kfb1, kfb2, Mat_kan, Tip_kan, Pro_kan and strLejer but never assigns them, so
' they must hold usable values before the call.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports Newtonsoft.Json
Imports ZwSoft.ZwCAD.Windows

Partial Public Module Module1

    ''' <summary>
    ''' strdn is the diameter pair as text, such as "110/75", and VB treats it as the same variable
    ''' as strDN below. decDNveci and decDNmanji are the same two sizes as integers, used for the
    ''' table lookup and for scaling. dbRot is the starting rotation of the dragged reference, and
    ''' imeLejera becomes part of the block name.
    ''' </summary>
    Sub ReverseBranche45(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        'IZRAČUN REDUKCIJE
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim strDN_zaoriz As String
        Dim strDN_zacrt As String
        ' strDN must contain "/", or pnDN(1) throws IndexOutOfRangeException. The slash is dropped
        ' for the block name, so "110/75" gives "11075".
        Dim pnDN() As String = strDN.Split("/")
        strDN_zacrt = pnDN(0) & pnDN(1)
        ' Resetting both globals means a diameter pair missing from the table leaves kf3 and kf4
        ' at 0 rather than keeping values from an earlier call. Equal pairs set only kf4, so their
        ' kf3 stays 0.
        kf3 = 0
        kf4 = 0
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.025
        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569
        ' Each pair below sets kf4 and kf3 together. For 110/75, kf4 becomes 17.6049 and kf3
        ' becomes 1.75. The pairs are mutually exclusive, so at most one If in the whole table
        ' takes effect.
        If decDNveci = 50 And decDNmanji = 32 Then
            kf4 = 10.2969
            kf3 = 0.9
        End If
        If decDNveci = 75 And decDNmanji = 50 Then
            kf4 = 13.0848
            kf3 = 1.25
        End If
        If decDNveci = 110 And decDNmanji = 50 Then
            kf4 = 15.5597
            kf3 = 3
        End If
        If decDNveci = 110 And decDNmanji = 75 Then
            kf4 = 17.6049
            kf3 = 1.75
        End If
        If decDNveci = 125 And decDNmanji = 75 Then
            kf4 = 19.603
            kf3 = 2.5
        End If
        If decDNveci = 125 And decDNmanji = 110 Then
            kf4 = 23.0857
            kf3 = 0.75
        End If
        If decDNveci = 160 And decDNmanji = 110 Then
            kf4 = 25.5606
            kf3 = 2.5
        End If
        If decDNveci = 160 And decDNmanji = 125 Then
            kf4 = 27.5033
            kf3 = 1.75
        End If
        If decDNveci = 200 And decDNmanji = 160 Then
            kf4 = 34.8648
            kf3 = 2
        End If
        If decDNveci = 250 And decDNmanji = 200 Then
            kf4 = 43.581
            kf3 = 2.5
        End If
        ' Both diameters are scaled relative to DN 32. For 110/75, skVeci = 3.4375 and skManji =
        ' 2.34375, so a length of 3.2 * sk equals DN/10 (11 and 7.5 drawing units).
        Dim skVeci As Double = decDNveci / 32 'zamenjano
        Dim sk2 As Double = decDNveci / decDNmanji
        Dim skManji As Double = decDNmanji / 32 'zamenjano
        Dim pnt As Point3d = New Point3d(0, 0, 0)
        ' Disposing a transaction that was never committed aborts it. Every change made inside
        ' this Using block is therefore kept only if one of the Commit calls runs.
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim acBT As BlockTable
            acBT = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' The geometry is drawn only when no definition with this name exists. A later call
            ' with the same imeLejera and diameters reuses the stored outline, even if kf1, kf2,
            ' kfb1 or kfb2 have changed since.
            If acBT.Has("ISSOb451_REAL" & imeLejera & strDN_zacrt) = False Then
                ' The block table was opened ForRead, and Add needs write access, so it is
                ' upgraded first.
                acBT.UpgradeOpen()
                Dim acBTR As BlockTableRecord = New BlockTableRecord
                acBTR.Name = "ISSOb451_REAL" & imeLejera & strDN_zacrt
                ' Marking the definition non-explodable stops users from breaking the references
                ' into separate lines.
                acBTR.Explodable = False
                acBT.Add(acBTR)
                ' Registering the new record with the transaction ties it to the Commit or abort
                ' that follows.
                trans.AddNewlyCreatedDBObject(acBTR, True)
                ' PolarPoint gets a base point, an angle and a distance. The angle literals are
                ' radian multiples of π/4: 1.57079633 ≈ π/2, 3.14159265 ≈ π, 0.785398164 ≈ π/4,
                ' 2.35619449 ≈ 3π/4, 3.92699082 ≈ 5π/4, 4.71238898 ≈ 3π/2 and 5.49778714 ≈ 7π/4.
                ' kf3 shifts the whole construction along angle 0, and for unmatched pairs it
                ' shifts it by nothing.
                Dim pt_1 As Point3d = PolarPoint(pnt, 0, kf3)
                ' pt1 lies 1.6 * skVeci away at π/2, which is 5.5 units for DN 110. The remaining
                ' points of this group are built from pt1.
                Dim pt1 As Point3d = PolarPoint(pt_1, 1.57079633, 1.6 * skVeci)
                Dim pt0 As Point3d = PolarPoint(pt1, 0, 1.6 * skManji)
                ' pt2 and pt6 sit on either side of pt1 along the horizontal. They are 3.2 *
                ' skManji apart plus the kf2-scaled offset on each side, so for DN 75 the base gap
                ' is 7.5 units.
                Dim pt2 As Point3d = PolarPoint(pt1, 3.14159265, 0.6627 * skManji * kf2)
                Dim pt6 As Point3d = PolarPoint(pt1, 0, 3.2 * skManji + 0.6627 * skManji * kf2)
                ' pt3 is the far end of the 45-degree arm. Its length combines the kf2-scaled and
                ' kfb2-reduced part with a fixed 0.4 * skManji. pt4 and pt5 are then placed 2.3 *
                ' skManji on each side of it, perpendicular to the arm.
                Dim pt3 As Point3d = PolarPoint(pt0, 0.785398164, (6.2409 - kfb2) * skManji * kf2 + 0.4 * skManji)
                Dim pt4 As Point3d = PolarPoint(pt3, 5.49778714, 2.3 * skManji)
                Dim pt5 As Point3d = PolarPoint(pt4, 2.35619449, 4.6 * skManji)
                Dim pt7 As Point3d = PolarPoint(pt4, 3.92699082, 0.4 * skManji * kf2)
                Dim pt8 As Point3d = PolarPoint(pt7, 2.35619449, 0.3 * skManji)
                Dim pt12 As Point3d = PolarPoint(pt8, 3.92699082, 2 * skManji * kf2)
                Dim pt9 As Point3d = PolarPoint(pt12, 3.14159265, 0.5657 * skManji)
                Dim pt13 As Point3d = PolarPoint(pt5, 3.92699082, 0.4 * skManji * kf2)
                Dim pt14 As Point3d = PolarPoint(pt13, 5.49778714, 0.3 * skManji)
                Dim pt10 As Point3d = PolarPoint(pt14, 3.92699082, 2 * skManji * kf2)
                Dim pt11 As Point3d = PolarPoint(pt10, 4.71238898, 0.5657 * skManji)
                Dim acLine As Line
                ' Each outline segment follows the same four steps: create, apply database
                ' defaults, set colour index 50, and append to the block record and the
                ' transaction. Leaving out AddNewlyCreatedDBObject would leave the entity out of
                ' the transaction's commit or abort handling.
                acLine = New Line(pt4, pt5)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt4, pt7)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt5, pt13)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt7, pt13)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt8, pt12)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt14, pt10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt12, pt9)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt10, pt11)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt12, pt10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt9, pt11)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                ' These two segments join the 45-degree group back to pt6 and pt2 on the
                ' horizontal. They get no ColorIndex, so they keep the colour from
                ' SetDatabaseDefaults and differ from the colour-50 outline.
                acLine = New Line(pt9, pt6)
                acLine.SetDatabaseDefaults(db)
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt11, pt2)
                acLine.SetDatabaseDefaults(db)
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)

                ' The left-hand group starts from pt_1 at angle π. Its distance is the kf2 offset
                ' plus the kf1-scaled and kfb1-reduced length plus 0.4 * skVeci. Its vertical edge
                ' from pt_1_1 to pt_1_2 is 3.2 * skVeci long, which is 11 units for DN 110.
                Dim pt_1_4 As Point3d = PolarPoint(pt_1, 3.14159265, 0.6627 * skManji * kf2 + (4.4 - kfb1) * skVeci * kf1 + 0.4 * skVeci)
                Dim pt_1_1 As Point3d = PolarPoint(pt_1_4, 4.71238898, 1.6 * skVeci)
                Dim pt_1_2 As Point3d = PolarPoint(pt_1_1, 1.57079633, 3.2 * skVeci)
                acLine = New Line(pt_1_1, pt_1_2)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_5 As Point3d = PolarPoint(pt_1_1, 5.49778714, 0.5657 * skVeci)
                acLine = New Line(pt_1_1, pt_1_5)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_6 As Point3d = PolarPoint(pt_1_5, 0, 2 * skVeci * kf1)
                acLine = New Line(pt_1_5, pt_1_6)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_3 As Point3d = PolarPoint(pt_1_6, 4.71238898, 0.3 * skVeci)
                acLine = New Line(pt_1_6, pt_1_3)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_7 As Point3d = PolarPoint(pt_1_3, 0, 0.4 * skVeci * kf1)
                acLine = New Line(pt_1_3, pt_1_7)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_8 As Point3d = PolarPoint(pt_1_2, 0.78539816, 0.5657 * skVeci)
                acLine = New Line(pt_1_2, pt_1_8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_9 As Point3d = PolarPoint(pt_1_8, 0, 2 * skVeci * kf1)
                acLine = New Line(pt_1_8, pt_1_9)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_10 As Point3d = PolarPoint(pt_1_9, 1.57079633, 0.3 * skVeci)
                acLine = New Line(pt_1_9, pt_1_10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_1_11 As Point3d = PolarPoint(pt_1_10, 0, 0.4 * skVeci * kf1)
                acLine = New Line(pt_1_10, pt_1_11)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt_1_3, pt_1_10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt_1_5, pt_1_8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt_1_7, pt_1_11)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                ' pt_1_13 and pt_1_12 are not drawn as outline. They are the inner ends that the
                ' connecting segments further down attach to.
                Dim pt_1_13 As Point3d = PolarPoint(pt_1_11, 4.71238898, 0.7 * skVeci)
                Dim pt_1_12 As Point3d = PolarPoint(pt_1_7, 1.57079633, 0.7 * skVeci)

                ' The right-hand group is placed along angle 0. It uses a fixed 3.8627 * skManji
                ' without kf2, plus the same kf1 and kfb1 term as the left group. Its vertical
                ' edge is 4.6 * skVeci long, 15.8125 units for DN 110.
                Dim pt_2_4 As Point3d = PolarPoint(pt_1, 0, 3.8627000000000002 * skManji + (4.4 - kfb1) * skVeci * kf1 + 0.4 * skVeci)
                Dim pt_2_1 As Point3d = PolarPoint(pt_2_4, 4.71238898, 2.3 * skVeci)
                Dim pt_2_2 As Point3d = PolarPoint(pt_2_1, 1.57079633, 4.6 * skVeci)
                acLine = New Line(pt_2_1, pt_2_2)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_2_5 As Point3d = PolarPoint(pt_2_1, 3.14159265, 0.4 * skVeci * kf1)
                acLine = New Line(pt_2_1, pt_2_5)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_2_3 As Point3d = PolarPoint(pt_2_5, 1.57079633, 0.3 * skVeci)
                acLine = New Line(pt_2_5, pt_2_3)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_2_6 As Point3d = PolarPoint(pt_2_3, 3.14159265, 2 * skVeci * kf1)
                acLine = New Line(pt_2_3, pt_2_6)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_2_7 As Point3d = PolarPoint(pt_2_6, 2.35619449, 0.5657 * skVeci)
                acLine = New Line(pt_2_6, pt_2_7)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_2_5_1 As Point3d = PolarPoint(pt_2_2, 3.14159265, 0.4 * skVeci * kf1) 'ne štima
                acLine = New Line(pt_2_2, pt_2_5_1)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                ' pt_2_3_1 is computed here but used only from the next segment on. The line just
                ' below closes the vertical edge between pt_2_5_1 and pt_2_5.
                Dim pt_2_3_1 As Point3d = PolarPoint(pt_2_5_1, 4.71238898, 0.3 * skVeci)
                acLine = New Line(pt_2_5_1, pt_2_5)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_2_8 As Point3d = PolarPoint(pt_2_3_1, 3.14159265, 2 * skVeci * kf1)
                acLine = New Line(pt_2_3_1, pt_2_8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                Dim pt_2_7_1 As Point3d = PolarPoint(pt_2_8, 3.92699082, 0.5657 * skVeci) 'ne štima1
                acLine = New Line(pt_2_8, pt_2_7_1)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt_2_6, pt_2_8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt_2_7, pt_2_7_1)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                ' These three segments get no ColorIndex and join the groups together: the right
                ' group to pt6, pt2 to the left group's lower inner point, and the left group's
                ' upper inner point to the right group.
                acLine = New Line(pt_2_7_1, pt6)
                acLine.SetDatabaseDefaults(db)
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt2, pt_1_13)
                acLine.SetDatabaseDefaults(db)
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(pt_1_12, pt_2_7)
                acLine.SetDatabaseDefaults(db)
                acBTR.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
                'VSTAVLJANJE
                Dim idBtr As ObjectId = acBT(acBTR.Name)
                ' The reference starts at the origin with rotation dbRot. Its final position comes
                ' from the drag.
                Dim acBlRef As BlockReference = New BlockReference(pnt, idBtr)
                ' identifikator is tested only after Drag returns. Clearing it first keeps a 1
                ' left over from an earlier placement from counting as success.
                identifikator = 0
                acBlRef.Rotation = dbRot
                Dim insert = New insertBlock(acBlRef)
                ' Editor.Drag runs the insertBlock jig on acBlRef interactively. The reference is
                ' not yet in the database at this point.
                doc.Editor.Drag(insert)
                If identifikator = 1 Then
                    ' XData application names must exist in the RegAppTable, so "ISSObjekt" is
                    ' added here when it is missing.
                    Dim acRat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If acRat.Has("ISSObjekt") = False Then
                        acRat.UpgradeOpen()
                        Dim acRatr As RegAppTableRecord = New RegAppTableRecord
                        acRatr.Name = "ISSObjekt"
                        acRat.Add(acRatr)
                        trans.AddNewlyCreatedDBObject(acRatr, True)
                    End If

                    ' The label starts equal to strDN and is replaced only for the listed pairs
                    ' with Mat_kan "SML" or "As". For example, 110/75 becomes "100/80" for SML and
                    ' "100/70" for As, and stays "110/75" for any other material.
                    strDN_zaoriz = strDN
                    If strDN = "75/75" And Mat_kan = "SML" Then strDN_zaoriz = "80/80"
                    If strDN = "110/110" And Mat_kan = "SML" Then strDN_zaoriz = "100/100"
                    If strDN = "160/160" And Mat_kan = "SML" Then strDN_zaoriz = "150/150"
                    If strDN = "75/50" And Mat_kan = "SML" Then strDN_zaoriz = "80/50"
                    If strDN = "110/50" And Mat_kan = "SML" Then strDN_zaoriz = "100/50"
                    If strDN = "110/75" And Mat_kan = "SML" Then strDN_zaoriz = "100/80"
                    If strDN = "125/75" And Mat_kan = "SML" Then strDN_zaoriz = "125/80"
                    If strDN = "125/110" And Mat_kan = "SML" Then strDN_zaoriz = "125/100"
                    If strDN = "160/110" And Mat_kan = "SML" Then strDN_zaoriz = "150/100"
                    If strDN = "160/125" And Mat_kan = "SML" Then strDN_zaoriz = "150/125"
                    If strDN = "200/160" And Mat_kan = "SML" Then strDN_zaoriz = "200/150"
                    If strDN = "50/50" And Mat_kan = "As" Then strDN_zaoriz = "56/56"
                    If strDN = "75/75" And Mat_kan = "As" Then strDN_zaoriz = "70/70"
                    If strDN = "110/110" And Mat_kan = "As" Then strDN_zaoriz = "100/100"
                    If strDN = "160/160" And Mat_kan = "As" Then strDN_zaoriz = "150/150"
                    If strDN = "50/32" And Mat_kan = "As" Then strDN_zaoriz = "56/32"
                    If strDN = "75/50" And Mat_kan = "As" Then strDN_zaoriz = "70/56"
                    If strDN = "110/50" And Mat_kan = "As" Then strDN_zaoriz = "100/56"
                    If strDN = "110/75" And Mat_kan = "As" Then strDN_zaoriz = "100/70"
                    If strDN = "125/75" And Mat_kan = "As" Then strDN_zaoriz = "125/70"
                    If strDN = "125/110" And Mat_kan = "As" Then strDN_zaoriz = "125/100"
                    If strDN = "160/110" And Mat_kan = "As" Then strDN_zaoriz = "150/100"
                    If strDN = "160/125" And Mat_kan = "As" Then strDN_zaoriz = "150/125"
                    If strDN = "200/160" And Mat_kan = "As" Then strDN_zaoriz = "200/150"

                    ' The result is split on "/" further down, and indices 0 to 6 are read. A
                    ' string with fewer than seven fields therefore throws
                    ' IndexOutOfRangeException.
                    Dim GEOpodatki As String = ISSdllv17.racunanje_REVbranche45_S(skManji, kf2, skVeci, kf1, kf3, kf4, kfb1)
                    ' The second character of kf2.ToString reflects the current culture's decimal
                    ' separator when kf2 has one integer digit. For example, 1.5 formats as "1,5"
                    ' on a comma culture, so dots in the result become commas. If that character
                    ' is neither "." nor ",", as with "1" or "10.5", the string is left unchanged.
                    If Mid(kf2.ToString, 2, 1) = "." Then
                        GEOpodatki = GEOpodatki.Replace(",", ".")
                    End If
                    If Mid(kf2.ToString, 2, 1) = "," Then
                        GEOpodatki = GEOpodatki.Replace(".", ",")
                    End If
                    Dim ISSarray() As String = GEOpodatki.Split("/")

                    ' The array has 16 slots, 0 to 15, because the VB bound is inclusive. Slot 0
                    ' is the application name from ISSarray(0) and the rest are ASCII strings.
                    ' Slots 1–6 hold computed fields, 7 the "DN " label, 8–10 Tip_kan, Mat_kan and
                    ' Pro_kan, and 11–15 fixed marker strings.
                    Dim valuesAcRat(15) As TypedValue
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, ISSarray(0)), 0) 'povezava na bazo
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(1)), 1)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(2)), 2)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(3)), 3)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(4)), 4)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(5)), 5)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(6)), 6)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & strDN_zaoriz), 7)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'NALEPKA 'red, ki ga iscem
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R45"), 11)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb451_"), 12)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rbIsso As New ResultBuffer(valuesAcRat)
                    acBlRef.XData = rbIsso
                    ' The dragged point may carry a Z value, so the reference is moved onto the Z
                    ' = 0 plane while X and Y stay as dragged.
                    acBlRef.Position = New Point3d(acBlRef.Position.X, acBlRef.Position.Y, 0)
                    ' SetDatabaseDefaults sets the layer along with the other defaults. The Layer
                    ' assignment must therefore come after it, or strLejer would be overwritten.
                    acBlRef.SetDatabaseDefaults(db)
                    acBlRef.Layer = strLejer
                    Dim acBTRsp As BlockTableRecord
                    ' Model space is opened for write only at this point, so a cancelled drag
                    ' never touches it.
                    acBTRsp = trans.GetObject(acBT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch sets the model space record's Origin to (0,0,0). The reuse
                    ' branch below leaves it unchanged.
                    acBTRsp.Origin = pnt
                    acBTRsp.AppendEntity(acBlRef)
                    trans.AddNewlyCreatedDBObject(acBlRef, True)
                    acRat.Dispose()
                    ' A single Commit saves the new block definition, any new RegApp record and
                    ' the placed reference together. Exit Sub then leaves the method, and the
                    ' Using block still disposes the transaction on the way out.
                    trans.Commit()
                    trans.Dispose()
                    Exit Sub
                Else
                    ' After a cancelled drag the reference was never added to the database, so it
                    ' is disposed here. Because the transaction is not committed, the block
                    ' definition created above is discarded as well, and the next call builds it
                    ' again.
                    acBlRef.Dispose()
                End If
            Else
                'VSTAVLJANJE
                Dim idBtr As ObjectId = acBT("ISSOb451_REAL" & imeLejera & strDN_zacrt)
                ' The existing definition is reused without redrawing. kf3 and kf4, set at the
                ' top, still feed the calculation below.
                Dim acBlRef As BlockReference = New BlockReference(pnt, idBtr)
                identifikator = 0
                acBlRef.Rotation = dbRot
                Dim insert = New insertBlock(acBlRef)
                doc.Editor.Drag(insert)
                ' From here on the steps repeat the create branch, apart from the model space
                ' Origin assignment. A change to the XData layout or the label table has to be
                ' made in both places.
                If identifikator = 1 Then
                    Dim acRat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If acRat.Has("ISSObjekt") = False Then
                        acRat.UpgradeOpen()
                        Dim acRatr As RegAppTableRecord = New RegAppTableRecord
                        acRatr.Name = "ISSObjekt"
                        acRat.Add(acRatr)
                        trans.AddNewlyCreatedDBObject(acRatr, True)
                    End If

                    strDN_zaoriz = strDN
                    If strDN = "75/75" And Mat_kan = "SML" Then strDN_zaoriz = "80/80"
                    If strDN = "110/110" And Mat_kan = "SML" Then strDN_zaoriz = "100/100"
                    If strDN = "160/160" And Mat_kan = "SML" Then strDN_zaoriz = "150/150"
                    If strDN = "75/50" And Mat_kan = "SML" Then strDN_zaoriz = "80/50"
                    If strDN = "110/50" And Mat_kan = "SML" Then strDN_zaoriz = "100/50"
                    If strDN = "110/75" And Mat_kan = "SML" Then strDN_zaoriz = "100/80"
                    If strDN = "125/75" And Mat_kan = "SML" Then strDN_zaoriz = "125/80"
                    If strDN = "125/110" And Mat_kan = "SML" Then strDN_zaoriz = "125/100"
                    If strDN = "160/110" And Mat_kan = "SML" Then strDN_zaoriz = "150/100"
                    If strDN = "160/125" And Mat_kan = "SML" Then strDN_zaoriz = "150/125"
                    If strDN = "200/160" And Mat_kan = "SML" Then strDN_zaoriz = "200/150"
                    If strDN = "50/50" And Mat_kan = "As" Then strDN_zaoriz = "56/56"
                    If strDN = "75/75" And Mat_kan = "As" Then strDN_zaoriz = "70/70"
                    If strDN = "110/110" And Mat_kan = "As" Then strDN_zaoriz = "100/100"
                    If strDN = "160/160" And Mat_kan = "As" Then strDN_zaoriz = "150/150"
                    If strDN = "50/32" And Mat_kan = "As" Then strDN_zaoriz = "56/32"
                    If strDN = "75/50" And Mat_kan = "As" Then strDN_zaoriz = "70/56"
                    If strDN = "110/50" And Mat_kan = "As" Then strDN_zaoriz = "100/56"
                    If strDN = "110/75" And Mat_kan = "As" Then strDN_zaoriz = "100/70"
                    If strDN = "125/75" And Mat_kan = "As" Then strDN_zaoriz = "125/70"
                    If strDN = "125/110" And Mat_kan = "As" Then strDN_zaoriz = "125/100"
                    If strDN = "160/110" And Mat_kan = "As" Then strDN_zaoriz = "150/100"
                    If strDN = "160/125" And Mat_kan = "As" Then strDN_zaoriz = "150/125"
                    If strDN = "200/160" And Mat_kan = "As" Then strDN_zaoriz = "200/150"

                    ' The arguments are the same as in the create branch. The geometry fields
                    ' depend on the current global factors, not on the values in use when the
                    ' definition was first drawn.
                    Dim GEOpodatki As String = ISSdllv17.racunanje_REVbranche45_S(skManji, kf2, skVeci, kf1, kf3, kf4, kfb1)
                    If Mid(kf2.ToString, 2, 1) = "." Then
                        GEOpodatki = GEOpodatki.Replace(",", ".")
                    End If
                    If Mid(kf2.ToString, 2, 1) = "," Then
                        GEOpodatki = GEOpodatki.Replace(".", ",")
                    End If
                    Dim ISSarray() As String = GEOpodatki.Split("/")

                    Dim valuesAcRat(15) As TypedValue
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, ISSarray(0)), 0) 'povezava na bazo
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(1)), 1)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(2)), 2)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(3)), 3)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(4)), 4)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(5)), 5)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ISSarray(6)), 6)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & strDN_zaoriz), 7)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'NALEPKA 'red, ki ga iscem
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R45"), 11)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb451_"), 12)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    valuesAcRat.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rbIsso As New ResultBuffer(valuesAcRat)
                    acBlRef.XData = rbIsso
                    ' The dragged reference is flattened onto Z = 0 here as well. The layer is
                    ' again assigned after SetDatabaseDefaults so that it is not reset.
                    acBlRef.Position = New Point3d(acBlRef.Position.X, acBlRef.Position.Y, 0)
                    acBlRef.SetDatabaseDefaults(db)
                    acBlRef.Layer = strLejer
                    Dim acBTRsp As BlockTableRecord
                    acBTRsp = trans.GetObject(acBT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBTRsp.AppendEntity(acBlRef)
                    trans.AddNewlyCreatedDBObject(acBlRef, True)
                    acRat.Dispose()
                    ' This Commit saves the reference and any new RegApp record. The block
                    ' definition was already in the drawing.
                    trans.Commit()
                    trans.Dispose()
                Else
                    ' Nothing was added to the database, so the reference is disposed and the
                    ' uncommitted transaction aborts when the Using block ends.
                    acBlRef.Dispose()
                End If
            End If
        End Using
    End Sub

End Module
