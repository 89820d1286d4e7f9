' Builds a pipe branch-elbow symbol from lines, scaled from the two DN sizes, stores it as an
' AutoCAD block definition, and lets the user place a reference to it by dragging. A definition is
' created only when its name is not yet in the block table; that name joins "ISSObe_REAL", the
' layer argument and both DN values, and later calls reuse the stored definition. Placement is
' confirmed through the shared field identifikator. Only when it is 1 after the drag is the
' transaction committed and are Elbow45forBrancheElbow and Branche45forBrancheElbow called. Many
' inputs are module fields read here, so they must hold values before the call: kf1, kf2, kfb1,
' kfb2, udaljenost5, udaljenost6, rotacija and strLejer.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Partial Public Module Module1
    ''' <summary>
    ''' strdn must hold two sizes separated by "/". decDNveci and decDNmanji select the kf3/kf4 pair
    ''' and give the scale ratios. dbRot rotates the dragged reference, and imeLejera becomes part
    ''' of the block name. strTocka is only passed on to the follow-up calls.
    ''' </summary>
    Public Sub BrancheElbow(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim dns() As String = strdn.Split("/")
        ' "110/75" splits into "110" and "75", giving "11075". A strdn without "/" has no dns(1),
        ' so indexing it throws IndexOutOfRangeException.
        Dim strBlockName As String = dns(0) & dns(1)
        ' kf3 and kf4 are shared fields. Resetting them means a DN pair found in neither table
        ' below leaves them at 0 rather than at the previous call's values.
        kf3 = 0
        kf4 = 0
        ' Equal DN pairs set only kf4, so kf3 stays 0 and tx1 below coincides with t1.
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.025
        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569


        ' In a single-line If, every statement joined by ":" belongs to the Then part, so kf3 is
        ' set only together with its kf4. kf3 is the offset from t1 to tx1. kf4 is not read in
        ' this method and stays in the shared field.
        If decDNveci = 50 And decDNmanji = 32 Then kf4 = 10.2969 : kf3 = 0.9
        If decDNveci = 75 And decDNmanji = 50 Then kf4 = 13.0848 : kf3 = 1.25
        If decDNveci = 110 And decDNmanji = 50 Then kf4 = 15.5597 : kf3 = 3
        If decDNveci = 110 And decDNmanji = 75 Then kf4 = 17.6049 : kf3 = 1.75
        If decDNveci = 125 And decDNmanji = 75 Then kf4 = 19.603 : kf3 = 2.5
        If decDNveci = 125 And decDNmanji = 110 Then kf4 = 23.0857 : kf3 = 0.75
        If decDNveci = 160 And decDNmanji = 110 Then kf4 = 25.5606 : kf3 = 2.5
        If decDNveci = 160 And decDNmanji = 125 Then kf4 = 27.5033 : kf3 = 1.75
        If decDNveci = 200 And decDNmanji = 160 Then kf4 = 34.8648 : kf3 = 2
        If decDNveci = 250 And decDNmanji = 200 Then kf4 = 43.581 : kf3 = 2.5


        ' Every length below is a multiple of these ratios. For 110/75, kfa = 110/32 = 3.4375 and
        ' kfm = 75/32 = 2.34375, so 3.2 * kfa is 11 and 3.2 * kfm is 7.5, a tenth of each DN.
        Dim kfa As Double = decDNveci / 32 'razmerje s fakto 1 (diameter)
        Dim kfat As Double = decDNveci / decDNmanji 'razmerje s fakto 1 (diameter)
        Dim kfm As Double = decDNmanji / 32 'razmerje s faktorjem 2 shrani se faktior za razmerje manjšega s faktorjem 1
        ' kfmm carries the value of kfm into the lower part of the drawing and into
        ' Elbow45forBrancheElbow.
        Dim kfmm As Double = kfm 'razmerje s faktorjem 2 shrani se faktior za razmerje manjšega s faktorjem 1

        'Začetek celotnega slikanja 
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The geometry is built around the origin, and the same point is the base point of both
        ' BlockReference objects created below.
        Dim ptGhost As Point3d = New Point3d(0, 0, 0)

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Definitions are looked up by name. An existing one is reused as stored, so changes
            ' to the drawing code below only appear for names not yet in the drawing.
            If Not (bt.Has("ISSObe_REAL" & imeLejera & strBlockName)) Then
                ' The table was opened for read and must be upgraded to write before bt.Add can
                ' register the new definition.
                bt.UpgradeOpen()
                Dim btr As BlockTableRecord = New BlockTableRecord
                btr.Name = "ISSObe_REAL" & imeLejera & strBlockName
                'prva vertikala se preračuna
                udaljenost1 = 14.6194
                udaljenost2 = 14.6194

                ' PolarPoint is called as (base point, angle, distance) with angles in radians at
                ' multiples of π/4. These are 0, 1.57079633 = π/2, 3.141592653 = π and 4.71238898
                ' = 3π/2, plus 0.78539816, 2.35619449, 3.92699082 and 5.49778714 for the
                ' diagonals.
                Dim t1 As Point3d = PolarPoint(ptGhost, 3.141592653, udaljenost5)
                Dim t2 As Point3d = PolarPoint(ptGhost, 4.71238898, udaljenost6)
                ' tx1 shifts t1 by kf3 at angle 0, and every point of the upper construction is
                ' derived from tx1. For 110/75 the shift is 1.75.
                Dim tx1 As Point3d = PolarPoint(t1, 0, kf3)

                'Vertikalni del
                Dim t3 As Point3d = PolarPoint(tx1, 4.71238898, 1.6 * kfa)
                Dim t4 As Point3d = PolarPoint(t3, 0, 1.6 * kfm)
                Dim t5 As Point3d = PolarPoint(t3, 3.14159265, 0.6627 * kfm * kf2)
                Dim t6 As Point3d = PolarPoint(t3, 0, 3.2 * kfm + 0.6627 * kfm * kf2)
                'Pravokotni kvadrat vertikalnega dela
                Dim t7 As Point3d = PolarPoint(t4, 5.49778714, ((6.2409 - kfb2) * kfm * kf2 + 0.4 * kfm))
                ' t8 is 2.3 * kfm from t7 at 5π/4, and t9 is 4.6 * kfm back at π/4. That makes t7
                ' the midpoint of l1, which is 4.6 * kfm long (10.78125 for DN 75).
                Dim t8 As Point3d = PolarPoint(t7, 3.92699082, 2.3 * kfm)
                Dim t9 As Point3d = PolarPoint(t8, 0.78539816, 4.6 * kfm)
                Dim t10 As Point3d = PolarPoint(t8, 2.35619449, 0.4 * kfm * kf2)
                Dim t11 As Point3d = PolarPoint(t10, 0.78539816, 0.3 * kfm)
                Dim t12 As Point3d = PolarPoint(t11, 2.35619449, 2 * kfm * kf2)
                Dim t13 As Point3d = PolarPoint(t12, 1.57079633, 0.5657 * kfm)
                Dim t14 As Point3d = PolarPoint(t9, 2.35619449, 0.4 * kfm * kf2) 'točka na vertikali
                Dim t15 As Point3d = PolarPoint(t14, 3.92699082, 0.3 * kfm)
                Dim t16 As Point3d = PolarPoint(t15, 2.35619449, 2 * kfm * kf2)
                Dim t17 As Point3d = PolarPoint(t16, 3.14159265, 0.5657 * kfm)

                ' Color index 50 marks outline lines. Lines added without ColorIndex, such as l10
                ' and l10a, keep the color SetDatabaseDefaults takes from the database. Each line
                ' goes into btr before btr itself is added to the table.
                Dim l1 As Line = New Line(t8, t9)
                l1.SetDatabaseDefaults(db)
                l1.ColorIndex = 50
                btr.AppendEntity(l1)
                Dim l2 As Line = New Line(t8, t10)
                l2.SetDatabaseDefaults(db)
                l2.ColorIndex = 50
                btr.AppendEntity(l2)
                Dim l3 As Line = New Line(t9, t14)
                l3.SetDatabaseDefaults(db)
                l3.ColorIndex = 50
                btr.AppendEntity(l3)
                Dim l4 As Line = New Line(t10, t14)
                l4.SetDatabaseDefaults(db)
                l4.ColorIndex = 50
                btr.AppendEntity(l4)

                Dim l5 As Line = New Line(t11, t12)
                l5.SetDatabaseDefaults(db)
                l5.ColorIndex = 50
                btr.AppendEntity(l5)
                Dim l6 As Line = New Line(t15, t16)
                l6.SetDatabaseDefaults(db)
                l6.ColorIndex = 50
                btr.AppendEntity(l6)
                Dim l7 As Line = New Line(t12, t13)
                l7.SetDatabaseDefaults(db)
                l7.ColorIndex = 50
                btr.AppendEntity(l7)
                Dim l8 As Line = New Line(t16, t17)
                l8.SetDatabaseDefaults(db)
                l8.ColorIndex = 50
                btr.AppendEntity(l8)
                Dim l9 As Line = New Line(t12, t16)
                l9.SetDatabaseDefaults(db)
                l9.ColorIndex = 50
                btr.AppendEntity(l9)
                Dim l9a As Line = New Line(t13, t17)
                l9a.SetDatabaseDefaults(db)
                l9a.ColorIndex = 50
                btr.AppendEntity(l9a)
                ' l10 and l10a join the inner points t13 and t17 to t5 and t6, which lie on either
                ' side of t3 at angles π and 0.
                Dim l10 As Line = New Line(t13, t5)
                l10.SetDatabaseDefaults(db)
                btr.AppendEntity(l10)
                Dim l10a As Line = New Line(t17, t6)
                l10a.SetDatabaseDefaults(db)
                btr.AppendEntity(l10a)
                '   horizonatalni del

                Dim t18 As Point3d = PolarPoint(tx1, 3.14159265, 0.6627 * kfm * kf2 + (4.4 - kfb1) * kfa * kf1 + 0.4 * kfa) 'isceš prvo točko
                Dim t19 As Point3d = PolarPoint(t18, 4.71238898, 1.6 * kfa)
                ' t19 is 1.6 * kfa from t18 at 3π/2, and t20 is 3.2 * kfa back at π/2. So t18 is
                ' the midpoint of l11, and for DN 110 the line is 11 long.
                Dim t20 As Point3d = PolarPoint(t19, 1.57079633, 3.2 * kfa)

                Dim l11 As Line = New Line(t19, t20)
                l11.SetDatabaseDefaults(db)
                l11.ColorIndex = 50
                btr.AppendEntity(l11)
                Dim t21 As Point3d = PolarPoint(t19, 5.49778714, 0.5657 * kfa)
                Dim l12 As Line = New Line(t19, t21)
                l12.SetDatabaseDefaults(db)
                l12.ColorIndex = 50
                btr.AppendEntity(l12)
                Dim t22 As Point3d = PolarPoint(t21, 0, 2 * kfa * kf1)
                Dim l13 As Line = New Line(t21, t22)
                l13.SetDatabaseDefaults(db)
                l13.ColorIndex = 50
                btr.AppendEntity(l13)
                Dim t23 As Point3d = PolarPoint(t22, 4.71238898, 0.3 * kfa)
                Dim l14 As Line = New Line(t22, t23)
                l14.SetDatabaseDefaults(db)
                l14.ColorIndex = 50
                btr.AppendEntity(l14)
                Dim t24 As Point3d = PolarPoint(t23, 0, 0.4 * kfa * kf1)
                Dim l15 As Line = New Line(t23, t24)
                l15.SetDatabaseDefaults(db)
                l15.ColorIndex = 50
                btr.AppendEntity(l15)
                Dim t25 As Point3d = PolarPoint(t20, 0.78539816, 0.5657 * kfa)
                Dim l16 As Line = New Line(t20, t25)
                l16.SetDatabaseDefaults(db)
                l16.ColorIndex = 50
                btr.AppendEntity(l16)
                Dim t26 As Point3d = PolarPoint(t25, 0, 2 * kfa * kf1)
                Dim l17 As Line = New Line(t25, t26)
                l17.SetDatabaseDefaults(db)
                l17.ColorIndex = 50
                btr.AppendEntity(l17)
                Dim t27 As Point3d = PolarPoint(t26, 1.57079633, 0.3 * kfa)
                Dim l18 As Line = New Line(t26, t27)
                l18.SetDatabaseDefaults(db)
                l18.ColorIndex = 50
                btr.AppendEntity(l18)
                Dim t28 As Point3d = PolarPoint(t27, 0, 0.4 * kfa * kf1)
                Dim l19 As Line = New Line(t27, t28)
                l19.SetDatabaseDefaults(db)
                l19.ColorIndex = 50
                btr.AppendEntity(l19)
                Dim l20 As Line = New Line(t23, t27)
                l20.SetDatabaseDefaults(db)
                l20.ColorIndex = 50
                btr.AppendEntity(l20)
                Dim l21 As Line = New Line(t21, t25)
                l21.SetDatabaseDefaults(db)
                l21.ColorIndex = 50
                btr.AppendEntity(l21)
                Dim l22 As Line = New Line(t24, t28)
                l22.SetDatabaseDefaults(db)
                l22.ColorIndex = 50
                btr.AppendEntity(l22)
                ' t29 and t300 are 0.7 * kfa in from t28 and t24. They serve only as end points
                ' for l10d and l10b.
                Dim t29 As Point3d = PolarPoint(t28, 4.71238898, 0.7 * kfa)
                Dim t300 As Point3d = PolarPoint(t24, 1.57079633, 0.7 * kfa)
                'Prva vertikala
                Dim t30 As Point3d = PolarPoint(tx1, 0, 3.8627 * kfm + (4.4 - kfb1) * kfa * kf1 + 0.4 * kfa)
                Dim t31 As Point3d = PolarPoint(t30, 4.71238898, 2.3 * kfa)
                ' t31 and t32 lie 2.3 * kfa on either side of t30, so l24 is 4.6 * kfa long:
                ' 15.8125 for DN 110.
                Dim t32 As Point3d = PolarPoint(t31, 1.57079633, 4.6 * kfa)

                Dim l24 As Line = New Line(t31, t32)
                l24.SetDatabaseDefaults(db)
                l24.ColorIndex = 50
                btr.AppendEntity(l24)
                Dim t33 As Point3d = PolarPoint(t31, 3.14159265, 0.4 * kfa * kf1)
                Dim l25 As Line = New Line(t31, t33)
                l25.SetDatabaseDefaults(db)
                l25.ColorIndex = 50
                btr.AppendEntity(l25)
                Dim t34 As Point3d = PolarPoint(t33, 1.57079633, 0.3 * kfa)
                Dim l26 As Line = New Line(t33, t34)
                l26.SetDatabaseDefaults(db)
                l26.ColorIndex = 50
                btr.AppendEntity(l26)
                Dim t35 As Point3d = PolarPoint(t34, 3.14159265, 2 * kfa * kf1)
                Dim l27 As Line = New Line(t34, t35)
                l27.SetDatabaseDefaults(db)
                l27.ColorIndex = 50
                btr.AppendEntity(l27)
                Dim t36 As Point3d = PolarPoint(t35, 2.35619449, 0.5657 * kfa)
                Dim l28 As Line = New Line(t35, t36)
                l28.SetDatabaseDefaults(db)
                l28.ColorIndex = 50
                btr.AppendEntity(l28)
                Dim t37 As Point3d = PolarPoint(t32, 3.14159265, 0.4 * kfa * kf1)
                Dim l29 As Line = New Line(t32, t37)
                l29.SetDatabaseDefaults(db)
                l29.ColorIndex = 50
                btr.AppendEntity(l29)
                Dim t38 As Point3d = PolarPoint(t37, 4.71238898, 0.3 * kfa)
                ' l30 runs from t37 to t33 and closes this socket's edge. t38 only starts the
                ' inner line l31.
                Dim l30 As Line = New Line(t37, t33)
                l30.SetDatabaseDefaults(db)
                l30.ColorIndex = 50
                btr.AppendEntity(l30)
                Dim t39 As Point3d = PolarPoint(t38, 3.14159265, 2 * kfa * kf1)
                Dim l31 As Line = New Line(t38, t39)
                l31.SetDatabaseDefaults(db)
                l31.ColorIndex = 50
                btr.AppendEntity(l31)
                Dim t40 As Point3d = PolarPoint(t39, 3.92699082, 0.5657 * kfa)
                Dim l32 As Line = New Line(t39, t40)
                l32.SetDatabaseDefaults(db)
                l32.ColorIndex = 50
                btr.AppendEntity(l32)
                Dim l32a As Line = New Line(t35, t39)
                l32a.SetDatabaseDefaults(db)
                l32a.ColorIndex = 50
                btr.AppendEntity(l32a)
                Dim l32b As Line = New Line(t36, t40)
                l32b.SetDatabaseDefaults(db)
                l32b.ColorIndex = 50
                btr.AppendEntity(l32b)
                ' These three default-colored lines join the two horizontal sockets to the
                ' vertical part: t300 to t5, t6 to t36, and t29 to t40.
                Dim l10b As Line = New Line(t300, t5)
                l10b.SetDatabaseDefaults(db)
                btr.AppendEntity(l10b)
                Dim l10c As Line = New Line(t6, t36)
                l10c.SetDatabaseDefaults(db)
                btr.AppendEntity(l10c)
                Dim l10d As Line = New Line(t29, t40)
                l10d.SetDatabaseDefaults(db)
                btr.AppendEntity(l10d)

                ' The lower part around t2 scales with kfmm. t41 and t42 lie 1.6 * kfmm on either
                ' side of t2, so they are 7.5 apart for DN 75. t43 and t44 then step 0.6627 * kfmm
                ' off them in opposite directions.
                Dim t41 As Point3d = PolarPoint(t2, 0, 1.6 * kfmm)
                Dim t42 As Point3d = PolarPoint(t2, 3.141592653, 1.6 * kfmm)
                Dim t43 As Point3d = PolarPoint(t41, 1.57079633, 0.6627 * kfmm)
                Dim t44 As Point3d = PolarPoint(t42, 4.71238898, 0.6627 * kfmm)
                Dim t45 As Point3d = PolarPoint(t44, 2.35619449, 2 * kfmm * kf2) 'točka na vertikali
                Dim l33 As Line = New Line(t44, t45)
                l33.SetDatabaseDefaults(db)
                btr.AppendEntity(l33)
                Dim t46 As Point3d = PolarPoint(t45, 0.78539816, 3.2 * kfmm)
                Dim l34 As Line = New Line(t43, t46)
                l34.SetDatabaseDefaults(db)
                btr.AppendEntity(l34)
                Dim t47 As Point3d = PolarPoint(t44, 4.71238898, 2 * kfmm * kf2)
                Dim l35 As Line = New Line(t44, t47)
                l35.SetDatabaseDefaults(db)
                btr.AppendEntity(l35)
                Dim t48 As Point3d = PolarPoint(t47, 0, 3.2 * kfmm)
                Dim l36 As Line = New Line(t43, t48)
                l36.SetDatabaseDefaults(db)
                btr.AppendEntity(l36)
                Dim t49 As Point3d = PolarPoint(t47, 3.92699082, 0.5657 * kfmm)
                Dim t50 As Point3d = PolarPoint(t49, 4.71238898, 2 * kfmm * kf2)
                Dim t51 As Point3d = PolarPoint(t50, 3.14159265, 0.3 * kfmm)
                Dim t52 As Point3d = PolarPoint(t51, 4.71238898, 0.4 * kfmm * kf2)
                Dim t53 As Point3d = PolarPoint(t48, 5.49778714, 0.5657 * kfmm)
                Dim t54 As Point3d = PolarPoint(t53, 4.71238898, 2 * kfmm * kf2)
                Dim t55 As Point3d = PolarPoint(t54, 0, 0.3 * kfmm)
                Dim t56 As Point3d = PolarPoint(t55, 4.71238898, 0.4 * kfmm * kf2)
                ' Lines l37 to l46 outline the lower socket in color 50, while l33 to l36 above
                ' keep the database default color.
                Dim l37 As Line = New Line(t47, t48)
                l37.SetDatabaseDefaults(db)
                l37.ColorIndex = 50
                btr.AppendEntity(l37)
                Dim l38 As Line = New Line(t47, t49)
                l38.SetDatabaseDefaults(db)
                l38.ColorIndex = 50
                btr.AppendEntity(l38)
                Dim l39 As Line = New Line(t48, t53)
                l39.SetDatabaseDefaults(db)
                l39.ColorIndex = 50
                btr.AppendEntity(l39)
                Dim l40 As Line = New Line(t49, t53)
                l40.SetDatabaseDefaults(db)
                l40.ColorIndex = 50
                btr.AppendEntity(l40)
                Dim l41 As Line = New Line(t49, t50)
                l41.SetDatabaseDefaults(db)
                l41.ColorIndex = 50
                btr.AppendEntity(l41)
                Dim l42 As Line = New Line(t53, t54)
                l42.SetDatabaseDefaults(db)
                l42.ColorIndex = 50
                btr.AppendEntity(l42)
                Dim l43 As Line = New Line(t51, t55)
                l43.SetDatabaseDefaults(db)
                l43.ColorIndex = 50
                btr.AppendEntity(l43)
                Dim l44 As Line = New Line(t51, t52)
                l44.SetDatabaseDefaults(db)
                l44.ColorIndex = 50
                btr.AppendEntity(l44)
                Dim l45 As Line = New Line(t55, t56)
                l45.SetDatabaseDefaults(db)
                l45.ColorIndex = 50
                btr.AppendEntity(l45)
                Dim l46 As Line = New Line(t52, t56)
                l46.SetDatabaseDefaults(db)
                l46.ColorIndex = 50
                btr.AppendEntity(l46)
                ' The definition is added to the table and registered with the transaction, so it
                ' persists only if the transaction is committed.
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)

                ' The id is read back by name, so the reference points at the definition just
                ' registered.
                Dim btrvredId As ObjectId = bt(btr.Name)
                Dim ed As Editor = doc.Editor
                Dim br As New BlockReference(ptGhost, btrvredId)
                ' identifikator is cleared before every drag, so only a value of 1 present when
                ' Drag returns leads to the commit.
                identifikator = 0
                br.Rotation = dbRot
                ' insertBlock wraps the rotated reference and is handed to Editor.Drag, so it acts
                ' as the jig for interactive placement.
                Dim br2 As New insertBlock(br)
                ed.Drag(br2)
                ' When identifikator is not 1, the Using block disposes the transaction
                ' uncommitted, which aborts it. The new definition is then discarded, and the next
                ' call builds it again.
                If identifikator = 1 Then
                    tr.Commit()
                    tr.Dispose()
                End If
            Else
                'Preberi vrednost iz tabele BlockTable
                Dim strBFullName As String = "ISSObe_REAL" & imeLejera & strBlockName
                ' The stored definition is used unchanged. The same drag-and-commit rule applies,
                ' but no geometry is created.
                Dim btrvredId As ObjectId = bt(strBFullName)
                Dim br As New BlockReference(ptGhost, btrvredId)
                identifikator = 0
                br.Rotation = dbRot
                Dim br2 As New insertBlock(br)
                doc.Editor.Drag(br2)
                If identifikator = 1 Then
                    tr.Commit()
                    tr.Dispose()
                End If
            End If

        End Using
        ' Both calls sit in the single-line If, so they run only after a confirmed placement, once
        ' the transaction has ended. They take the shared fields rotacija and strLejer. The elbow
        ' receives "DN " plus the smaller size, for example "DN 75", together with kfmm.
        If identifikator = 1 Then Elbow45forBrancheElbow("DN " & dns(1), kfmm, rotacija, strTocka, strLejer) : Branche45forBrancheElbow(strdn, decDNveci, decDNmanji, rotacija, strTocka, strLejer)

    End Sub


End Module
