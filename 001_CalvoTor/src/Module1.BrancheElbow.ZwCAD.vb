' Builds a block of line outlines from two size values (a larger and a smaller one) and places it
' in the active ZwCAD drawing. The outline is then extended by two further drawing calls. A fixed
' table of size pairs sets offset coefficients, and each size divided by 32 scales every segment
' of its own part of the outline. The block definition is named from a fixed prefix, the
' layer-name argument and the two parts of the size string. It is created only when that name is
' missing and is reused otherwise. A reference is dragged with an insertBlock jig. The block and
' reference are committed, and the two follow-up calls run, only when the module-level
' identifikator equals 1 after the drag. The geometry also reads the module-level kf1, kf2, kfb1,
' kfb2, udaljenost5 and udaljenost6, which this routine never assigns.
Imports System
Imports Newtonsoft.Json


Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Colors


Partial Public Module Module1

    ''' <summary>
    ''' decDNveci is expected to be the larger size and decDNmanji the smaller, as in every pair of
    ''' the table below. strTocka is used only in the follow-up calls after the drag.
    ''' </summary>
    Public Sub BrancheElbow(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        ' strdn must contain at least one "/", otherwise stDN1(1) throws IndexOutOfRangeException.
        ' For example, "110/75" gives strNaziv "11075" for the block name, and "DN 75" for the
        ' elbow call at the end.
        Dim stDN1 = strdn.Split("/")
        Dim strNaziv = stDN1(0) & stDN1(1)
        Dim ReznaCev1 As Double

        ' kf3 and kf4 are module-level and are reset so a previous call's values never carry over.
        ' A pair missing from the table below therefore keeps both at 0, and the block is still
        ' drawn, just with no kf3 shift.
        kf3 = 0
        kf4 = 0
        If decDNveci = 32 And decDNmanji = 32 Then
            kf4 = 9.0241
        End If

        If decDNveci = 50 And decDNmanji = 50 Then
            kf4 = 11.3171

        End If
        If decDNveci = 75 And decDNmanji = 75 Then
            kf4 = 16.0675

        End If
        If decDNveci = 110 And decDNmanji = 110 Then
            kf4 = 22.025

        End If
        If decDNveci = 125 And decDNmanji = 125 Then
            kf4 = 25.0284

        End If
        If decDNveci = 160 And decDNmanji = 160 Then
            kf4 = 32.0364

        End If
        If decDNveci = 200 And decDNmanji = 200 Then
            kf4 = 40.0455

        End If
        If decDNveci = 250 And decDNmanji = 250 Then
            kf4 = 50.0569

        End If
        ' Reducing pairs also set kf3, which later shifts tm21 to the right of tm1. Equal pairs
        ' leave kf3 at 0, so tm21 coincides with tm1. The blocks are separate Ifs rather than
        ' ElseIf, but no two of them share a pair, so at most one matches.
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
        ' Both factors use floating-point "/" and are relative to size 32. For 110/75, faktorV =
        ' 3.4375 and faktorM = 2.34375. A width of 3.2 × factor therefore equals size/10 drawing
        ' units: 11 for 110 and 7.5 for 75.
        Dim faktorV = decDNveci / 32
        Dim Razmera1 = decDNveci / decDNmanji
        Dim faktorM = decDNmanji / 32
        ' The vertical section and the follow-up elbow call are scaled by the smaller size's
        ' factor.
        ReznaCev1 = faktorM


        Dim fDokument As Document = Application.DocumentManager.MdiActiveDocument
        Dim fBaza As Database = fDokument.Database
        ' All geometry is built around the origin in block coordinates. The reference is also
        ' created at the origin, and it is the drag that positions it.
        Dim fTocka1 As Point3d = New Point3d(0, 0, 0)
        ' When this Using block is disposed without a commit, the transaction is aborted. That
        ' discards a newly created block definition as well, so a cancelled first placement means
        ' the definition is rebuilt on the next call.
        Using fTrans As Transaction = fBaza.TransactionManager.StartTransaction
            Dim bt = CType(fTrans.GetObject(fBaza.BlockTableId, OpenMode.ForRead), BlockTable)
            ' The name combines the layer argument and the size string, so each layer and size
            ' combination gets its own definition.
            If Not bt.Has("MELREMEXObe_REAL" & imeLejera & strNaziv) Then
                bt.UpgradeOpen()
                Dim btr As New BlockTableRecord
                btr.Name = "MELREMEXObe_REAL" & imeLejera & strNaziv
                ' The block is marked non-explodable, so its outline cannot be exploded into loose
                ' lines in the drawing.
                btr.Explodable = False
                bt.Add(btr)
                fTrans.AddNewlyCreatedDBObject(btr, True)

                udaljenost1 = 14.6194
                udaljenost2 = 14.6194
                ' tm1 and tm2 come from the module-level udaljenost5 and udaljenost6, not from the
                ' udaljenost1/udaljenost2 values set just above. Angle arguments throughout are
                ' multiples of π/4 written out in digits, e.g. 3.141592653 ≈ π, 4.71238898 ≈ 3π/2,
                ' 5.49778714 ≈ 7π/4.
                Dim tm1 As Point3d = PolarPoint(fTocka1, 3.141592653, udaljenost5)
                Dim tm2 As Point3d = PolarPoint(fTocka1, 4.71238898, udaljenost6)
                ' tm21 is the common reference for the side outline (tm3 onward) and for both end
                ' outlines (tm18 and tm32).
                Dim tm21 As Point3d = PolarPoint(tm1, 0, kf3)
                Dim tm3 As Point3d = PolarPoint(tm21, 4.71238898, 1.6 * faktorV)
                Dim tm4 As Point3d = PolarPoint(tm3, 0, 1.6 * faktorM)
                Dim tm5 As Point3d = PolarPoint(tm3, 3.14159265, 0.6627 * faktorM * kf2)
                ' tm5 lies 0.6627·faktorM·kf2 left of tm3, and tm6 lies 3.2·faktorM plus that same
                ' amount right of it. Their midpoint is therefore tm3 + 1.6·faktorM, which is
                ' exactly tm4. For size 75 the gap between tm5 and tm6 is 7.5 + 2 × 0.6627 ×
                ' 2.34375 × kf2.
                Dim tm6 As Point3d = PolarPoint(tm3, 0, 3.2 * faktorM + 0.6627 * faktorM * kf2)
                ' From tm4 the chain steps down-right at 7π/4 to tm7, then back at 5π/4 by
                ' 2.3·faktorM to tm8. From tm8 a 4.6·faktorM diagonal at π/4 gives tm9, so this
                ' side outline is drawn on a 45° axis.
                Dim tm7 As Point3d = PolarPoint(tm4, 5.49778714, (6.2409 - kfb2) * faktorM * kf2 + 0.4 * faktorM)
                Dim tm8 As Point3d = PolarPoint(tm7, 3.92699082, 2.3 * faktorM)
                Dim tm9 As Point3d = PolarPoint(tm8, 0.78539816, 4.6 * faktorM)
                Dim tm10 As Point3d = PolarPoint(tm8, 2.35619449, 0.4 * faktorM * kf2)
                Dim tm11 As Point3d = PolarPoint(tm10, 0.78539816, 0.3 * faktorM)
                Dim tm12 As Point3d = PolarPoint(tm11, 2.35619449, 2 * faktorM * kf2)
                Dim tm13 As Point3d = PolarPoint(tm12, 1.57079633, 0.5657 * faktorM)
                Dim tm14 As Point3d = PolarPoint(tm9, 2.35619449, 0.4 * faktorM * kf2)
                Dim tm15 As Point3d = PolarPoint(tm14, 3.92699082, 0.3 * faktorM)
                Dim tm16 As Point3d = PolarPoint(tm15, 2.35619449, 2 * faktorM * kf2)
                Dim tm17 As Point3d = PolarPoint(tm16, 3.14159265, 0.5657 * faktorM)
                Dim linija1 = New Line(tm8, tm9)
                linija1.SetDatabaseDefaults(fBaza)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                fTrans.AddNewlyCreatedDBObject(linija1, True)
                Dim linija2 = New Line(tm8, tm10)
                linija2.SetDatabaseDefaults(fBaza)
                linija2.ColorIndex = 50
                btr.AppendEntity(linija2)
                fTrans.AddNewlyCreatedDBObject(linija2, True)
                Dim linija3 = New Line(tm9, tm14)
                linija3.SetDatabaseDefaults(fBaza)
                linija3.ColorIndex = 50
                btr.AppendEntity(linija3)
                fTrans.AddNewlyCreatedDBObject(linija3, True)
                Dim linija4 = New Line(tm10, tm14)
                linija4.SetDatabaseDefaults(fBaza)
                linija4.ColorIndex = 50
                btr.AppendEntity(linija4)
                fTrans.AddNewlyCreatedDBObject(linija4, True)
                Dim linija5 = New Line(tm11, tm12)
                linija5.SetDatabaseDefaults(fBaza)
                linija5.ColorIndex = 50
                btr.AppendEntity(linija5)
                fTrans.AddNewlyCreatedDBObject(linija5, True)
                Dim linija6 = New Line(tm15, tm16)
                linija6.SetDatabaseDefaults(fBaza)
                linija6.ColorIndex = 50
                btr.AppendEntity(linija6)
                fTrans.AddNewlyCreatedDBObject(linija6, True)
                Dim linija7 = New Line(tm12, tm13)
                linija7.SetDatabaseDefaults(fBaza)
                linija7.ColorIndex = 50
                btr.AppendEntity(linija7)
                fTrans.AddNewlyCreatedDBObject(linija7, True)
                Dim linija8 = New Line(tm16, tm17)
                linija8.SetDatabaseDefaults(fBaza)
                linija8.ColorIndex = 50
                btr.AppendEntity(linija8)
                fTrans.AddNewlyCreatedDBObject(linija8, True)
                Dim linija9 = New Line(tm12, tm16)
                linija9.SetDatabaseDefaults(fBaza)
                linija9.ColorIndex = 50
                btr.AppendEntity(linija9)
                fTrans.AddNewlyCreatedDBObject(linija9, True)
                Dim linija10 = New Line(tm13, tm17)
                linija10.SetDatabaseDefaults(fBaza)
                linija10.ColorIndex = 50
                btr.AppendEntity(linija10)
                fTrans.AddNewlyCreatedDBObject(linija10, True)
                ' These two connectors, and the later ones without a ColorIndex, keep the database
                ' default color set by SetDatabaseDefaults instead of index 50.
                Dim linija11 = New Line(tm13, tm5)
                linija11.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija11)
                fTrans.AddNewlyCreatedDBObject(linija11, True)
                Dim linija12 = New Line(tm17, tm6)
                linija12.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija12)
                fTrans.AddNewlyCreatedDBObject(linija12, True)

                ' The left end sits left of tm21 by the tm5 offset plus (4.4 − kfb1)·faktorV·kf1 +
                ' 0.4·faktorV. It therefore moves outward as kfb1 falls or kf1 grows.
                Dim tm18 As Point3d = PolarPoint(tm21, 3.14159265, 0.6627 * faktorM * kf2 + (4.4 - kfb1) * faktorV * kf1 + 0.4 * faktorV)
                Dim tm19 As Point3d = PolarPoint(tm18, 4.71238898, 1.6 * faktorV)
                ' tm19 is 1.6·faktorV below tm18 and tm20 is 3.2·faktorV above tm19. The end face
                ' is centered on tm18's level and spans size/10, e.g. 11 units for size 110.
                Dim tm20 As Point3d = PolarPoint(tm19, 1.57079633, 3.2 * faktorV)
                Dim linija13 = New Line(tm19, tm20)
                linija13.SetDatabaseDefaults(fBaza)
                linija13.ColorIndex = 50
                btr.AppendEntity(linija13)
                fTrans.AddNewlyCreatedDBObject(linija13, True)
                Dim tm22 As Point3d = PolarPoint(tm19, 5.49778714, 0.5657 * faktorV)
                Dim linija14 = New Line(tm19, tm22)
                linija14.SetDatabaseDefaults(fBaza)
                linija14.ColorIndex = 50
                btr.AppendEntity(linija14)
                fTrans.AddNewlyCreatedDBObject(linija14, True)
                Dim tm23 As Point3d = PolarPoint(tm22, 0, 2 * faktorV * kf1)
                Dim linija15 = New Line(tm22, tm23)
                linija15.SetDatabaseDefaults(fBaza)
                linija15.ColorIndex = 50
                btr.AppendEntity(linija15)
                fTrans.AddNewlyCreatedDBObject(linija15, True)
                Dim tm24 As Point3d = PolarPoint(tm23, 4.71238898, 0.3 * faktorV)
                Dim linija16 = New Line(tm23, tm24)
                linija16.SetDatabaseDefaults(fBaza)
                linija16.ColorIndex = 50
                btr.AppendEntity(linija16)
                fTrans.AddNewlyCreatedDBObject(linija16, True)
                Dim tm25 As Point3d = PolarPoint(tm24, 0, 0.4 * faktorV * kf1)
                Dim linija17 = New Line(tm24, tm25)
                linija17.SetDatabaseDefaults(fBaza)
                linija17.ColorIndex = 50
                btr.AppendEntity(linija17)
                fTrans.AddNewlyCreatedDBObject(linija17, True)
                Dim tm26 As Point3d = PolarPoint(tm20, 0.78539816, 0.5657 * faktorV)
                Dim linija18 = New Line(tm20, tm26)
                linija18.SetDatabaseDefaults(fBaza)
                linija18.ColorIndex = 50
                btr.AppendEntity(linija18)
                fTrans.AddNewlyCreatedDBObject(linija18, True)
                Dim tm27 As Point3d = PolarPoint(tm26, 0, 2 * faktorV * kf1)
                Dim linija19 = New Line(tm26, tm27)
                linija19.SetDatabaseDefaults(fBaza)
                linija19.ColorIndex = 50
                btr.AppendEntity(linija19)
                fTrans.AddNewlyCreatedDBObject(linija19, True)
                Dim tm28 As Point3d = PolarPoint(tm27, 1.57079633, 0.3 * faktorV)
                Dim linija20 = New Line(tm27, tm28)
                linija20.SetDatabaseDefaults(fBaza)
                linija20.ColorIndex = 50
                btr.AppendEntity(linija20)
                fTrans.AddNewlyCreatedDBObject(linija20, True)
                Dim tm29 As Point3d = PolarPoint(tm28, 0, 0.4 * faktorV * kf1)
                Dim linija21 = New Line(tm28, tm29)
                linija21.SetDatabaseDefaults(fBaza)
                linija21.ColorIndex = 50
                btr.AppendEntity(linija21)
                fTrans.AddNewlyCreatedDBObject(linija21, True)
                Dim linija22 = New Line(tm24, tm28)
                linija22.SetDatabaseDefaults(fBaza)
                linija22.ColorIndex = 50
                btr.AppendEntity(linija22)
                fTrans.AddNewlyCreatedDBObject(linija22, True)
                Dim linija23 = New Line(tm22, tm26)
                linija23.SetDatabaseDefaults(fBaza)
                linija23.ColorIndex = 50
                btr.AppendEntity(linija23)
                fTrans.AddNewlyCreatedDBObject(linija23, True)
                Dim linija24 = New Line(tm25, tm29)
                linija24.SetDatabaseDefaults(fBaza)
                linija24.ColorIndex = 50
                btr.AppendEntity(linija24)
                fTrans.AddNewlyCreatedDBObject(linija24, True)
                ' tm30 and tm31 lie 0.7·faktorV inside the outer corners tm29 and tm25. They
                ' anchor connectors 36 and 38 to the inner side of the end face.
                Dim tm30 As Point3d = PolarPoint(tm29, 4.71238898, 0.7 * faktorV)
                Dim tm31 As Point3d = PolarPoint(tm25, 1.57079633, 0.7 * faktorV)
                ' The distance 3.8627·faktorM equals 3.2 + 0.6627 of faktorM without kf2. The
                ' right end therefore mirrors the left end about tm4 only when kf2 is 1.
                Dim tm32 As Point3d = PolarPoint(tm21, 0, 3.8627 * faktorM + (4.4 - kfb1) * faktorV * kf1 + 0.4 * faktorV)
                Dim tm33 As Point3d = PolarPoint(tm32, 4.71238898, 2.3 * faktorV)
                ' The right end face spans 4.6·faktorV, centered 2.3·faktorV above and below tm32.
                ' That is wider than the left face's 3.2·faktorV, e.g. 15.8125 against 11 for size
                ' 110.
                Dim tm34 As Point3d = PolarPoint(tm33, 1.57079633, 4.6 * faktorV)
                Dim linija25 = New Line(tm33, tm34)
                linija25.SetDatabaseDefaults(fBaza)
                linija25.ColorIndex = 50
                btr.AppendEntity(linija25)
                fTrans.AddNewlyCreatedDBObject(linija25, True)
                Dim tm35 As Point3d = PolarPoint(tm33, 3.14159265, 0.4 * faktorV * kf1)
                Dim linija26 = New Line(tm33, tm35)
                linija26.SetDatabaseDefaults(fBaza)
                linija26.ColorIndex = 50
                btr.AppendEntity(linija26)
                fTrans.AddNewlyCreatedDBObject(linija26, True)
                Dim tm36 As Point3d = PolarPoint(tm35, 1.57079633, 0.3 * faktorV)
                Dim linija27 = New Line(tm35, tm36)
                linija27.SetDatabaseDefaults(fBaza)
                linija27.ColorIndex = 50
                btr.AppendEntity(linija27)
                fTrans.AddNewlyCreatedDBObject(linija27, True)
                Dim tm37 As Point3d = PolarPoint(tm36, 3.14159265, 2 * faktorV * kf1)
                Dim linija28 = New Line(tm36, tm37)
                linija28.SetDatabaseDefaults(fBaza)
                linija28.ColorIndex = 50
                btr.AppendEntity(linija28)
                fTrans.AddNewlyCreatedDBObject(linija28, True)
                Dim tm38 As Point3d = PolarPoint(tm37, 2.35619449, 0.5657 * faktorV)
                Dim linija29 = New Line(tm37, tm38)
                linija29.SetDatabaseDefaults(fBaza)
                linija29.ColorIndex = 50
                btr.AppendEntity(linija29)
                fTrans.AddNewlyCreatedDBObject(linija29, True)
                Dim tm39 As Point3d = PolarPoint(tm34, 3.14159265, 0.4 * faktorV * kf1)
                Dim linija30 = New Line(tm34, tm39)
                linija30.SetDatabaseDefaults(fBaza)
                linija30.ColorIndex = 50
                btr.AppendEntity(linija30)
                fTrans.AddNewlyCreatedDBObject(linija30, True)
                Dim tm40 As Point3d = PolarPoint(tm39, 4.71238898, 0.3 * faktorV)
                Dim linija31 = New Line(tm39, tm35)
                linija31.SetDatabaseDefaults(fBaza)
                linija31.ColorIndex = 50
                btr.AppendEntity(linija31)
                fTrans.AddNewlyCreatedDBObject(linija31, True)
                Dim tm41 As Point3d = PolarPoint(tm40, 3.14159265, 2 * faktorV * kf1)
                Dim linija32 = New Line(tm40, tm41)
                linija32.SetDatabaseDefaults(fBaza)
                linija32.ColorIndex = 50
                btr.AppendEntity(linija32)
                fTrans.AddNewlyCreatedDBObject(linija32, True)
                Dim tm42 As Point3d = PolarPoint(tm41, 3.92699082, 0.5657 * faktorV)
                Dim linija33 = New Line(tm41, tm42)
                linija33.SetDatabaseDefaults(fBaza)
                linija33.ColorIndex = 50
                btr.AppendEntity(linija33)
                fTrans.AddNewlyCreatedDBObject(linija33, True)
                Dim linija34 = New Line(tm37, tm41)
                linija34.SetDatabaseDefaults(fBaza)
                linija34.ColorIndex = 50
                btr.AppendEntity(linija34)
                fTrans.AddNewlyCreatedDBObject(linija34, True)
                Dim linija35 = New Line(tm38, tm42)
                linija35.SetDatabaseDefaults(fBaza)
                linija35.ColorIndex = 50
                btr.AppendEntity(linija35)
                fTrans.AddNewlyCreatedDBObject(linija35, True)
                ' Connectors 36–38 join the side outline's tm5/tm6 to the two end outlines, in the
                ' default color.
                Dim linija36 = New Line(tm31, tm5)
                linija36.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija36)
                fTrans.AddNewlyCreatedDBObject(linija36, True)
                Dim linija37 = New Line(tm6, tm38)
                linija37.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija37)
                fTrans.AddNewlyCreatedDBObject(linija37, True)
                Dim linija38 = New Line(tm30, tm42)
                linija38.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija38)
                fTrans.AddNewlyCreatedDBObject(linija38, True)


                'Вертикална саботажа
                Dim vertT1 As Point3d = PolarPoint(tm2, 0, 1.6 * ReznaCev1)
                ' This section is centered on tm2 and scaled by ReznaCev1, so its width between
                ' vertT1 and vertT2 is 3.2·faktorM, i.e. the smaller size/10.
                Dim vertT2 As Point3d = PolarPoint(tm2, 3.141592653, 1.6 * ReznaCev1)
                Dim vertT3 As Point3d = PolarPoint(vertT1, 1.57079633, 0.6627 * ReznaCev1)
                Dim vertT4 As Point3d = PolarPoint(vertT2, 4.71238898, 0.6627 * ReznaCev1)
                Dim vertT5 As Point3d = PolarPoint(vertT4, 2.35619449, 2 * ReznaCev1 * kf2)
                Dim linija39 = New Line(vertT4, vertT5)
                linija39.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija39)
                fTrans.AddNewlyCreatedDBObject(linija39, True)
                Dim vertT6 As Point3d = PolarPoint(vertT5, 0.78539816, 3.2 * ReznaCev1)
                Dim linija40 = New Line(vertT3, vertT6)
                linija40.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija40)
                fTrans.AddNewlyCreatedDBObject(linija40, True)
                ' vertT7 and vertT8 form a horizontal edge 3.2·ReznaCev1 long, 2·ReznaCev1·kf2
                ' below vertT4. The colored outline below hangs from this edge.
                Dim vertT7 As Point3d = PolarPoint(vertT4, 4.71238898, 2 * ReznaCev1 * kf2)
                Dim linija41 = New Line(vertT4, vertT7)
                linija41.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija41)
                fTrans.AddNewlyCreatedDBObject(linija41, True)
                Dim vertT8 As Point3d = PolarPoint(vertT7, 0, 3.2 * ReznaCev1)
                Dim linija42 = New Line(vertT3, vertT8)
                linija42.SetDatabaseDefaults(fBaza)
                btr.AppendEntity(linija42)
                fTrans.AddNewlyCreatedDBObject(linija42, True)
                Dim vertT9 As Point3d = PolarPoint(vertT7, 3.92699082, 0.5657 * ReznaCev1)
                Dim vertT10 As Point3d = PolarPoint(vertT9, 4.71238898, 2 * ReznaCev1 * kf2)
                Dim vertT11 As Point3d = PolarPoint(vertT10, 3.14159265, 0.3 * ReznaCev1)
                Dim vertT12 As Point3d = PolarPoint(vertT11, 4.71238898, 0.4 * ReznaCev1 * kf2)
                Dim vertT13 As Point3d = PolarPoint(vertT8, 5.49778714, 0.5657 * ReznaCev1)
                Dim vertT14 As Point3d = PolarPoint(vertT13, 4.71238898, 2 * ReznaCev1 * kf2)
                Dim vertT15 As Point3d = PolarPoint(vertT14, 0, 0.3 * ReznaCev1)
                Dim vertT16 As Point3d = PolarPoint(vertT15, 4.71238898, 0.4 * ReznaCev1 * kf2)
                Dim linija43 = New Line(vertT7, vertT8)
                linija43.SetDatabaseDefaults(fBaza)
                linija43.ColorIndex = 50
                btr.AppendEntity(linija43)
                fTrans.AddNewlyCreatedDBObject(linija43, True)
                Dim linija44 = New Line(vertT7, vertT9)
                linija44.SetDatabaseDefaults(fBaza)
                linija44.ColorIndex = 50
                btr.AppendEntity(linija44)
                fTrans.AddNewlyCreatedDBObject(linija44, True)
                Dim linija45 = New Line(vertT8, vertT13)
                linija45.SetDatabaseDefaults(fBaza)
                linija45.ColorIndex = 50
                btr.AppendEntity(linija45)
                fTrans.AddNewlyCreatedDBObject(linija45, True)
                Dim linija46 = New Line(vertT9, vertT13)
                linija46.SetDatabaseDefaults(fBaza)
                linija46.ColorIndex = 50
                btr.AppendEntity(linija46)
                fTrans.AddNewlyCreatedDBObject(linija46, True)
                Dim linija47 = New Line(vertT9, vertT10)
                linija47.SetDatabaseDefaults(fBaza)
                linija47.ColorIndex = 50
                btr.AppendEntity(linija47)
                fTrans.AddNewlyCreatedDBObject(linija47, True)
                Dim linija48 = New Line(vertT13, vertT14)
                linija48.SetDatabaseDefaults(fBaza)
                linija48.ColorIndex = 50
                btr.AppendEntity(linija48)
                fTrans.AddNewlyCreatedDBObject(linija48, True)
                Dim linija49 = New Line(vertT11, vertT15)
                linija49.SetDatabaseDefaults(fBaza)
                linija49.ColorIndex = 50
                btr.AppendEntity(linija49)
                fTrans.AddNewlyCreatedDBObject(linija49, True)
                Dim linija50 = New Line(vertT11, vertT12)
                linija50.SetDatabaseDefaults(fBaza)
                linija50.ColorIndex = 50
                btr.AppendEntity(linija50)
                fTrans.AddNewlyCreatedDBObject(linija50, True)
                Dim linija51 = New Line(vertT15, vertT16)
                linija51.SetDatabaseDefaults(fBaza)
                linija51.ColorIndex = 50
                btr.AppendEntity(linija51)
                fTrans.AddNewlyCreatedDBObject(linija51, True)
                Dim linija52 = New Line(vertT12, vertT16)
                linija52.SetDatabaseDefaults(fBaza)
                linija52.ColorIndex = 50
                btr.AppendEntity(linija52)
                fTrans.AddNewlyCreatedDBObject(linija52, True)

                ' bt(name) returns the ObjectId of the record just added, so the reference points
                ' at this new definition.
                Dim id As ObjectId = bt(btr.Name)
                Dim ed As Editor = fDokument.Editor
                Dim br As BlockReference = New BlockReference(fTocka1, id)
                ' identifikator is module-level and is cleared before the drag. A value of 1 read
                ' afterwards is the only condition for committing the transaction.
                identifikator = 0
                br.Rotation = dbRot
                Dim insert As insertBlock = New insertBlock(br)
                ed.Drag(insert)
                ' Without the commit, the definition, its lines and the reference are all dropped
                ' when the transaction is disposed.
                If identifikator = 1 Then
                    fTrans.Commit()
                End If
            Else
                ' An existing definition is reused as it stands, so geometry changes made above
                ' affect only names not yet in the drawing.
                Dim tBlock As String = "MELREMEXObe_REAL" & imeLejera & strNaziv
                Dim id As ObjectId = bt(tBlock)
                Dim br As BlockReference = New BlockReference(fTocka1, id)
                identifikator = 0
                br.Rotation = dbRot


                Dim insert As insertBlock = New insertBlock(br)

                fDokument.Editor.Drag(insert)
                ' Here the commit only keeps what the drag produced, because the definition
                ' already exists.
                If identifikator = 1 Then
                    fTrans.Commit()
                End If
            End If
        End Using
        ' identifikator is read after the transaction has ended, so the follow-up drawing runs
        ' only after a committed placement.
        If identifikator = 1 Then
            ' Both calls take the module-level rotacija and strLejer rather than this routine's
            ' dbRot and imeLejera arguments. The elbow receives the size text after "/" and the
            ' smaller size's factor.
            Elbow45forBrancheElbow("DN " & stDN1(1), ReznaCev1, rotacija, strTocka, strLejer)
            Branche45forBrancheElbow(strdn, decDNveci, decDNmanji, rotacija, strTocka, strLejer)
        End If
    End Sub
End Module
