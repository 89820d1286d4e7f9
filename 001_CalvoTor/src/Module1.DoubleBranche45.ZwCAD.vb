' Builds a block showing a straight run with two branches leaving it at 45°, one above and one
' below, sized from two DN values, and lets the user place one reference to it in model space.
' DoubleBranche45 first looks up the offsets kf3 and kf4 for the DN pair and derives scale factors
' from both DNs. It then either draws a new block definition or reuses one already named for the
' same layer name and DN pair. The reference is kept only when the module-level identifikator is 1
' after the drag; in that case it gets ISSObjekt XData and the layer in strLejer, and the
' transaction is committed.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1

#Region "DVOJNE GRANE"
    ''' <summary>
    ''' strdn is the DN pair as text, such as "110/75", and decDNveci and decDNmanji are the same
    ''' two numbers as integers. Both forms are used: the integers drive the geometry, while strdn
    ''' names the block and labels the XData. dbRot is the starting rotation of the reference in
    ''' radians. The shared module fields kf1, kf2, kfb1, kfb2, Mat_kan, Tip_kan, Pro_kan and
    ''' strLejer must already be set by the caller.
    ''' </summary>
    Public Sub DoubleBranche45(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim dn As String
        Dim dn1 As String
        Dim dn2 As String

        ' strdn must contain at least one "/", otherwise str(1) throws IndexOutOfRangeException.
        ' Any text after a second "/" is ignored.
        Dim str() As String = strdn.Split("/"c)

        dn1 = str(0)
        dn2 = str(1)
        ' The slash is dropped so the pair can be part of a block name, for example "110/75"
        ' becomes "11075".
        dn = dn1 & dn2

        'ovo dodajemo radi mjerka 1:20
        kf3 = 0
        ' kf3 and kf4 are module-level and are reset here so that a DN pair missing from the table
        ' below leaves both at 0 (for example 250/160). kf3 shifts the upper branch and the XData
        ' x values, and kf4 is written only into the XData.
        kf4 = 0

        ' Pairs with equal DNs set only kf4, so kf3 stays 0 and the upper branch starts exactly at
        ' the origin.
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        '32/32

        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        '50/50

        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        '75/75

        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.025
        '110/110

        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        '125/125

        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        '160/160

        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        '200/200

        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569
        '250/250

        If decDNveci = 50 And decDNmanji = 32 Then
            ' Reducing pairs set both offsets. The larger DN must be passed as decDNveci, because
            ' 32/50 matches no row and leaves both at 0.
            kf4 = 10.2969
            kf3 = 0.9
        End If
        '50/32

        If decDNveci = 75 And decDNmanji = 50 Then
            kf4 = 13.0848
            kf3 = 1.25
        End If
        '75/50

        If decDNveci = 110 And decDNmanji = 50 Then
            kf4 = 15.5597
            kf3 = 3
        End If
        '110/50

        If decDNveci = 110 And decDNmanji = 75 Then
            kf4 = 17.6049
            kf3 = 1.75
        End If
        '110/75

        If decDNveci = 125 And decDNmanji = 75 Then
            kf4 = 19.603
            kf3 = 2.5
        End If
        '125/75

        If decDNveci = 125 And decDNmanji = 110 Then
            kf4 = 23.0857
            kf3 = 0.75
        End If
        '125/110

        If decDNveci = 160 And decDNmanji = 110 Then
            kf4 = 25.5606
            kf3 = 2.5
        End If
        '160/110

        If decDNveci = 160 And decDNmanji = 125 Then
            kf4 = 27.5033
            kf3 = 1.75
        End If
        '160/125

        If decDNveci = 200 And decDNmanji = 160 Then
            kf4 = 34.8648
            kf3 = 2
        End If
        '200/160

        If decDNveci = 250 And decDNmanji = 200 Then
            kf4 = 43.581
            kf3 = 2.5
        End If
        '250/200

        Dim kV As Double = decDNveci / 32
        Dim kM As Double = decDNmanji / 32
        Dim kVM As Double = decDNveci / decDNmanji

        ' The block definition is drawn around this origin, and the reference is created at the
        ' same point before the user drags it into place.
        Dim Tocka1 As New Point3d(0.0, 0.0, 0.0)

        ' One transaction holds both the possible new block definition and the reference.
        ' Everything in it is kept only if Commit is reached inside the identifikator = 1
        ' branches.
        Using TRANS2 As Transaction = db.TransactionManager.StartTransaction()
            Dim BLKTBL2 As BlockTable = trans2.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' The name combines the layer name and the DN pair, for example a layer "K1" with
            ' "110/75" gives "ISSOdb45_REALK111075". Because an existing name skips the drawing
            ' code, a changed geometry only shows up for names not yet defined in the drawing.
            Dim identifBloka As String = "ISSOdb45_REAL" & imeLejera & dn

            ' The table was opened for read, so UpgradeOpen is needed before Add can insert the
            ' new record.
            If BLKTBL2.Has(identifBloka) = False Then
                BLKTBL2.UpgradeOpen()
                Dim NoviBlok As New BlockTableRecord
                NoviBlok.Name = identifBloka
                ' References to this block cannot be exploded into their lines by the user.
                NoviBlok.Explodable = False
                BLKTBL2.Add(NoviBlok)
                ' The record must be added to the table before the transaction is told about it,
                ' so that it is committed or discarded together with the rest.
                trans2.AddNewlyCreatedDBObject(NoviBlok, True)

                'MOJ DIO

                Dim efTocka1 As Point3d = PolarPoint(Tocka1, 0, kf3)

                ' Top edge of the run sits 1.6·kV above the axis; for DN 110 that is 1.6 × 3.4375
                ' = 5.5.
                Dim efTocka2 As Point3d = PolarPoint(efTocka1, 1.57079633, 1.6 * kV)

                Dim efTocka3 As Point3d = PolarPoint(efTocka2, 0, 1.6 * kM)

                ' efTocka4 and efTocka5 lie on the top edge to the left and right of efTocka2.
                ' They are the ends the outline lines efLinija12 and efLinija11 run to.
                Dim efTocka4 As Point3d = PolarPoint(efTocka2, 3.14159265, 0.6627 * kM * kf2)
                Dim efTocka5 As Point3d = PolarPoint(efTocka2, 0, 3.2 * kM + 0.6627 * kM * kf2)

                ' efTocka6 lies on the 45° axis of the upper branch, measured from efTocka3, and
                ' is the centre of the branch's end face.
                Dim efTocka6 As Point3d = PolarPoint(efTocka3, 0.785398164, (6.2409 - kfb2) * kM * kf2 + 0.4 * kM)

                ' efTocka7 and efTocka8 lie 2.3·kM on either side of efTocka6, perpendicular to
                ' the branch axis, so the end face is 4.6·kM long and centred on efTocka6.
                Dim efTocka7 As Point3d = PolarPoint(efTocka6, 5.49778714, 2.3 * kM)

                Dim efTocka8 As Point3d = PolarPoint(efTocka7, 2.35619449, 4.6 * kM)

                ' efTocka9 to efTocka16 trace a stepped profile on each side of the branch: back
                ' along the axis by 0.4·kM·kf2, inward by 0.3·kM, back again by 2·kM·kf2, then a
                ' short closing step.
                Dim efTocka9 As Point3d = PolarPoint(efTocka7, 3.92699082, 0.4 * kM * kf2)

                Dim efTocka10 As Point3d = PolarPoint(efTocka9, 2.35619449, 0.3 * kM)

                Dim efTocka11 As Point3d = PolarPoint(efTocka10, 3.92699082, 2 * kM * kf2)
                ' efTocka12 steps left while efTocka16 on the other side steps down, which points
                ' both closing steps toward the run.
                Dim efTocka12 As Point3d = PolarPoint(efTocka11, 3.14159265, 0.5657 * kM)

                Dim efTocka13 As Point3d = PolarPoint(efTocka8, 3.92699082, 0.4 * kM * kf2)
                Dim efTocka14 As Point3d = PolarPoint(efTocka13, 5.49778714, 0.3 * kM)

                Dim efTocka15 As Point3d = PolarPoint(efTocka14, 3.92699082, 2 * kM * kf2)
                Dim efTocka16 As Point3d = PolarPoint(efTocka15, 4.71238898, 0.5657 * kM)


                ' Every line gets ColorIndex 50 after SetDatabaseDefaults, because
                ' SetDatabaseDefaults would otherwise reset the colour to the drawing's current
                ' one.
                Dim efLinija1 As New Line(efTocka7, efTocka8)
                efLinija1.SetDatabaseDefaults(db)
                efLinija1.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija1)
                trans2.AddNewlyCreatedDBObject(efLinija1, True)

                Dim efLinija2 As New Line(efTocka7, efTocka9)
                efLinija2.SetDatabaseDefaults(db)
                efLinija2.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija2)
                trans2.AddNewlyCreatedDBObject(efLinija2, True)

                Dim efLinija3 As New Line(efTocka8, efTocka13)
                efLinija3.SetDatabaseDefaults(db)
                efLinija3.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija3)
                trans2.AddNewlyCreatedDBObject(efLinija3, True)

                Dim efLinija4 As New Line(efTocka9, efTocka13)
                efLinija4.SetDatabaseDefaults(db)
                efLinija4.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija4)
                trans2.AddNewlyCreatedDBObject(efLinija4, True)

                Dim efLinija5 As New Line(efTocka10, efTocka11)
                efLinija5.SetDatabaseDefaults(db)
                efLinija5.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija5)
                trans2.AddNewlyCreatedDBObject(efLinija5, True)

                Dim efLinija6 As New Line(efTocka14, efTocka15)
                efLinija6.SetDatabaseDefaults(db)
                efLinija6.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija6)
                trans2.AddNewlyCreatedDBObject(efLinija6, True)

                Dim efLinija7 As New Line(efTocka11, efTocka12)
                efLinija7.SetDatabaseDefaults(db)
                efLinija7.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija7)
                trans2.AddNewlyCreatedDBObject(efLinija7, True)

                Dim efLinija8 As New Line(efTocka15, efTocka16)
                efLinija8.SetDatabaseDefaults(db)
                efLinija8.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija8)
                trans2.AddNewlyCreatedDBObject(efLinija8, True)

                Dim efLinija9 As New Line(efTocka11, efTocka15)
                efLinija9.SetDatabaseDefaults(db)
                efLinija9.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija9)
                trans2.AddNewlyCreatedDBObject(efLinija9, True)

                Dim efLinija10 As New Line(efTocka12, efTocka16)
                efLinija10.SetDatabaseDefaults(db)
                efLinija10.ColorIndex = 50
                NoviBlok.AppendEntity(efLinija10)
                trans2.AddNewlyCreatedDBObject(efLinija10, True)

                ' These two lines join the branch profile back to the top edge of the run. They
                ' keep the database default colour instead of 50, so they draw in a different
                ' colour from the detail lines.
                Dim efLinija11 As New Line(efTocka12, efTocka5)
                efLinija11.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinija11)
                trans2.AddNewlyCreatedDBObject(efLinija11, True)

                Dim efLinija12 As New Line(efTocka16, efTocka4)
                efLinija12.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinija12)
                trans2.AddNewlyCreatedDBObject(efLinija12, True)

                'IVERICA PRVA


                Dim efTockaA1 As Point3d = PolarPoint(efTocka1, 3.14159265, 0.6627 * kM * kf2 + (4.4 - kfb1) * kV * kf1 + 0.4 * kV)
                ' efTockaA2 and efTockaA3 make a vertical end face 3.2·kV tall, centred on
                ' efTockaA1.
                Dim efTockaA2 As Point3d = PolarPoint(efTockaA1, 4.71238898, 1.6 * kV)
                Dim efTockaA3 As Point3d = PolarPoint(efTockaA2, 1.57079633, 3.2 * kV)

                Dim efLinijaA1 As New Line(efTockaA2, efTockaA3)
                efLinijaA1.SetDatabaseDefaults(db)
                efLinijaA1.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA1)
                trans2.AddNewlyCreatedDBObject(efLinijaA1, True)

                ' From each corner of the left face the profile steps diagonally inward, runs
                ' right by 2·kV·kf1, steps inward 0.3·kV and runs right again by 0.4·kV·kf1. The
                ' upper and lower sides of the end are mirror images.
                Dim efTockaA4 As Point3d = PolarPoint(efTockaA2, 5.49778714, 0.5657 * kV)
                Dim efLinijaA2 As New Line(efTockaA2, efTockaA4)
                efLinijaA2.SetDatabaseDefaults(db)
                efLinijaA2.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA2)
                trans2.AddNewlyCreatedDBObject(efLinijaA2, True)

                Dim efTockaA5 As Point3d = PolarPoint(efTockaA4, 0, 2 * kV * kf1)
                Dim efLinijaA3 As New Line(efTockaA4, efTockaA5)
                efLinijaA3.SetDatabaseDefaults(db)
                efLinijaA3.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA3)
                trans2.AddNewlyCreatedDBObject(efLinijaA3, True)

                Dim efTockaA6 As Point3d = PolarPoint(efTockaA5, 4.71238898, 0.3 * kV)
                Dim efLinijaA4 As New Line(efTockaA5, efTockaA6)
                efLinijaA4.SetDatabaseDefaults(db)
                efLinijaA4.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA4)
                trans2.AddNewlyCreatedDBObject(efLinijaA4, True)

                Dim efTockaA7 As Point3d = PolarPoint(efTockaA6, 0, 0.4 * kV * kf1)
                Dim efLinijaA5 As New Line(efTockaA6, efTockaA7)
                efLinijaA5.SetDatabaseDefaults(db)
                efLinijaA5.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA5)
                trans2.AddNewlyCreatedDBObject(efLinijaA5, True)

                Dim efTockaA8 As Point3d = PolarPoint(efTockaA3, 0.78539816, 0.5657 * kV)
                Dim efLinijaA6 As New Line(efTockaA3, efTockaA8)
                efLinijaA6.SetDatabaseDefaults(db)
                efLinijaA6.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA6)
                trans2.AddNewlyCreatedDBObject(efLinijaA6, True)

                Dim efTockaA9 As Point3d = PolarPoint(efTockaA8, 0, 2 * kV * kf1)
                Dim efLinijaA7 As New Line(efTockaA8, efTockaA9)
                efLinijaA7.SetDatabaseDefaults(db)
                efLinijaA7.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA7)
                trans2.AddNewlyCreatedDBObject(efLinijaA7, True)

                Dim efTockaA10 As Point3d = PolarPoint(efTockaA9, 1.57079633, 0.3 * kV)
                Dim efLinijaA8 As New Line(efTockaA9, efTockaA10)
                efLinijaA8.SetDatabaseDefaults(db)
                efLinijaA8.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA8)
                trans2.AddNewlyCreatedDBObject(efLinijaA8, True)

                Dim efTockaA11 As Point3d = PolarPoint(efTockaA10, 0, 0.4 * kV * kf1)
                Dim efLinijaA9 As New Line(efTockaA10, efTockaA11)
                efLinijaA9.SetDatabaseDefaults(db)
                efLinijaA9.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA9)
                trans2.AddNewlyCreatedDBObject(efLinijaA9, True)

                Dim efLinijaA10 As New Line(efTockaA6, efTockaA10)
                efLinijaA10.SetDatabaseDefaults(db)
                efLinijaA10.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA10)
                trans2.AddNewlyCreatedDBObject(efLinijaA10, True)

                Dim efLinijaA11 As New Line(efTockaA4, efTockaA8)
                efLinijaA11.SetDatabaseDefaults(db)
                efLinijaA11.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA11)
                trans2.AddNewlyCreatedDBObject(efLinijaA11, True)

                Dim efLinijaA12 As New Line(efTockaA7, efTockaA11)
                efLinijaA12.SetDatabaseDefaults(db)
                efLinijaA12.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaA12)
                trans2.AddNewlyCreatedDBObject(efLinijaA12, True)

                ' efTockaA12 and efTockaA13 sit 0.7·kV inside the last outer points. They are
                ' where the default-colour outline lines efLinijaC15 and efLinijaC13 attach to the
                ' left end.
                Dim efTockaA12 As Point3d = PolarPoint(efTockaA11, 4.71238898, 0.7 * kV)
                Dim efTockaA13 As Point3d = PolarPoint(efTockaA7, 1.57079633, 0.7 * kV)

                ' The right end B lies on the axis to the right of the origin, at the distance
                ' written as xdouble31 (before kf3 is added). Its face is 4.6·kV tall, taller than
                ' the 3.2·kV face of end A.
                Dim efTockaB1 As Point3d = PolarPoint(efTocka1, 0, 3.8627000000000002 * kM + (4.4 - kfb1) * kV * kf1 + 0.4 * kV)
                Dim efTockaB2 As Point3d = PolarPoint(efTockaB1, 4.71238898, 2.3 * kV)
                Dim efTockaB3 As Point3d = PolarPoint(efTockaB2, 1.57079633, 4.6 * kV)
                Dim efLinijaB1 As New Line(efTockaB2, efTockaB3)
                efLinijaB1.SetDatabaseDefaults(db)
                efLinijaB1.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB1)
                trans2.AddNewlyCreatedDBObject(efLinijaB1, True)

                ' The right end steps leftward from its face, mirroring end A: in by 0.4·kV·kf1,
                ' inward 0.3·kV, then 2·kV·kf1 toward the run and a diagonal closing step.
                Dim efTockaB4 As Point3d = PolarPoint(efTockaB2, 3.14159265, 0.4 * kV * kf1)
                Dim efLinijaB2 As New Line(efTockaB2, efTockaB4)
                efLinijaB2.SetDatabaseDefaults(db)
                efLinijaB2.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB2)
                trans2.AddNewlyCreatedDBObject(efLinijaB2, True)

                Dim efTockaB5 As Point3d = PolarPoint(efTockaB4, 1.57079633, 0.3 * kV)
                Dim efLinijaB3 As New Line(efTockaB4, efTockaB5)
                efLinijaB3.SetDatabaseDefaults(db)
                efLinijaB3.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB3)
                trans2.AddNewlyCreatedDBObject(efLinijaB3, True)

                Dim efTockaB6 As Point3d = PolarPoint(efTockaB5, 3.14159265, 2 * kV * kf1)
                Dim efLinijaB4 As New Line(efTockaB5, efTockaB6)
                efLinijaB4.SetDatabaseDefaults(db)
                efLinijaB4.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB4)
                trans2.AddNewlyCreatedDBObject(efLinijaB4, True)

                Dim efTockaB7 As Point3d = PolarPoint(efTockaB6, 2.35619449, 0.5657 * kV)
                Dim efLinijaB5 As New Line(efTockaB6, efTockaB7)
                efLinijaB5.SetDatabaseDefaults(db)
                efLinijaB5.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB5)
                trans2.AddNewlyCreatedDBObject(efLinijaB5, True)

                Dim efTockaB8 As Point3d = PolarPoint(efTockaB3, 3.14159265, 0.4 * kV * kf1)
                Dim efLinijaB6 As New Line(efTockaB3, efTockaB8)
                efLinijaB6.SetDatabaseDefaults(db)
                efLinijaB6.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB6)
                trans2.AddNewlyCreatedDBObject(efLinijaB6, True)

                ' efTockaB9 is 0.3·kV below the top corner efTockaB8, on the upper side of the
                ' right end.
                Dim efTockaB9 As Point3d = PolarPoint(efTockaB8, 4.71238898, 0.3 * kV)
                Dim efLinijaB7 As New Line(efTockaB8, efTockaB4)
                efLinijaB7.SetDatabaseDefaults(db)
                efLinijaB7.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB7)
                trans2.AddNewlyCreatedDBObject(efLinijaB7, True)

                Dim efTockaB10 As Point3d = PolarPoint(efTockaB9, 3.14159265, 2 * kV * kf1)
                Dim efLinijaB8 As New Line(efTockaB9, efTockaB10)
                efLinijaB8.SetDatabaseDefaults(db)
                efLinijaB8.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB8)
                trans2.AddNewlyCreatedDBObject(efLinijaB8, True)

                Dim efTockaB11 As Point3d = PolarPoint(efTockaB10, 3.92699082, 0.5657 * kV)
                Dim efLinijaB9 As New Line(efTockaB10, efTockaB11)
                efLinijaB9.SetDatabaseDefaults(db)
                efLinijaB9.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB9)
                trans2.AddNewlyCreatedDBObject(efLinijaB9, True)

                Dim efLinijaB10 As New Line(efTockaB6, efTockaB10)
                efLinijaB10.SetDatabaseDefaults(db)
                efLinijaB10.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB10)
                trans2.AddNewlyCreatedDBObject(efLinijaB10, True)

                Dim efLinijaB11 As New Line(efTockaB7, efTockaB11)
                efLinijaB11.SetDatabaseDefaults(db)
                efLinijaB11.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaB11)
                trans2.AddNewlyCreatedDBObject(efLinijaB11, True)

                ' The lower branch repeats the upper one mirrored across the x axis. Its points
                ' are measured from Tocka1 and not from efTocka1, so kf3 moves only the upper
                ' half.
                Dim efTockaC1 As Point3d = PolarPoint(efTocka1, 4.71238898, 1.6 * kV)
                Dim efTockaC2 As Point3d = PolarPoint(efTockaC1, 0, 1.6 * kM)

                Dim efTockaC3 As Point3d = PolarPoint(efTockaC1, 3.14159265, 0.6627 * kM * kf2)

                Dim efTockaC4 As Point3d = PolarPoint(efTockaC1, 0, 3.2 * kM + 0.6627 * kM * kf2)

                ' The lower branch axis runs at 315°. Each 45° or 135° step of the upper branch
                ' appears here as 315° or 225°, and the reverse.
                Dim efTockaC5 As Point3d = PolarPoint(efTockaC2, 5.49778714, (6.2409 - kfb2) * kM * kf2 + 0.4 * kM)
                Dim efTockaC6 As Point3d = PolarPoint(efTockaC5, 3.92699082, 2.3 * kM)
                Dim efTockaC7 As Point3d = PolarPoint(efTockaC6, 0.78539816, 4.6 * kM)

                Dim efTockaC8 As Point3d = PolarPoint(efTockaC6, 2.35619449, 0.4 * kM * kf2)
                Dim efTockaC9 As Point3d = PolarPoint(efTockaC8, 0.78539816, 0.3 * kM)

                Dim efTockaC10 As Point3d = PolarPoint(efTockaC9, 2.35619449, 2 * kM * kf2)
                ' efTockaC11 steps up where efTocka16 stepped down, so the closing step again
                ' points toward the run.
                Dim efTockaC11 As Point3d = PolarPoint(efTockaC10, 1.57079633, 0.5657 * kM)

                Dim efTockaC12 As Point3d = PolarPoint(efTockaC7, 2.35619449, 0.4 * kM * kf2)
                Dim efTockaC13 As Point3d = PolarPoint(efTockaC12, 3.92699082, 0.3 * kM)

                Dim efTockaC14 As Point3d = PolarPoint(efTockaC13, 2.35619449, 2 * kM * kf2)
                Dim efTockaC15 As Point3d = PolarPoint(efTockaC14, 3.14159265, 0.5657 * kM)

                Dim efLinijaC1 As New Line(efTockaC6, efTockaC7)
                efLinijaC1.SetDatabaseDefaults(db)
                efLinijaC1.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC1)
                trans2.AddNewlyCreatedDBObject(efLinijaC1, True)

                Dim efLinijaC2 As New Line(efTockaC6, efTockaC8)
                efLinijaC2.SetDatabaseDefaults(db)
                efLinijaC2.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC2)
                trans2.AddNewlyCreatedDBObject(efLinijaC2, True)

                Dim efLinijaC3 As New Line(efTockaC7, efTockaC12)
                efLinijaC3.SetDatabaseDefaults(db)
                efLinijaC3.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC3)
                trans2.AddNewlyCreatedDBObject(efLinijaC3, True)

                Dim efLinijaC4 As New Line(efTockaC8, efTockaC12)
                efLinijaC4.SetDatabaseDefaults(db)
                efLinijaC4.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC4)
                trans2.AddNewlyCreatedDBObject(efLinijaC4, True)

                Dim efLinijaC5 As New Line(efTockaC9, efTockaC10)
                efLinijaC5.SetDatabaseDefaults(db)
                efLinijaC5.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC5)
                trans2.AddNewlyCreatedDBObject(efLinijaC5, True)

                Dim efLinijaC6 As New Line(efTockaC13, efTockaC14)
                efLinijaC6.SetDatabaseDefaults(db)
                efLinijaC6.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC6)
                trans2.AddNewlyCreatedDBObject(efLinijaC6, True)

                Dim efLinijaC7 As New Line(efTockaC10, efTockaC11)
                efLinijaC7.SetDatabaseDefaults(db)
                efLinijaC7.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC7)
                trans2.AddNewlyCreatedDBObject(efLinijaC7, True)

                Dim efLinijaC8 As New Line(efTockaC14, efTockaC15)
                efLinijaC8.SetDatabaseDefaults(db)
                efLinijaC8.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC8)
                trans2.AddNewlyCreatedDBObject(efLinijaC8, True)

                Dim efLinijaC9 As New Line(efTockaC10, efTockaC14)
                efLinijaC9.SetDatabaseDefaults(db)
                efLinijaC9.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC9)
                trans2.AddNewlyCreatedDBObject(efLinijaC9, True)

                Dim efLinijaC10 As New Line(efTockaC11, efTockaC15)
                efLinijaC10.SetDatabaseDefaults(db)
                efLinijaC10.ColorIndex = 50
                NoviBlok.AppendEntity(efLinijaC10)
                trans2.AddNewlyCreatedDBObject(efLinijaC10, True)

                ' As in the upper branch, these two lines join the branch profile to the bottom
                ' edge of the run in the default colour.
                Dim efLinijaC11 As New Line(efTockaC11, efTockaC3)
                efLinijaC11.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinijaC11)
                trans2.AddNewlyCreatedDBObject(efLinijaC11, True)

                Dim efLinijaC12 As New Line(efTockaC15, efTockaC4)
                efLinijaC12.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinijaC12)
                trans2.AddNewlyCreatedDBObject(efLinijaC12, True)

                ' These last four default-colour lines join the end pieces A and B to the
                ' branches, closing the outline of the whole symbol.
                Dim efLinijaC13 As New Line(efTockaA13, efTockaC3)
                efLinijaC13.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinijaC13)
                trans2.AddNewlyCreatedDBObject(efLinijaC13, True)

                Dim efLinijaC14 As New Line(efTockaC4, efTockaB7)
                efLinijaC14.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinijaC14)
                trans2.AddNewlyCreatedDBObject(efLinijaC14, True)

                Dim efLinijaC15 As New Line(efTockaA12, efTocka4)
                efLinijaC15.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinijaC15)
                trans2.AddNewlyCreatedDBObject(efLinijaC15, True)

                Dim efLinijaC16 As New Line(efTockaB11, efTocka5)
                efLinijaC16.SetDatabaseDefaults(db)
                NoviBlok.AppendEntity(efLinijaC16)
                trans2.AddNewlyCreatedDBObject(efLinijaC16, True)

                'Kreiranje bloka
                Dim Blok1 As New BlockReference(Tocka1, BLKTBL2.Item(NoviBlok.Name))
                ' identifikator is module-level and is reset here, so only the insertBlock
                ' constructor or something done during Drag can set it to 1. The reference is kept
                ' only in that case.
                identifikator = 0
                ' Rotation is in radians and is set before the drag, so the reference appears
                ' rotated by dbRot from the start.
                Blok1.Rotation = dbRot
                Dim OA4 As New insertBlock(Blok1)
                ' The PromptResult of Drag is not read; whether the reference is kept depends only
                ' on identifikator.
                doc.Editor.Drag(OA4)


                'UPISIVANJE File.Ovdje upisujemo tipManji i tipVeci za totalne iznose
                If identifikator = 1 Then
                    ' XData can only be attached under a registered application name, so
                    ' "ISSObjekt" is added to the RegApp table the first time it is needed.
                    Dim DLReg As RegAppTable = Trans2.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If DLReg.Has("ISSObjekt") = False Then
                        DLReg.UpgradeOpen()
                        Dim RegRec As New RegAppTableRecord
                        RegRec.Name = "ISSObjekt"
                        DLReg.Add(RegRec)
                        trans2.AddNewlyCreatedDBObject(RegRec, True)
                    End If

                    ' strdn1 is the DN label written to the XData. For Mat_kan "SML" and "As",
                    ' some pairs are relabelled, for example "110/75" becomes "100/80" for SML and
                    ' "100/70" for As. Any other pair or material keeps strdn unchanged.
                    Dim strdn1 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then strdn1 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strdn1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strdn1 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then strdn1 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strdn1 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strdn1 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strdn1 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strdn1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strdn1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strdn1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strdn1 = "200/150"

                    ' Unlike the SML list, the As list also relabels "50/50" and "50/32".
                    If strdn = "50/50" And Mat_kan = "As" Then strdn1 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strdn1 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strdn1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strdn1 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then strdn1 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strdn1 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strdn1 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strdn1 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strdn1 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strdn1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strdn1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strdn1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strdn1 = "200/150"

                    'KONVERZIJA I UPISIVANJE

                    Dim xdouble1 As Double = 0.6627 * kM * kf2 + (4.4 - kfb1) * kV * kf1 + 0.4 * kV - kf3
                    ' xdouble2 and ydouble31 are the same expression, which depends on the larger
                    ' DN only.
                    Dim xdouble2 As Double = 2.4 * kV * kf1 + 0.4 * kV
                    Dim xdouble31 As Double = 3.8627000000000002 * kM + (4.4 - kfb1) * kV * kf1 + 0.4 * kV + kf3
                    Dim ydouble31 As Double = 2.4 * kV * kf1 + 0.4 * kV
                    ' The branch pair uses kf4 from the lookup table and a y value from the
                    ' smaller DN. For example, with kf2 = 1 and DN 75, kM = 2.34375 and ydouble32
                    ' = 2.8 × 2.34375 = 6.5625.
                    Dim xdouble32 As Double = kf4
                    Dim ydouble32 As Double = 2.4 * kM * kf2 + 0.4 * kM


                    ' The upper bound (8*2)-1 is 15, so the array has 16 slots, and every index
                    ' from 0 to 15 is filled below.
                    Dim xrbArray((8 * 2) - 1) As TypedValue
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)

                    ' Slots 1 to 6 hold x;y pairs as text in the order left end, origin, branch,
                    ' right end, branch, origin. ToString follows the current culture, so the
                    ' decimal separator can be a comma, which the semicolon keeps apart.
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble1.ToString & ";" & xdouble2.ToString), 1)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 2)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble32.ToString & ";" & ydouble32.ToString), 3)

                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble31.ToString & ";" & ydouble31.ToString), 4)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble32.ToString & ";" & ydouble32.ToString), 5)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 6)

                    ' Slots 7 to 15 carry the relabelled DN, the module-level Tip_kan, Mat_kan and
                    ' Pro_kan values, and fixed type strings.
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & strdn1), 7)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DR45"), 11)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOdb45_"), 12)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim objXData As New ResultBuffer(xrbArray)
                    ' XData is assigned while the reference is still outside the database. This
                    ' works because the RegApp record was added earlier in the same transaction.
                    Blok1.XData = objXData

                    'XDATA

                    Blok1.Position = New Point3d(Blok1.Position.X, Blok1.Position.Y, 0)
                    ' SetDatabaseDefaults resets the layer along with the other properties, so the
                    ' strLejer assignment must come after it. Note that strLejer, not imeLejera,
                    ' decides the layer.
                    Blok1.SetDatabaseDefaults(db)
                    Blok1.Layer = strLejer

                    ' Model space is opened for write only now, once the user has confirmed the
                    ' placement.
                    Dim BTrecord As BlockTableRecord = Trans2.GetObject(BLKTBL2(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    BTrecord.Origin = Tocka1
                    BTrecord.AppendEntity(Blok1)
                    ' The reference must be appended to model space before the transaction is told
                    ' about it.
                    trans2.AddNewlyCreatedDBObject(Blok1, True)
                    DLReg.Dispose()
                    ' Commit is reached only here and in the matching branch below. If the Using
                    ' ends without it, the transaction is discarded, including a block definition
                    ' created in this call.
                    trans2.Commit()
                    trans2.Dispose()
                Else
                    ' The reference never entered the database, so it is disposed directly. The
                    ' uncommitted transaction then drops the new block definition as well, and the
                    ' next call draws it again.
                    Blok1.Dispose()
                End If
            Else
                ' The same name as in the creation branch is rebuilt, so both paths refer to the
                ' same definition.
                Dim identifBloka1 As String = "ISSOdb45_REAL" & imeLejera & dn
                Dim btrId1 As ObjectId = BLKTBL2(identifBloka1)
                Dim Blok1 As New BlockReference(Tocka1, btrId1)
                identifikator = 0
                Blok1.Rotation = dbRot
                Dim OA4 As New insertBlock(Blok1)
                ' From here this path repeats the placement and XData steps of the creation
                ' branch, so any change to the XData layout has to be made in both places.
                doc.Editor.Drag(OA4)

                'UPISIVANJE File
                If identifikator = 1 Then
                    Dim DLReg As RegAppTable = Trans2.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If DLReg.Has("ISSObjekt") = False Then
                        DLReg.UpgradeOpen()
                        Dim RegRec As New RegAppTableRecord
                        RegRec.Name = "ISSObjekt"
                        DLReg.Add(RegRec)
                        trans2.AddNewlyCreatedDBObject(RegRec, True)
                    End If

                    ' Same DN relabelling by Mat_kan as in the creation branch.
                    Dim strdn1 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then strdn1 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strdn1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strdn1 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then strdn1 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strdn1 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strdn1 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strdn1 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strdn1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strdn1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strdn1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strdn1 = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then strdn1 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strdn1 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strdn1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strdn1 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then strdn1 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strdn1 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strdn1 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strdn1 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strdn1 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strdn1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strdn1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strdn1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strdn1 = "200/150"

                    'KONVERZIJA I UPISIVANJE

                    Dim xdouble1 As Double = 0.6627 * kM * kf2 + (4.4 - kfb1) * kV * kf1 + 0.4 * kV - kf3
                    Dim xdouble2 As Double = 2.4 * kV * kf1 + 0.4 * kV
                    Dim xdouble31 As Double = 3.8627000000000002 * kM + (4.4 - kfb1) * kV * kf1 + 0.4 * kV + kf3
                    Dim ydouble31 As Double = 2.4 * kV * kf1 + 0.4 * kV
                    Dim xdouble32 As Double = kf4
                    Dim ydouble32 As Double = 2.4 * kM * kf2 + 0.4 * kM


                    ' Same 16-slot layout, from the ISSObjekt name at index 0 to the two type
                    ' strings at 14 and 15.
                    Dim xrbArray((8 * 2) - 1) As TypedValue
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)

                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble1.ToString & ";" & xdouble2.ToString), 1)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 2)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble32.ToString & ";" & ydouble32.ToString), 3)

                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble31.ToString & ";" & ydouble31.ToString), 4)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xdouble32.ToString & ";" & ydouble32.ToString), 5)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 6)

                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & strdn1), 7)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DR45"), 11)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOdb45_"), 12)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xrbArray.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim objXData As New ResultBuffer(xrbArray)
                    Blok1.XData = objXData

                    'XDATA

                    Blok1.Position = New Point3d(Blok1.Position.X, Blok1.Position.Y, 0)
                    ' The layer again comes from strLejer, set after SetDatabaseDefaults so that
                    ' it is not overwritten.
                    Blok1.SetDatabaseDefaults(db)
                    Blok1.Layer = strLejer

                    ' Unlike the creation branch, model space's Origin is not changed here before
                    ' the reference is appended.
                    Dim BTrecord As BlockTableRecord = Trans2.GetObject(BLKTBL2(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    BTrecord.AppendEntity(Blok1)
                    trans2.AddNewlyCreatedDBObject(Blok1, True)
                    DLReg.Dispose()
                    ' This commits only the reference and, if it had to be added, the RegApp
                    ' record, because the block definition already exists.
                    trans2.Commit()
                    trans2.Dispose()
                Else
                    ' The drag was not confirmed, so the reference is disposed and nothing is
                    ' added to the drawing.
                    Blok1.Dispose()
                End If
            End If
        End Using
    End Sub
#End Region

End Module
