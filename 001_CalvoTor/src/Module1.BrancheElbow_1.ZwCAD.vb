' Builds, on first use, a named block definition for a branch-and-elbow fitting and then lets the
' user drag a rotated reference of it into place. The fitting is drawn only from Line entities,
' and their points are chained by PolarPoint steps scaled from the two nominal sizes. A lookup on
' the size pair sets the shared fields kf3 and kf4, and kf3 shifts the whole branch outline. The
' values kf1, kf2, kfb1, kfb2, udaljenost5 and udaljenost6 are read from module state. Building
' and placing share one transaction, which is committed only when identifikator is 1 after the
' drag, and only then are the elbow and branch follow-up routines called.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

Partial Public Module Module1

    ''' <summary>
    ''' strdn must contain at least one "/" because str(1) is read unconditionally, so a missing
    ''' slash raises IndexOutOfRangeException before anything is drawn. decDNveci and decDNmanji
    ''' select the table row and the two scale factors. dbRot is applied to the reference before the
    ''' drag, and strTocka is not read here except to be passed on.
    ''' </summary>
    Public Sub BrancheElbow_1(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim str() As String = strdn.Split("/")
        ' The first two pieces are joined without the slash, so "110/75" gives "11075". Any pieces
        ' after the second are left out of the block name.
        Dim strImeDN As String = str(0) & str(1)
        ' Both values are reset first, so a size pair with no matching row gives kf3 = 0 and kf4 =
        ' 0 rather than keeping values from an earlier call.
        kf3 = 0.0
        kf4 = 0.0
        ' The equal-size rows set only kf4, so kf3 stays 0 and pp2 coincides with pt1. Each row is
        ' an independent If on an exact pair, so at most one row can match.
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

        ' The reducing rows set both values. kf3 is used below as the X offset from pt1 to pp2, so
        ' the pair 110/75 moves the branch outline 1.75 units to the right.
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
            kf3 = 3.0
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
            kf3 = 2.0
        End If
        If decDNveci = 250 And decDNmanji = 200 Then
            kf4 = 43.581
            kf3 = 2.5
        End If

        ' The scales are relative to size 32. For 110/75, decOdnosDebljine = 3.4375 and
        ' decOdnosDebljineManji = 2.34375, and a 32/32 fitting draws at unit scale.
        Dim decOdnosDebljine As Double = decDNveci / 32.0
        Dim decOdnosUdaljenosti As Double = decDNveci / decDNmanji
        Dim decOdnosDebljineManji As Double = decDNmanji / 32.0

        ' The pt2 profile below scales with the smaller size only, through this copy.
        Dim decOdnosVisine As Double = decOdnosDebljineManji

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim pnt3d0 As New Point3d(0, 0, 0)
        With db
            ' All work below, including a newly built definition, lives in this transaction.
            ' Leaving the Using block without Commit aborts it, so a cancelled drag also discards
            ' a definition built in this call.
            Using tran As Transaction = .TransactionManager.StartTransaction()
                Dim bt As BlockTable = tran.GetObject(.BlockTableId, OpenMode.ForRead)
                ' The name joins a prefix, the layer-name argument and the size, so each layer and
                ' size pair is built once. Later calls take the Else branch and reuse the stored
                ' geometry even if the module-level kf values have changed since.
                If Not bt.Has("ISSObe1_REAL" & imeLejera & strImeDN) Then
                    ' The table is opened for read and is upgraded to write only when a record has
                    ' to be added.
                    bt.UpgradeOpen()


                    Dim btr As New BlockTableRecord()
                    btr.Name = "ISSObe1_REAL" & imeLejera & strImeDN
                    ' References to this definition cannot be exploded into loose lines.
                    btr.Explodable = False
                    bt.Add(btr)
                    tran.AddNewlyCreatedDBObject(btr, True)

                    udaljenost1 = 5.8478
                    udaljenost2 = 5.8478

                    ' pt1 lies udaljenost5 along angle pi (negative X) from the origin, and pt2
                    ' lies udaljenost6 along pi/2 (positive Y). The origin is also the block base
                    ' point, so these offsets set where the geometry sits relative to the
                    ' insertion point.
                    Dim pt1 As Point3d = PolarPoint(pnt3d0, 3.141592653, udaljenost5)
                    Dim pt2 As Point3d = PolarPoint(pnt3d0, 1.57079633, udaljenost6)

                    Dim pp2 As Point3d = PolarPoint(pt1, 0, kf3)

                    ' ptA1 is 1.6·S above pp2, where S is the larger-size scale, for example 5.5
                    ' for size 110. ptrA then steps 1.6·s to the right, where s is the
                    ' smaller-size scale.
                    Dim ptA1 As Point3d = PolarPoint(pp2, 1.57079633, 1.6 * decOdnosDebljine)
                    Dim ptrA As Point3d = PolarPoint(ptA1, 0, 1.6 * decOdnosDebljineManji)

                    Dim ptA2 As Point3d = PolarPoint(ptA1, 3.14159265, 0.6627 * decOdnosDebljineManji * kf2)
                    Dim ptA3 As Point3d = PolarPoint(ptA1, 0, 3.2 * decOdnosDebljineManji + 0.6627 * decOdnosDebljineManji * kf2)
                    ' Angles are in radians: 0.785 = 45°, 2.356 = 135°, 3.927 = 225°, 4.712 = 270°
                    ' and 5.498 = 315°. ptrB is offset from ptrA at 45° by a length that grows
                    ' with kf2 and shrinks as kfb2 grows.
                    Dim ptrB As Point3d = PolarPoint(ptrA, 0.785398164, (6.2409 - kfb2) * decOdnosDebljineManji * kf2 + 0.4 * decOdnosDebljineManji)

                    ' ptrC is 2.3·s from ptrB at 315°, and ptrD is 4.6·s back from ptrC at 135°,
                    ' so ptrB is the midpoint of the C–D line drawn first below.
                    Dim ptrC As Point3d = PolarPoint(ptrB, 5.49778714, 2.3 * decOdnosDebljineManji)
                    Dim ptrD As Point3d = PolarPoint(ptrC, 2.35619449, 4.6 * decOdnosDebljineManji)

                    ' From each end of C–D, a 225° step, a short 0.3·s step across, and a longer
                    ' kf2-scaled 225° step build two parallel edges. ptrH and ptrL then close
                    ' those edges with a 0.5657·s step.
                    Dim ptrE As Point3d = PolarPoint(ptrC, 3.92699082, 0.4 * decOdnosDebljineManji * kf2)
                    Dim ptrF As Point3d = PolarPoint(ptrE, 2.35619449, 0.3 * decOdnosDebljineManji)
                    Dim ptrG As Point3d = PolarPoint(ptrF, 3.92699082, 2.0 * decOdnosDebljineManji * kf2)
                    Dim ptrH As Point3d = PolarPoint(ptrG, 3.14159265, 0.5657 * decOdnosDebljineManji)

                    Dim ptrI As Point3d = PolarPoint(ptrD, 3.92699082, 0.4 * decOdnosDebljineManji * kf2)
                    Dim ptrJ As Point3d = PolarPoint(ptrI, 5.49778714, 0.3 * decOdnosDebljineManji)
                    Dim ptrK As Point3d = PolarPoint(ptrJ, 3.92699082, 2.0 * decOdnosDebljineManji * kf2)
                    Dim ptrL As Point3d = PolarPoint(ptrK, 4.71238898, 0.5657 * decOdnosDebljineManji)

                    ' Detail lines get ColorIndex 50 after SetDatabaseDefaults, which would
                    ' otherwise leave them in the database's current color. Each entity is
                    ' appended to btr before AddNewlyCreatedDBObject registers it with the
                    ' transaction.
                    Dim ln1 As Line
                    ln1 = New Line(ptrC, ptrD)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrC, ptrE)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrD, ptrI)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrE, ptrI)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    ln1 = New Line(ptrF, ptrG)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrJ, ptrK)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrG, ptrH)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrK, ptrL)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrG, ptrK)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrH, ptrL)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' These connectors keep the default color and join the ends of the diagonal
                    ' outline to ptA3 and ptA2.
                    ln1 = New Line(ptrH, ptA3)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrL, ptA2)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    ' ptF1 sits left of pp2 by the ptA2 offset, plus a kf1-scaled span reduced by
                    ' kfb1, plus 0.4·S. pp3 below uses the same span to the right, and its
                    ' 3.8627·s term equals the ptA3 offset 3.2·s + 0.6627·s when kf2 is 1.
                    Dim ptF1 As Point3d = PolarPoint(pp2, 3.14159265, 0.6627 * decOdnosDebljineManji * kf2 + (4.4 - kfb1) * decOdnosDebljine * kf1 + (0.4 * decOdnosDebljine))
                    ' ptF2 is 1.6·S below ptF1 and ptF3 is 3.2·S above ptF2, which makes ptF1 the
                    ' midpoint of the vertical end line.
                    Dim ptF2 As Point3d = PolarPoint(ptF1, 4.71238898, 1.6 * decOdnosDebljine)

                    Dim ptF3 As Point3d = PolarPoint(ptF2, 1.57079633, 3.2 * decOdnosDebljine)

                    ln1 = New Line(ptF2, ptF3)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' The chamfer at 315° moves 0.5657·S, about 0.4·S in each axis. The 2.0·kf1,
                    ' 0.3 and 0.4·kf1 steps then trace the lower edge, and the ptF5 chain mirrors
                    ' it above.
                    Dim ptF4 As Point3d = PolarPoint(ptF2, 5.49778714, 0.5657 * decOdnosDebljine)
                    ln1 = New Line(ptF2, ptF4)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)
                    Dim ptF4a As Point3d = PolarPoint(ptF4, 0, 2.0 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF4, ptF4a)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF4b As Point3d = PolarPoint(ptF4a, 4.71238898, 0.3 * decOdnosDebljine)
                    ln1 = New Line(ptF4a, ptF4b)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF4c As Point3d = PolarPoint(ptF4b, 0, 0.4 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF4b, ptF4c)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF5 As Point3d = PolarPoint(ptF3, 0.78539816, 0.5657 * decOdnosDebljine)

                    ln1 = New Line(ptF3, ptF5)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF5a As Point3d = PolarPoint(ptF5, 0, 2.0 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF5, ptF5a)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF5b As Point3d = PolarPoint(ptF5a, 1.57079633, 0.3 * decOdnosDebljine)
                    ln1 = New Line(ptF5a, ptF5b)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF5c As Point3d = PolarPoint(ptF5b, 0, 0.4 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF5b, ptF5c)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' These cross lines tie matching points of the lower and upper chains
                    ' together.
                    ln1 = New Line(ptF4b, ptF5b)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptF4, ptF5)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptF4c, ptF5c)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' ptF6 and ptF7 lie 0.7·S inside the chain ends, and the default-colored
                    ' connectors below start from them.
                    Dim ptF6 As Point3d = PolarPoint(ptF5c, 4.71238898, 0.7 * decOdnosDebljine)
                    Dim ptF7 As Point3d = PolarPoint(ptF4c, 1.57079633, 0.7 * decOdnosDebljine)

                    ' pp3 mirrors ptF1 on the right side of pp2 (see the note on ptF1).
                    Dim pp3 As Point3d = PolarPoint(pp2, 0, 3.8627 * decOdnosDebljineManji + (4.4 - kfb1) * decOdnosDebljine * kf1 + (0.4 * decOdnosDebljine))
                    ' This uses the same midpoint pattern as C–D, with 2.3·S down and 4.6·S up, so
                    ' pp3 is centered on the line F8–F9.
                    Dim ptF8 As Point3d = PolarPoint(pp3, 4.71238898, 2.3 * decOdnosDebljine)
                    Dim ptF9 As Point3d = PolarPoint(ptF8, 1.57079633, 4.6 * decOdnosDebljine)

                    ln1 = New Line(ptF8, ptF9)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    ' The right end profile runs leftward (angle pi) from ptF8 and ptF9, mirroring
                    ' the left-side steps. Its diagonals at 135° and 225° point back toward the
                    ' body.
                    Dim ptF10 As Point3d = PolarPoint(ptF8, 3.14159265, 0.4 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF8, ptF10)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF10a As Point3d = PolarPoint(ptF10, 1.57079633, 0.3 * decOdnosDebljine)
                    ln1 = New Line(ptF10, ptF10a)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF10b As Point3d = PolarPoint(ptF10a, 3.14159265, 2.0 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF10a, ptF10b)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    Dim ptF10c As Point3d = PolarPoint(ptF10b, 2.35619449, 0.5657 * decOdnosDebljine)
                    ln1 = New Line(ptF10b, ptF10c)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    Dim ptF11 As Point3d = PolarPoint(ptF9, 3.14159265, 0.4 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF9, ptF11)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF11a As Point3d = PolarPoint(ptF11, 4.71238898, 0.3 * decOdnosDebljine)
                    ln1 = New Line(ptF11, ptF10)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF11b As Point3d = PolarPoint(ptF11a, 3.14159265, 2.0 * decOdnosDebljine * kf1)
                    ln1 = New Line(ptF11a, ptF11b)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptF11c As Point3d = PolarPoint(ptF11b, 3.92699082, 0.5657 * decOdnosDebljine)
                    ln1 = New Line(ptF11b, ptF11c)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    ln1 = New Line(ptF10b, ptF11b)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptF10c, ptF11c)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' These default-colored connectors join the right end to ptA3, ptA2 to ptF6,
                    ' and ptF7 to ptF10c.
                    ln1 = New Line(ptF11c, ptA3)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptA2, ptF6)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptF7, ptF10c)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    ' ptrM and ptrN sit 1.6·v on either side of pt2, where v is the smaller-size
                    ' scale, so this profile is 3.2·v wide and centered on pt2. ptrO and ptrP are
                    ' offset 0.6627·v down and up from them.
                    Dim ptrM As Point3d = PolarPoint(pt2, 0, 1.6 * decOdnosVisine)
                    Dim ptrN As Point3d = PolarPoint(pt2, 3.14159265, 1.6 * decOdnosVisine)
                    Dim ptrO As Point3d = PolarPoint(ptrM, 4.71238898, 0.6627 * decOdnosVisine)
                    Dim ptrP As Point3d = PolarPoint(ptrN, 1.57079633, 0.6627 * decOdnosVisine)
                    Dim ptrQ As Point3d = PolarPoint(ptrP, 3.92699082, 2.0 * decOdnosVisine * kf2)
                    ln1 = New Line(ptrP, ptrQ)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' ptrR is 3.2·v from ptrQ at 315°, matching the profile width along the
                    ' diagonal.
                    Dim ptrR As Point3d = PolarPoint(ptrQ, 5.49778714, 3.2 * decOdnosVisine)
                    ln1 = New Line(ptrO, ptrR)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    Dim ptrP1 As Point3d = PolarPoint(ptrP, 1.57079633, 2.0 * decOdnosVisine * kf2)
                    ln1 = New Line(ptrP, ptrP1)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)


                    ' ptrP2 is 3.2·v to the right of ptrP1, the same width as M–N.
                    Dim ptrP2 As Point3d = PolarPoint(ptrP1, 0, 3.2 * decOdnosVisine)
                    ln1 = New Line(ptrO, ptrP2)
                    ln1.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' Two mirrored chains start from ptrP2 at 45° and from ptrP1 at 135°. Each has
                    ' a chamfer, a kf2-scaled rise, a 0.3·v step inward and a final kf2-scaled
                    ' rise, and lines are drawn only after all ten points exist.
                    Dim ptrP3 As Point3d = PolarPoint(ptrP2, 0.78539816, 0.5657 * decOdnosVisine)
                    Dim ptrP4 As Point3d = PolarPoint(ptrP3, 1.57079633, 2.0 * decOdnosVisine * kf2)
                    Dim ptrP5 As Point3d = PolarPoint(ptrP4, 0, 0.3 * decOdnosVisine)
                    Dim ptrP6 As Point3d = PolarPoint(ptrP5, 1.57079633, 0.4 * decOdnosVisine * kf2)

                    Dim ptrP7 As Point3d = PolarPoint(ptrP1, 2.35619449, 0.5657 * decOdnosVisine)
                    Dim ptrP8 As Point3d = PolarPoint(ptrP7, 1.57079633, 2.0 * decOdnosVisine * kf2)
                    Dim ptrP9 As Point3d = PolarPoint(ptrP8, 3.14159265, 0.3 * decOdnosVisine)
                    Dim ptrP10 As Point3d = PolarPoint(ptrP9, 1.57079633, 0.4 * decOdnosVisine * kf2)

                    ' This is the colored detail of the pt2 profile, and the line ptrP6–ptrP10
                    ' closes its top.
                    ln1 = New Line(ptrP2, ptrP1)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP2, ptrP3)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP1, ptrP7)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP3, ptrP7)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP3, ptrP4)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP7, ptrP8)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP5, ptrP9)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP5, ptrP6)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP9, ptrP10)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ln1 = New Line(ptrP6, ptrP10)
                    ln1.SetDatabaseDefaults(db)
                    ln1.ColorIndex = 50
                    btr.AppendEntity(ln1)
                    tran.AddNewlyCreatedDBObject(ln1, True)

                    ' The ObjectId is read back from the table by name after the record has been
                    ' added.
                    Dim btrId As ObjectId = bt(btr.Name)
                    Dim ed As Editor = doc.Editor
                    Dim br As BlockReference = New BlockReference(pnt3d0, btrId)
                    ' identifikator is reset before the drag, so a 1 left over from an earlier
                    ' call cannot trigger the commit.
                    identifikator = 0
                    br.Rotation = dbRot
                    Dim insertMat As New insertBlock(br)
                    ' Drag waits until the user finishes, and insertBlock receives the reference
                    ' already rotated by dbRot.
                    ed.Drag(insertMat)
                    ' Any other value leaves the transaction uncommitted, and the Using block then
                    ' aborts it along with the new definition.
                    If identifikator = 1 Then
                        tran.Commit()
                    End If
                Else
                    ' The definition already exists, so only a new reference is dragged and no
                    ' geometry is rebuilt.
                    Dim btrId As ObjectId = bt("ISSObe1_REAL" & imeLejera & strImeDN)
                    Dim br As BlockReference = New BlockReference(pnt3d0, btrId)
                    identifikator = 0
                    br.Rotation = dbRot
                    Dim insertMat As New insertBlock(br)
                    doc.Editor.Drag(insertMat)
                    If identifikator = 1 Then
                        tran.Commit()
                    End If
                End If
            End Using
        End With
        ' Follow-up drawing runs after the transaction is disposed and only after a committed
        ' placement. It passes the module-level rotacija and strLejer rather than dbRot and
        ' imeLejera, and names the elbow "DN " plus the second size piece, for example "DN 75".
        If identifikator = 1 Then
            Call Elbow45forBrancheElbow_1("DN " & str(1), decOdnosVisine, rotacija, strTocka, strLejer)
            Call Branche45forBrancheElbow_1(strdn, decDNveci, decDNmanji, rotacija, strTocka, strLejer)

        End If
    End Sub

End Module
