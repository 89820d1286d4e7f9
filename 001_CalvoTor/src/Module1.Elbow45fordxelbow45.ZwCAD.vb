' Adds two block references of a line-drawn symbol to the active drawing's model space and tags
' each with sixteen XData values. The block definition is named from imeLejera and the DN digits.
' It is drawn once from lines scaled by sirinaDN crosswise and decRad·kf lengthwise, then reused
' by later calls with the same name. Both branches place one reference at each of two points
' offset from centralna_tocka, rotated dbRot and dbRot − π/4, fill the XData from an external
' calculation result and commit one transaction. Values not declared here, such as
' centralna_tocka, rotacija, sirinaDN, kf, Mat_kan and strLejer, are read as they stand, so the
' caller must set them first.
Imports System.Runtime.InteropServices
Imports System.Reflection


Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports System.Drawing.Drawing2D

Partial Public Module Module1
    ''' <summary>
    ''' strdn is expected as "DN " followed by digits, because its first three characters are
    ''' dropped for the block name and the full text is compared with fixed values such as "DN 110".
    ''' dbRot is in radians.
    ''' </summary>
    Public Sub Elbow45fordxelbow45(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim odb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim osnTocka As Point3d = New Point3d(0, 0, 0)

        ' The insertion points lie at angles rotacija + π and rotacija + 3π/2 from
        ' centralna_tocka, at distances udaljenost1 and udaljenost2.
        Dim centralna_tocka1 As Point3d = PolarPoint(centralna_tocka, rotacija + 3.141592653, udaljenost1)
        Dim centralna_tocka2 As Point3d = PolarPoint(centralna_tocka, rotacija + 4.71238898, udaljenost2)


        ' For "DN 110", Len is 6, so Mid from position 4 for 3 characters gives "110". The block
        ' name keeps this nominal size, not the relabelled DN written to the XData.
        Dim strElbowDN As String = Mid(strdn, 4, Len(strdn) - 3)

        ' The definition, the application registration and both references are all created in this
        ' one transaction, so nothing is kept unless Commit is reached.
        Using tr As Transaction = odb.TransactionManager.StartTransaction

            Dim bt As BlockTable = tr.GetObject(odb.BlockTableId, OpenMode.ForRead)
            ' The geometry is built only when no block of this name exists. The name holds only
            ' imeLejera and the DN digits, so a later call with another decRad, kf or sirinaDN but
            ' the same name reuses the first geometry.
            If bt.Has("MELREMEXOe45_REAL" + imeLejera + "_" + strElbowDN) = False Then
                Dim btrBFH As BlockTableRecord
                Dim ln As Line
                Dim t45 As Point3d
                ' The table was opened for read and must be upgraded before Add, or the add is
                ' refused.
                bt.UpgradeOpen()
                btrBFH = New BlockTableRecord()
                btrBFH.Name = "MELREMEXOe45_REAL" + imeLejera + "_" + strElbowDN
                ' References to this definition cannot be exploded into their lines.
                btrBFH.Explodable = False
                bt.Add(btrBFH)
                tr.AddNewlyCreatedDBObject(btrBFH, True)

                ' Angles are radians (1.57079633 ≈ π/2, 4.71238898 ≈ 3π/2). With sirinaDN = 10, T1
                ' and T2 sit 16 on either side of the origin, 32 apart.
                Dim T1 As Point3d = PolarPoint(osnTocka, 1.57079633, 1.6 * sirinaDN)
                Dim T2 As Point3d = PolarPoint(osnTocka, 4.71238898, 1.6 * sirinaDN)

                Dim T3 As Point3d = PolarPoint(T1, 0, 0.6627 * sirinaDN)
                Dim T4 As Point3d = PolarPoint(T2, 3.141592653, 0.6627 * sirinaDN)
                ' With decRad = 50 and kf = 1, T8 lies 100 beyond T4, so the lower outline is
                ' 2·decRad·kf long.
                Dim T8 As Point3d = PolarPoint(T4, 3.14159265, 2 * decRad * kf)

                ' SetDatabaseDefaults gives each line the current layer and colour. Lines that
                ' skip the ColorIndex override, such as this one and T3–Txy, keep that default
                ' colour.
                ln = New Line(T4, T8)
                ln.SetDatabaseDefaults(odb)
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ' Txy is 3.2·sirinaDN from T8, the same spacing as T1 to T2. The upper line T3–Txy
                ' therefore runs opposite T4–T8, but starts 2·0.6627·sirinaDN further out, at T3.
                Dim Txy As Point3d = PolarPoint(T8, 1.57079633, 3.2 * sirinaDN)

                ln = New Line(T3, Txy)
                ln.SetDatabaseDefaults(odb)
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                'tlocrtice presjeka 2

                t45 = PolarPoint(T8, 4.71238898, 0.7 * sirinaDN)

                ' This detail is built from t45 and T10, each 0.7·sirinaDN outside the outer
                ' lines. From there it steps 0.3·sirinaDN inward and 0.4 and 2 times decRad·kf
                ' along.
                Dim T7 As Point3d = PolarPoint(t45, 3.14159265, 0.4 * decRad * kf)

                Dim T6 As Point3d = PolarPoint(T7, 1.57079633, 0.3 * sirinaDN)

                Dim T5 As Point3d = PolarPoint(T6, 3.14159265, 2 * decRad * kf)

                ' 0.5657 ≈ 0.4·√2, so this 3π/4 step and the 5π/4 step to T14 each move
                ' 0.4·sirinaDN along both axes.
                Dim T9 As Point3d = PolarPoint(T5, 2.35619449, 0.5657 * sirinaDN)

                Dim T10 As Point3d = PolarPoint(Txy, 1.57079633, 0.7 * sirinaDN)

                Dim T11 As Point3d = PolarPoint(T10, 3.14159265, 0.4 * decRad * kf)

                Dim T12 As Point3d = PolarPoint(T11, 4.71238898, 0.3 * sirinaDN)

                Dim T13 As Point3d = PolarPoint(T12, 3.14159265, 2 * decRad * kf)

                Dim T14 As Point3d = PolarPoint(T13, 3.92699082, 0.5657 * sirinaDN)

                ' ColorIndex 50 is set after SetDatabaseDefaults; set before it, the default
                ' colour would replace it.
                ln = New Line(t45, T10)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(t45, T7)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(T10, T11)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ' The colour is set after AppendEntity here, which still works because the line is
                ' open in the transaction.
                ln = New Line(T11, T7)
                ln.SetDatabaseDefaults(odb)
                btrBFH.AppendEntity(ln)
                ln.ColorIndex = 50
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(T6, T5)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(T12, T13)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(T5, T13)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(T13, T14)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(T5, T9)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(T9, T14)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                'Tocke presjeka 1
                Dim P5 As Point3d = PolarPoint(T4, 5.49778714, 2 * decRad * kf)

                ' The angled part starts from the same T4 and T3 but steps at 7π/4 and π/4
                ' (5.49778714, 0.78539816) instead of π and π/2, so its outlines run at 45° to
                ' T4–T8.
                ln = New Line(T4, P5)
                ln.SetDatabaseDefaults(odb)
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                Dim P4 As Point3d = PolarPoint(P5, 0.78539816, 3.2 * sirinaDN)

                ln = New Line(T3, P4)
                ln.SetDatabaseDefaults(odb)
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ' Because these edges are diagonal, the 0.5657·sirinaDN offsets here are
                ' axis-aligned. They mirror the diagonal 0.5657 steps to T9 and T14.
                Dim P6 As Point3d = PolarPoint(P5, 4.71238898, 0.5657 * sirinaDN)

                Dim P7 As Point3d = PolarPoint(P6, 5.49778714, 2 * decRad * kf)

                Dim P8 As Point3d = PolarPoint(P7, 3.92699082, 0.3 * sirinaDN)

                Dim P9 As Point3d = PolarPoint(P8, 5.49778714, 0.4 * decRad * kf)

                Dim P1 As Point3d = PolarPoint(P4, 0, 0.5657 * sirinaDN)

                Dim P2 As Point3d = PolarPoint(P1, 5.49778714, 2 * decRad * kf)
                Dim P3 As Point3d = PolarPoint(P2, 0.78539816, 0.3 * sirinaDN)
                Dim P10 As Point3d = PolarPoint(P3, 5.49778714, 0.4 * decRad * kf)



                ln = New Line(P5, P4)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)


                ln = New Line(P5, P6)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P4, P1)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P6, P1)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P6, P7)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P1, P2)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P8, P3)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P8, P9)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P3, P10)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)

                ln = New Line(P9, P10)
                ln.SetDatabaseDefaults(odb)
                ln.ColorIndex = 50
                btrBFH.AppendEntity(ln)
                tr.AddNewlyCreatedDBObject(ln, True)



                ' This is the definition just added, looked up by name. Both references share it.
                Dim id As ObjectId = bt(btrBFH.Name)
                Dim br As BlockReference = New BlockReference(centralna_tocka1, id)
                Dim br1 As BlockReference = New BlockReference(centralna_tocka2, id)


                Dim rat As RegAppTable = tr.GetObject(odb.RegAppTableId, OpenMode.ForRead)

                ' XData can only be attached under a registered application name. Only
                ' "MELREMEXObjekt" is registered here, so the 1001 value taken from strArray(0)
                ' must be that name or already registered.
                If rat.Has("MELREMEXObjekt") = False Then

                    ' Upgraded only when the name still has to be registered.
                    rat.UpgradeOpen()

                    Dim ratr As RegAppTableRecord = New RegAppTableRecord()

                    ratr.Name = "MELREMEXObjekt"

                    rat.Add(ratr)
                    tr.AddNewlyCreatedDBObject(ratr, True)

                End If

                Dim strdn1 As String

                strdn1 = strdn

                ' Relabels the DN stored in the XData for materials "SML" and "As". Each test
                ' reads strdn, not strdn1, so at most one rule fires per material. For example,
                ' "DN 75" with "As" becomes "DN 70"; any other pair keeps strdn.
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    strdn1 = "DN 80"
                End If
                If strdn = "DN 110" And Mat_kan = "SML" Then
                    strdn1 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "SML" Then
                    strdn1 = "DN 150"
                End If

                If strdn = "DN 50" And Mat_kan = "As" Then
                    strdn1 = "DN 56"
                End If
                If strdn = "DN 75" And Mat_kan = "As" Then
                    strdn1 = "DN 70"
                End If
                If strdn = "DN 110" And Mat_kan = "As" Then
                    strdn1 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "As" Then
                    strdn1 = "DN 150"
                End If

                Dim strLst As String

                ' The result must hold at least seven "/"-separated fields. Field 0 becomes the
                ' XData application name and fields 1–6 the next six values, so a shorter result
                ' fails at the strArray index.
                strLst = ISSdllv17.racunanje_elbow45_S(decRad, kf, sirinaDN)

                ' The second character of kf.ToString is the separator only when kf has one
                ' integer digit and a fraction. "1.25" turns commas into dots, "1,25" turns dots
                ' into commas, and "12.5" or "1" leave strLst unchanged.
                If Mid(kf.ToString, 2, 1) = "." Then
                    strLst = strLst.Replace(",", ".")
                End If

                ' Zamjeni tačku zarezom ako `Kf = 1,00`
                If Mid(kf.ToString, 2, 1) = "," Then
                    strLst = strLst.Replace(".", ",")
                End If

                Dim strArray() As String = strLst.Split("/")

                ' xdata(15) declares sixteen slots, 0 to 15, and all of them are filled. Code 1001
                ' marks the application name and code 1000 marks plain strings.
                Dim xdata(15) As TypedValue

                xdata.SetValue(New TypedValue(1001, strArray(0)), 0)          'Ime aplikacije
                xdata.SetValue(
                New TypedValue(1000, strArray(1)), 1)   'DBroj
                xdata.SetValue(
                New TypedValue(1000, strArray(2)), 2)   'Dl_1
                xdata.SetValue(
                New TypedValue(1000, strArray(3)), 3)   'Dl_2
                xdata.SetValue(New TypedValue(1000, strArray(4)), 4)    'Vb1
                xdata.SetValue(New TypedValue(1000, strArray(5)), 5)    'Vb2
                xdata.SetValue(New TypedValue(1000, strArray(6)), 6)    'Vb3
                ' Slot 7 holds the relabelled size. Slots 8–10 copy the current shared Tip_kan,
                ' Mat_kan and Pro_kan values.
                xdata.SetValue(New TypedValue(1000, strdn1), 7)          'DN
                xdata.SetValue(New TypedValue(1000, Tip_kan), 8)        'Material (Tip)
                xdata.SetValue(New TypedValue(1000, Mat_kan), 9)        'Cijev (Mat)
                xdata.SetValue(New TypedValue(1000, Pro_kan), 10)        'Priključak
                xdata.SetValue(New TypedValue(1000, "L45"), 11)          'Tip Pojave
                xdata.SetValue(New TypedValue(1000, "MELREMEXOe45_"), 12)         'Prepoznavanje pojave
                xdata.SetValue(New TypedValue(1000, "0"), 13)            'Broj leptir matica PP80
                xdata.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)    'Šifra objekta
                xdata.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)    'Pozicija objekta

                ' The same buffer is assigned to both references and disposed only after both
                ' assignments.
                Dim rb As ResultBuffer = New ResultBuffer(xdata)

                br.XData = rb
                br1.XData = rb
                rb.Dispose()

                ' Whatever Z the insertion points carried, both references are placed at Z = 0.
                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                br1.Position = New Point3d(br1.Position.X, br1.Position.Y, 0)

                ' SetDatabaseDefaults puts the reference on the current layer, so Layer is
                ' assigned afterwards to override it. strLejer, not imeLejera, must name a layer
                ' already present in the drawing.
                br.SetDatabaseDefaults(odb)

                br.Layer = strLejer

                br1.SetDatabaseDefaults(odb)

                br1.Layer = strLejer

                Dim btr As BlockTableRecord =
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Only this branch sets the model-space origin to the base point.
                btr.Origin = osnTocka

                btr.AppendEntity(br)

                ' For example, with dbRot = π/2, br is turned 90° and br1 45°, since br1 always
                ' gets dbRot − π/4.
                br.Rotation = dbRot
                btr.AppendEntity(br1)
                br1.Rotation = dbRot - 0.78539816
                tr.AddNewlyCreatedDBObject(br, True)
                tr.AddNewlyCreatedDBObject(br1, True)

                rat.Dispose()
                ' Commit keeps the definition, lines, registration and references. Without it,
                ' disposal at the end of Using would undo all of them.
                tr.Commit()
                tr.Dispose()

            Else

                ' The definition already exists, so only the two references are made. The steps
                ' below repeat the first branch, so a change to the DN rules, separator handling
                ' or XData slots must be made in both.
                Dim id As ObjectId = bt("MELREMEXOe45_REAL" + imeLejera + "_" + strElbowDN)
                Dim br As BlockReference = New BlockReference(centralna_tocka1, id)
                Dim br1 As BlockReference = New BlockReference(centralna_tocka2, id)

                Dim rat As RegAppTable = tr.GetObject(odb.RegAppTableId, OpenMode.ForRead)

                If rat.Has("MELREMEXObjekt") = False Then

                    rat.UpgradeOpen()

                    Dim ratr As RegAppTableRecord = New RegAppTableRecord()

                    ratr.Name = "MELREMEXObjekt"

                    rat.Add(ratr)
                    tr.AddNewlyCreatedDBObject(ratr, True)

                End If

                Dim strdn1 As String

                strdn1 = strdn

                If strdn = "DN 75" And Mat_kan = "SML" Then
                    strdn1 = "DN 80"
                End If
                If strdn = "DN 110" And Mat_kan = "SML" Then
                    strdn1 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "SML" Then
                    strdn1 = "DN 150"
                End If

                If strdn = "DN 50" And Mat_kan = "As" Then
                    strdn1 = "DN 56"
                End If
                If strdn = "DN 75" And Mat_kan = "As" Then
                    strdn1 = "DN 70"
                End If
                If strdn = "DN 110" And Mat_kan = "As" Then
                    strdn1 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "As" Then
                    strdn1 = "DN 150"
                End If

                Dim strLst As String = ISSdllv17.racunanje_elbow45_S(decRad, kf, sirinaDN)

                If Mid(kf.ToString, 2, 1) = "." Then
                    strLst = strLst.Replace(",", ".")
                End If

                ' Zamjeni tačku zarezom ako `Kf = 1,00`
                If Mid(kf.ToString, 2, 1) = "," Then
                    strLst = strLst.Replace(".", ",")
                End If

                Dim strArray() As String = strLst.Split("/")

                Dim xdata(15) As TypedValue

                xdata.SetValue(New TypedValue(1001, strArray(0)), 0)          'Ime aplikacije
                xdata.SetValue(
                New TypedValue(1000, strArray(1)), 1)   'DBroj
                xdata.SetValue(
                New TypedValue(1000, strArray(2)), 2)   'Dl_1
                xdata.SetValue(
                New TypedValue(1000, strArray(3)), 3)   'Dl_2
                xdata.SetValue(New TypedValue(1000, strArray(4)), 4)    'Vb1
                xdata.SetValue(New TypedValue(1000, strArray(5)), 5)    'Vb2
                xdata.SetValue(New TypedValue(1000, strArray(6)), 6)    'Vb3
                xdata.SetValue(New TypedValue(1000, strdn1), 7)          'DN
                xdata.SetValue(New TypedValue(1000, Tip_kan), 8)        'Material (Tip)
                xdata.SetValue(New TypedValue(1000, Mat_kan), 9)        'Cijev (Mat)
                xdata.SetValue(New TypedValue(1000, Pro_kan), 10)        'Priključak
                xdata.SetValue(New TypedValue(1000, "L45"), 11)          'Tip Pojave
                xdata.SetValue(New TypedValue(1000, "MELREMEXOe45_"), 12)         'Prepoznavanje pojave
                xdata.SetValue(New TypedValue(1000, "0"), 13)            'Broj leptir matica PP80
                xdata.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)    'Šifra objekta
                xdata.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)    'Pozicija objekta

                Dim rb As ResultBuffer = New ResultBuffer(xdata)

                br.XData = rb
                br1.XData = rb
                rb.Dispose()

                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                br1.Position = New Point3d(br1.Position.X, br1.Position.Y, 0)

                br.SetDatabaseDefaults(odb)

                br.Layer = strLejer

                br1.SetDatabaseDefaults(odb)

                br1.Layer = strLejer

                Dim btr As BlockTableRecord =
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Each reference is appended, rotated and registered in turn, rather than both
                ' appended first; the outcome matches the first branch.
                btr.AppendEntity(br)

                br.Rotation = dbRot

                tr.AddNewlyCreatedDBObject(br, True)

                btr.AppendEntity(br1)

                br1.Rotation = dbRot - 0.78539816

                tr.AddNewlyCreatedDBObject(br1, True)

                rat.Dispose()

                ' Without this Commit, the two new references would be discarded when the Using
                ' block ends.
                tr.Commit()

                tr.Dispose()

            End If
        End Using
    End Sub

End Module
