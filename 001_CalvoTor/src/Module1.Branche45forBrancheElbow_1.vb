' Draws a 45-degree branch fitting as an AutoCAD block and inserts one reference to it into model
' space of the active drawing. The size pair selects two offsets from a fixed table. The two
' diameters become scale factors relative to size 32, and together with the shared values kf1,
' kf2, kfb1 and kfb2 these scale factors place the lines of the outline. The block definition is
' built only when no block of the same name exists; otherwise the stored definition is reused. In
' both cases a reference is placed near centralna_tocka, rotated by dbRot, and given sixteen XData
' strings: computed measurements, a material-specific size label and descriptive fields.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' strdn is the size pair as text in the form "larger/smaller". decDNveci and decDNmanji are
    ''' the same two sizes as numbers. dbRot is the reference rotation in radians, and imeLejera
    ''' becomes part of the block name.
    ''' </summary>
    Public Sub Branche45forBrancheElbow_1(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        ' Everything is created in the database of the document that is active when the method is
        ' called.
        Dim bazaPodataka As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' strdn must contain a "/" with text on its right, or indexing strArr1(1) throws. For
        ' "110/75" the suffix becomes "11075", and any third part is ignored.
        Dim strArr1() As String = strdn.Split("/")
        Dim strBlokNaziv As String = ""
        strBlokNaziv = strArr1(0) + strArr1(1)

        ' kf3 and kf4 are shared and are reset first. A size pair missing from the table below
        ' then leaves both at 0 instead of keeping values from an earlier call. Both are passed on
        ' to the measurement calculation.
        kf3 = 0
        kf4 = 0

        ' Equal-size pairs set only kf4, so kf3 stays 0. Each check is independent, and at most
        ' one can match a given pair.
        If decDNveci = 32 And decDNmanji = 32 Then
            kf4 = 9.0241 'L4
        End If

        If decDNveci = 50 And decDNmanji = 50 Then
            kf4 = 11.3171 'L4
        End If

        If decDNveci = 75 And decDNmanji = 75 Then
            kf4 = 16.0675 'L4
        End If

        If decDNveci = 110 And decDNmanji = 110 Then
            kf4 = 22.025 'L4
        End If

        If decDNveci = 125 And decDNmanji = 125 Then
            kf4 = 25.0284 'L4
        End If

        If decDNveci = 160 And decDNmanji = 160 Then
            kf4 = 32.0364 'L4
        End If

        If decDNveci = 200 And decDNmanji = 200 Then
            kf4 = 40.0455 'L4 
        End If

        If decDNveci = 250 And decDNmanji = 250 Then
            kf4 = 50.0569 'L4
        End If


        ' Reducing pairs set both values; for example, 110 with 75 gives kf4 = 17.6049 and kf3 =
        ' 1.75. The pair is read from decDNveci and decDNmanji, not from strdn, so the caller must
        ' keep the text and the numbers consistent.
        If decDNveci = 50 And decDNmanji = 32 Then
            kf4 = 10.2969 'L4
            kf3 = 0.9
        End If

        If decDNveci = 75 And decDNmanji = 50 Then
            kf4 = 13.0848 'L4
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

        Dim pom1 As Double = 0
        Dim pom2 As Double = 0

        ' The "/" operator gives floating division, so sizes are not truncated. Size 110 gives
        ' pom1 = 3.4375, the scale of the larger diameter relative to size 32.
        pom1 = decDNveci / 32.0
        pom2 = decDNveci / decDNmanji
        'MEstavi tacku
        Dim nulta_tocka = New Point3d(0, 0, 0)
        ' The insertion point lies at distance udaljenost5 from centralna_tocka, in the direction
        ' opposite to rotacija because pi is added to the angle. nulta_tocka above is the local
        ' origin of the block geometry.
        Dim dTacka As Point3d = PolarPoint(centralna_tocka, rotacija + 3.14159265, udaljenost5)

        Dim mjenja3 As Double = 0
        ' This is the scale of the smaller diameter; 75 gives mjenja3 = 2.34375, which sizes the
        ' branch part of the outline.
        mjenja3 = decDNmanji / 32.0

        ' All reads and writes go through this one transaction, and nothing reaches the drawing
        ' until Commit.
        Using t As Transaction = bazaPodataka.TransactionManager.StartTransaction

            Dim bt As BlockTable = t.GetObject(bazaPodataka.BlockTableId, OpenMode.ForRead)
            ' The name joins a fixed prefix, imeLejera and the size suffix, so each combination of
            ' imeLejera and size pair gets its own definition.
            Dim nazivNovogBloka As String = "MELREMEXOb451_REAL" + imeLejera + strBlokNaziv

            ' Geometry is built only the first time this name is seen. Later calls with the same
            ' name reuse the stored lines even if kf1, kf2, kfb1 or kfb2 have changed, while the
            ' XData is still recomputed from the current values.
            If bt.Has(nazivNovogBloka) = False Then

                ' The table was opened for read, so it has to be upgraded to write before bt.Add
                ' further down.
                bt.UpgradeOpen()
                Dim btrBlok As New BlockTableRecord
                btrBlok.Name = "MELREMEXOb451_REAL" + imeLejera + strBlokNaziv

                ' In the local frame, ptTacka1 sits kf3 along +X from the origin (0 for equal
                ' sizes). ptTacka2 is 1.6*pom1 above it, which is 5.5 for size 110.
                Dim ptTacka1 As Point3d = PolarPoint(nulta_tocka, 0, kf3) 'Tacka
                Dim ptTacka2 As Point3d = PolarPoint(ptTacka1, 1.57079633, 1.6 * pom1) 'DO
                ' Angles are in radians: 0 is +X, 1.5708 is 90 degrees and 3.1416 is 180.
                ' ptTacka_4 and ptTacka_5 lie on the horizontal through ptTacka2, one on each
                ' side, and the two uncoloured connecting lines end there.
                Dim ptTacka3 As Point3d = PolarPoint(ptTacka2, 0, 1.6 * mjenja3) 'Tacka1
                Dim ptTacka_4 As Point3d = PolarPoint(ptTacka2, 3.14159265, 0.6627 * mjenja3 * kf2)
                Dim ptTacka_5 As Point3d = PolarPoint(ptTacka2, 0, 3.2 * mjenja3 + 0.6627 * mjenja3 * kf2)

                ' The branch axis leaves ptTacka3 at 45 degrees (0.7854 rad). Its length grows
                ' with kf2 and shrinks as kfb2 grows.
                Dim ptTacka_6 As Point3d = PolarPoint(ptTacka3, 0.785398164, (6.2409 - kfb2) * mjenja3 * kf2 + 0.4 * mjenja3)
                ' ptTacka_7 (at 315 degrees) and ptTacka_8 (at 135 degrees from _7, twice the
                ' distance) lie on a line across the axis, 2.3*mjenja3 to either side of
                ' ptTacka_6. Together they form the branch end face.
                Dim ptTacka_7 As Point3d = PolarPoint(ptTacka_6, 5.49778714, 2.3 * mjenja3)
                Dim ptTacka_8 As Point3d = PolarPoint(ptTacka_7, 2.35619449, 4.6 * mjenja3)

                ' From the corner at ptTacka_7, the outline steps back along the axis at 225
                ' degrees and offsets 0.3*mjenja3 to the side. It then runs 2*mjenja3*kf2 further
                ' back and ends with a horizontal step to ptTacka_12.
                Dim ptTacka_9 As Point3d = PolarPoint(ptTacka_7, 3.92699082, 0.4 * mjenja3 * kf2)
                Dim ptTacka_10 As Point3d = PolarPoint(ptTacka_9, 2.35619449, 0.3 * mjenja3)
                Dim ptTacka_11 As Point3d = PolarPoint(ptTacka_10, 3.92699082, 2 * mjenja3 * kf2)
                Dim ptTacka_12 As Point3d = PolarPoint(ptTacka_11, 3.14159265, 0.5657 * mjenja3)

                ' The other side repeats these steps from ptTacka_8 with the side offset reversed.
                ' It ends with a step straight down (270 degrees) to ptTacka_16.
                Dim ptTacka_13 As Point3d = PolarPoint(ptTacka_8, 3.92699082, 0.4 * mjenja3 * kf2)
                Dim ptTacka_14 As Point3d = PolarPoint(ptTacka_13, 5.49778714, 0.3 * mjenja3)
                Dim ptTacka_15 As Point3d = PolarPoint(ptTacka_14, 3.92699082, 2 * mjenja3 * kf2)
                Dim ptTacka_16 As Point3d = PolarPoint(ptTacka_15, 4.71238898, 0.5657 * mjenja3)


                ' MS_line is reused as a variable only: each New Line is a separate entity, and
                ' AppendEntity adds it to the block record being built. SetDatabaseDefaults gives
                ' each line the drawing's current layer, linetype and other defaults, and colour
                ' index 50 then overrides the colour.
                Dim MS_line As Line
                MS_line = New Line(ptTacka_7, ptTacka_8)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_7, ptTacka_9)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_8, ptTacka_13)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_9, ptTacka_13)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_10, ptTacka_11)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_14, ptTacka_15)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_11, ptTacka_12)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_15, ptTacka_16)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_11, ptTacka_15)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_12, ptTacka_16)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                ' The two lines joining the branch to the main run set no ColorIndex, so they keep
                ' the colour from SetDatabaseDefaults.
                MS_line = New Line(ptTacka_12, ptTacka_5) 'D
                MS_line.SetDatabaseDefaults(bazaPodataka)
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_16, ptTacka_4) 'D0
                MS_line.SetDatabaseDefaults(bazaPodataka)
                btrBlok.AppendEntity(MS_line)

                'dio lijevo tarup
                Dim ptTacka_17 As Point3d = PolarPoint(ptTacka1, 3.14159265, 0.6627 * mjenja3 * kf2 + (4.4 - kfb1) * pom1 * kf1 + 0.4 * pom1)
                ' ptTacka_17 lies left of ptTacka1 by the branch width term plus a length that
                ' grows with kf1 and shrinks with kfb1. ptTacka_18 and ptTacka_19 sit 1.6*pom1
                ' below and above it, giving a left end face 3.2*pom1 tall, which is 11 for size
                ' 110.
                Dim ptTacka_18 As Point3d = PolarPoint(ptTacka_17, 4.71238898, 1.6 * pom1)
                Dim ptTacka_19 As Point3d = PolarPoint(ptTacka_18, 1.57079633, 3.2 * pom1)

                MS_line = New Line(ptTacka_18, ptTacka_19)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                ' From the bottom corner the outline steps inward at 315 degrees and runs
                ' 2*pom1*kf1 to the right. It then steps down 0.3*pom1 and runs a further
                ' 0.4*pom1*kf1. Lengths along the pipe scale with kf1, while offsets across it
                ' scale only with pom1.
                Dim ptTacka_20 As Point3d = PolarPoint(ptTacka_18, 5.49778714, 0.5657 * pom1)

                MS_line = New Line(ptTacka_18, ptTacka_20)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_21 As Point3d = PolarPoint(ptTacka_20, 0, 2 * pom1 * kf1)

                MS_line = New Line(ptTacka_20, ptTacka_21)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_22 As Point3d = PolarPoint(ptTacka_21, 4.71238898, 0.3 * pom1)

                MS_line = New Line(ptTacka_21, ptTacka_22)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_23 As Point3d = PolarPoint(ptTacka_22, 0, 0.4 * pom1 * kf1)

                MS_line = New Line(ptTacka_22, ptTacka_23)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                ' The top edge mirrors the bottom edge: the first step is at 45 degrees instead of
                ' 315, and the 0.3*pom1 step goes up.
                Dim ptTacka_24 As Point3d = PolarPoint(ptTacka_19, 0.78539816, 0.5657 * pom1)

                MS_line = New Line(ptTacka_19, ptTacka_24)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_25 As Point3d = PolarPoint(ptTacka_24, 0, 2 * pom1 * kf1)

                MS_line = New Line(ptTacka_24, ptTacka_25)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_26 As Point3d = PolarPoint(ptTacka_25, 1.57079633, 0.3 * pom1)

                MS_line = New Line(ptTacka_25, ptTacka_26)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_27 As Point3d = PolarPoint(ptTacka_26, 0, 0.4 * pom1 * kf1)

                MS_line = New Line(ptTacka_26, ptTacka_27)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                ' These vertical lines join the top and bottom edges, closing the left end into
                ' bands.
                MS_line = New Line(ptTacka_22, ptTacka_26)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_20, ptTacka_24)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_23, ptTacka_27)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                ' ptTacka_30 and ptTacka_31 lie 0.7*pom1 inside the outer top and bottom corners
                ' of the left end. They anchor two of the uncoloured connecting lines drawn last.
                Dim ptTacka_30 As Point3d = PolarPoint(ptTacka_27, 4.71238898, 0.7 * pom1)
                Dim ptTacka_31 As Point3d = PolarPoint(ptTacka_23, 1.57079633, 0.7 * pom1)
                'dio desno tarup
                Dim ptTacka_32 As Point3d = PolarPoint(ptTacka1, 0, (3.2 + 0.6627) * mjenja3 + (4.4 - kfb1) * pom1 * kf1 + 0.4 * pom1)
                ' The right end face is 4.6*pom1 tall, taller than the left one, and centred on
                ' ptTacka_32. That point lies right of ptTacka1 by the branch width plus the same
                ' kf1/kfb1 length used on the left.
                Dim ptTacka_33 As Point3d = PolarPoint(ptTacka_32, 4.71238898, 2.3 * pom1)
                Dim ptTacka_34 As Point3d = PolarPoint(ptTacka_33, 1.57079633, 4.6 * pom1)

                MS_line = New Line(ptTacka_33, ptTacka_34)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                ' The right end repeats the left pattern toward -X: 0.4*pom1*kf1 along, 0.3*pom1
                ' inward, then 2*pom1*kf1 along. It finishes with a 135-degree step at the bottom
                ' (ptTacka_38) and a 225-degree step at the top (ptTacka_42).
                Dim ptTacka_35 As Point3d = PolarPoint(ptTacka_33, 3.14159265, 0.4 * pom1 * kf1)

                MS_line = New Line(ptTacka_33, ptTacka_35)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_36 As Point3d = PolarPoint(ptTacka_35, 1.57079633, 0.3 * pom1)

                MS_line = New Line(ptTacka_35, ptTacka_36)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_37 As Point3d = PolarPoint(ptTacka_36, 3.14159265, 2 * pom1 * kf1)

                MS_line = New Line(ptTacka_36, ptTacka_37)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_38 As Point3d = PolarPoint(ptTacka_37, 2.35619449, 0.5657 * pom1)

                MS_line = New Line(ptTacka_37, ptTacka_38)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_39 As Point3d = PolarPoint(ptTacka_34, 3.14159265, 0.4 * pom1 * kf1)

                MS_line = New Line(ptTacka_34, ptTacka_39)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_40 As Point3d = PolarPoint(ptTacka_39, 4.71238898, 0.3 * pom1)

                MS_line = New Line(ptTacka_39, ptTacka_35)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_41 As Point3d = PolarPoint(ptTacka_40, 3.14159265, 2 * pom1 * kf1)

                MS_line = New Line(ptTacka_40, ptTacka_41)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                Dim ptTacka_42 As Point3d = PolarPoint(ptTacka_41, 3.92699082, 0.5657 * pom1)

                MS_line = New Line(ptTacka_41, ptTacka_42)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_37, ptTacka_41)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_38, ptTacka_42)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                MS_line.ColorIndex = 50 'zuti
                btrBlok.AppendEntity(MS_line)

                ' These last uncoloured lines join the parts into one outline: the right end to
                ' the branch at ptTacka_5, ptTacka_4 to the left end at ptTacka_30, and the bottom
                ' run from ptTacka_31 to ptTacka_38.
                MS_line = New Line(ptTacka_42, ptTacka_5)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_4, ptTacka_30)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                btrBlok.AppendEntity(MS_line)

                MS_line = New Line(ptTacka_31, ptTacka_38)
                MS_line.SetDatabaseDefaults(bazaPodataka)
                btrBlok.AppendEntity(MS_line)

                ' With Explodable set to False, inserted references cannot be exploded into loose
                ' lines. The record is first added to the block table and then registered with the
                ' transaction, so a commit keeps it and an abort discards it.
                btrBlok.Explodable = False
                bt.Add(btrBlok)
                t.AddNewlyCreatedDBObject(btrBlok, True)

                Dim btrId As ObjectId = bt.Item(btrBlok.Name)
                ' The reference starts at dTacka. Its Z is set to 0 further down, so only the X
                ' and Y of dTacka matter.
                Dim br As New BlockReference(dTacka, btrId)

                ' Register the Block Size(ne treba) and Description Dynamic Properties.                     
                Dim rat As RegAppTable = t.GetObject(bazaPodataka.RegAppTableId, OpenMode.ForRead)
                ' Group code 1001 in XData must name an application registered in the RegAppTable,
                ' or setting XData fails. This registers ISSObjekt when it is missing.
                If rat.Has("ISSObjekt") = False Then
                    rat.UpgradeOpen()
                    Dim ratr As New RegAppTableRecord
                    ratr.Name = "ISSObjekt"
                    rat.Add(ratr)
                    t.AddNewlyCreatedDBObject(ratr, True)
                End If

                ' The size label defaults to strdn. For the materials "SML" and "As", listed pairs
                ' get a different label; for example, "110/75" becomes "100/80" for SML and
                ' "100/70" for As. Matching is on exact text, so any other spacing, pair or
                ' material keeps strdn unchanged.
                Dim strDN2 As String = strdn

                If strdn = "75/75" And Mat_kan = "SML" Then
                    strDN2 = "80/80"
                End If

                If strdn = "110/110" And Mat_kan = "SML" Then
                    strDN2 = "100/100"
                End If

                If strdn = "160/160" And Mat_kan = "SML" Then
                    strDN2 = "150/150"
                End If

                If strdn = "75/50" And Mat_kan = "SML" Then
                    strDN2 = "80/50"
                End If

                If strdn = "110/50" And Mat_kan = "SML" Then
                    strDN2 = "100/50"
                End If

                If strdn = "110/75" And Mat_kan = "SML" Then
                    strDN2 = "100/80"
                End If

                If strdn = "125/75" And Mat_kan = "SML" Then
                    strDN2 = "125/80"
                End If

                If strdn = "125/110" And Mat_kan = "SML" Then
                    strDN2 = "125/100"
                End If

                If strdn = "160/110" And Mat_kan = "SML" Then
                    strDN2 = "150/100"
                End If

                If strdn = "160/125" And Mat_kan = "SML" Then
                    strDN2 = "150/125"
                End If

                If strdn = "200/160" And Mat_kan = "SML" Then
                    strDN2 = "200/150"
                End If

                If strdn = "50/50" And Mat_kan = "As" Then
                    strDN2 = "56/56"
                End If

                If strdn = "75/75" And Mat_kan = "As" Then
                    strDN2 = "70/70"
                End If

                If strdn = "110/110" And Mat_kan = "As" Then
                    strDN2 = "100/100"
                End If

                If strdn = "160/160" And Mat_kan = "As" Then
                    strDN2 = "150/150"
                End If

                If strdn = "50/32" And Mat_kan = "As" Then
                    strDN2 = "56/32"
                End If

                If strdn = "75/50" And Mat_kan = "As" Then
                    strDN2 = "70/56"
                End If

                If strdn = "110/50" And Mat_kan = "As" Then
                    strDN2 = "100/56"
                End If

                If strdn = "110/75" And Mat_kan = "As" Then
                    strDN2 = "100/70"
                End If

                If strdn = "125/75" And Mat_kan = "As" Then
                    strDN2 = "125/70"
                End If

                If strdn = "125/110" And Mat_kan = "As" Then
                    strDN2 = "125/100"
                End If

                If strdn = "160/110" And Mat_kan = "As" Then
                    strDN2 = "150/100"
                End If

                If strdn = "160/125" And Mat_kan = "As" Then
                    strDN2 = "150/125"
                End If

                If strdn = "200/160" And Mat_kan = "As" Then
                    strDN2 = "200/150"
                End If

                ' The returned string must hold at least seven "/"-separated parts, or the
                ' indexing below throws.
                Dim strMjere = ISSdllv17.racunanje_REVbranche45_S(mjenja3, kf2, pom1, kf1, kf3, kf4, kfb1)

                ' The decimal separator in strMjere is matched to the second character of kf2 as
                ' printed under the current culture. For example, kf2 = 1.5 printed as "1,5" turns
                ' every "." into ",". If that character is neither separator, as in "2" or "12.5",
                ' strMjere is left as returned.
                If Mid(kf2.ToString, 2, 1) = "." Then
                    strMjere = strMjere.Replace(",", ".")
                End If
                If Mid(kf2.ToString, 2, 1) = "," Then
                    strMjere = strMjere.Replace(".", ",")
                End If
                Dim strMjereArr() As String = strMjere.Split("/")


                ' The array holds sixteen values, indexes 0 to 15. Index 0 uses group code 1001,
                ' so by the rule above its text must be a registered application name. The
                ' remaining entries are plain 1000 strings.
                Dim oTvArr(15) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                oTvArr.SetValue(New TypedValue(1001, strMjereArr(0)), 0)         'a1
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(1)), 1)         'a2
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(2)), 2)         'b1
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(3)), 3)         'b2
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(4)), 4)         'c1
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(5)), 5)         'c2
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(6)), 6)         'd1
                ' The label uses the material-mapped size, not the raw strdn, so the same geometry
                ' can carry different DN text per material.
                oTvArr.SetValue(New TypedValue(1000, "DN " + strDN2), 7)         'd2
                oTvArr.SetValue(New TypedValue(1000, Tip_kan), 8)                'tip komada
                oTvArr.SetValue(New TypedValue(1000, Mat_kan), 9)                'tip materijala
                oTvArr.SetValue(New TypedValue(1000, Pro_kan), 10)         'd4
                oTvArr.SetValue(New TypedValue(1000, "R45"), 11)                 'naziv objekta
                oTvArr.SetValue(New TypedValue(1000, "ISSOb451_"), 12)           'naziv CAD bloka
                oTvArr.SetValue(New TypedValue(1000, "0"), 13)                   'rotacija CAD bloka
                oTvArr.SetValue(New TypedValue(1000, "IssObjekt"), 14)           'naziv aplikacije
                oTvArr.SetValue(New TypedValue(1000, "IssObjekt"), 15)           'naziv aplikacije
                Dim oResBuf As New ResultBuffer(oTvArr)

                br.XData = oResBuf

                ' Z is set to 0 while the X and Y of dTacka are kept.
                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)


                ' Model space is opened for write so the reference can be appended. Its Origin is
                ' reset to the zero point in this branch only.
                Dim model_space As BlockTableRecord = t.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                model_space.Origin = nulta_tocka

                model_space.AppendEntity(br)
                ' Rotation is in radians about the insertion point. It is set after AppendEntity
                ' and before the transaction registers the reference.
                br.Rotation = dbRot
                t.AddNewlyCreatedDBObject(br, True)
                rat.Dispose()

                ' Commit writes the block definition, any new application record and the reference
                ' together. An exception before this point leaves the drawing unchanged, because
                ' leaving the Using block without a commit aborts the transaction.
                t.Commit()
                t.Dispose()


            Else ' ako postoji blok, ubaci samo blok refrenca
                ' When the definition already exists, only a new reference to the stored geometry
                ' is inserted. The registration, size label and XData steps repeat the first
                ' branch and must be edited in both places.
                Dim nazivBloka As String = "MELREMEXOb451_REAL" + imeLejera + strBlokNaziv
                Dim blokId As ObjectId = bt.Item(nazivBloka)
                Dim br As New BlockReference(dTacka, blokId)

                ' Register the Block Size(ne treba) and Description Dynamic Properties.                     
                Dim rat As RegAppTable = t.GetObject(bazaPodataka.RegAppTableId, OpenMode.ForRead)
                ' This registration is the same as in the first branch and is needed again here
                ' because setting XData below relies on it.
                If rat.Has("ISSObjekt") = False Then
                    rat.UpgradeOpen()
                    Dim ratr As New RegAppTableRecord
                    ratr.Name = "ISSObjekt"
                    rat.Add(ratr)
                    t.AddNewlyCreatedDBObject(ratr, True)
                End If

                ' The mapping list must match the one in the first branch so that new and reused
                ' definitions get the same labels.
                Dim strDN2 As String = strdn

                If strdn = "75/75" And Mat_kan = "SML" Then
                    strDN2 = "80/80"
                End If

                If strdn = "110/110" And Mat_kan = "SML" Then
                    strDN2 = "100/100"
                End If

                If strdn = "160/160" And Mat_kan = "SML" Then
                    strDN2 = "150/150"
                End If

                If strdn = "75/50" And Mat_kan = "SML" Then
                    strDN2 = "80/50"
                End If

                If strdn = "110/50" And Mat_kan = "SML" Then
                    strDN2 = "100/50"
                End If

                If strdn = "110/75" And Mat_kan = "SML" Then
                    strDN2 = "100/80"
                End If

                If strdn = "125/75" And Mat_kan = "SML" Then
                    strDN2 = "125/80"
                End If

                If strdn = "125/110" And Mat_kan = "SML" Then
                    strDN2 = "125/100"
                End If

                If strdn = "160/110" And Mat_kan = "SML" Then
                    strDN2 = "150/100"
                End If

                If strdn = "160/125" And Mat_kan = "SML" Then
                    strDN2 = "150/125"
                End If

                If strdn = "200/160" And Mat_kan = "SML" Then
                    strDN2 = "200/150"
                End If

                If strdn = "50/50" And Mat_kan = "As" Then
                    strDN2 = "56/56"
                End If

                If strdn = "75/75" And Mat_kan = "As" Then
                    strDN2 = "70/70"
                End If

                If strdn = "110/110" And Mat_kan = "As" Then
                    strDN2 = "100/100"
                End If

                If strdn = "160/160" And Mat_kan = "As" Then
                    strDN2 = "150/150"
                End If

                If strdn = "50/32" And Mat_kan = "As" Then
                    strDN2 = "56/32"
                End If

                If strdn = "75/50" And Mat_kan = "As" Then
                    strDN2 = "70/56"
                End If

                If strdn = "110/50" And Mat_kan = "As" Then
                    strDN2 = "100/56"
                End If

                If strdn = "110/75" And Mat_kan = "As" Then
                    strDN2 = "100/70"
                End If

                If strdn = "125/75" And Mat_kan = "As" Then
                    strDN2 = "125/70"
                End If

                If strdn = "125/110" And Mat_kan = "As" Then
                    strDN2 = "125/100"
                End If

                If strdn = "160/110" And Mat_kan = "As" Then
                    strDN2 = "150/100"
                End If

                If strdn = "160/125" And Mat_kan = "As" Then
                    strDN2 = "150/125"
                End If

                If strdn = "200/160" And Mat_kan = "As" Then
                    strDN2 = "200/150"
                End If

                ' The measurements are computed on every insertion from the current kf1, kf2, kf3,
                ' kf4 and kfb1, even though the geometry is reused.
                Dim strMjere = ISSdllv17.racunanje_REVbranche45_S(mjenja3, kf2, pom1, kf1, kf3, kf4, kfb1)

                If Mid(kf2.ToString, 2, 1) = "." Then
                    strMjere = strMjere.Replace(",", ".")
                End If
                If Mid(kf2.ToString, 2, 1) = "," Then
                    strMjere = strMjere.Replace(".", ",")
                End If
                Dim strMjereArr() As String = strMjere.Split("/")
                Dim oTvArr(15) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                oTvArr.SetValue(New TypedValue(1001, strMjereArr(0)), 0)         'a1
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(1)), 1)         'a2
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(2)), 2)         'b1
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(3)), 3)         'b2
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(4)), 4)         'c1
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(5)), 5)         'c2
                oTvArr.SetValue(New TypedValue(1000, strMjereArr(6)), 6)         'd1
                oTvArr.SetValue(New TypedValue(1000, "DN " + strDN2), 7)         'd2
                oTvArr.SetValue(New TypedValue(1000, Tip_kan), 8)                'tip komada
                oTvArr.SetValue(New TypedValue(1000, Mat_kan), 9)                'tip materijala
                oTvArr.SetValue(New TypedValue(1000, Pro_kan), 10)               'd4
                oTvArr.SetValue(New TypedValue(1000, "R45"), 11)                 'naziv objekta
                oTvArr.SetValue(New TypedValue(1000, "ISSOb451_"), 12)           'naziv CAD bloka
                oTvArr.SetValue(New TypedValue(1000, "0"), 13)                   'rotacija CAD bloka
                oTvArr.SetValue(New TypedValue(1000, "IssObjekt"), 14)           'naziv aplikacije
                oTvArr.SetValue(New TypedValue(1000, "IssObjekt"), 15)           'naziv aplikacije
                Dim oResBuf As New ResultBuffer(oTvArr)

                br.XData = oResBuf
                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                ' Unlike the first branch, this branch does not change the model space Origin.
                Dim model_space As BlockTableRecord = t.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                model_space.AppendEntity(br)

                br.Rotation = dbRot


                t.AddNewlyCreatedDBObject(br, True)
                rat.Dispose()
                ' Commit writes the new reference and any new application record; the existing
                ' block definition is not changed.
                t.Commit()
                t.Dispose()

            End If

        End Using


    End Sub

End Module
