' Draws the outline of a four-ended fitting into a named block definition, lets the user place a
' reference to it by dragging, and stores descriptive extended data on the placed reference. The
' ends on the ±X axis are sized from the larger DN and the ends on the ±Y axis from the smaller
' DN, each divided by 32. The module-level factors kf1 and kf2 stretch lengths along the X and Y
' arms. A definition is built only the first time its name is missing and is reused afterwards.
' All work runs in one transaction that is committed only when identifikator reads 1 after the
' drag, so a placement that does not end that way leaves the database unchanged, including a
' definition just built.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' strdn must hold two DN values joined by '/', as in "110/75". decDNveci and decDNmanji size
    ''' the X and Y arms. dbRot is the initial rotation of the reference in radians. imeLejera
    ''' becomes part of the block name, so each value gets its own definition.
    ''' </summary>
    Sub DoubleBranche90(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)

        ' The active document supplies both the database the fitting is written to and the editor
        ' used for the drag.
        Dim docMain As Document = Application.DocumentManager.MdiActiveDocument
        Dim dbMain As Database = docMain.Database

        ' Both halves are joined without the slash to form the name suffix, e.g. "110/75" gives
        ' "11075". A string with no '/' leaves arDN with a single element, and arDN(1) then throws
        ' IndexOutOfRangeException.
        Dim arDN() As String = strdn.Split("/"c)
        Dim strBlockName As String = arDN(0) & arDN(1)

        ' Integer / in Visual Basic yields a Double, so the unit keeps its fraction: DN 110 gives
        ' 3.4375 and DN 75 gives 2.34375. Every drawn length below is a multiple of one of these
        ' two units.
        Dim decB1veci As Double = decDNveci / 32
        Dim decB1manji As Double = decDNmanji / 32

        ' This point is the base point of the block definition and the starting insertion point of
        ' the reference; all four arms are laid out relative to it.
        Dim RedukcijaStaticPoint As New Point3d(0#, 0#, 0#)

        ' One transaction covers the definition, the drag and the model-space insert. Leaving the
        ' Using block without Commit aborts it and discards everything added inside.
        Using tr As Transaction = dbMain.TransactionManager.StartTransaction()
            Dim bTable As BlockTable = tr.GetObject(dbMain.BlockTableId, OpenMode.ForRead)
            ' The name combines the fixed prefix, imeLejera and the DN pair. An earlier call with
            ' the same values has already created it, so the definition is reused rather than
            ' drawn again.
            If Not bTable.Has("ISSOdb90_REAL" & imeLejera & strBlockName) Then
                ' The table was opened for read and must be upgraded to write before Add can
                ' insert the new record.
                bTable.UpgradeOpen()
                ' Explodable = False keeps a placed reference from being exploded into loose
                ' lines.
                Dim btrRedukcija As New BlockTableRecord With {
                    .Name = "ISSOdb90_REAL" & imeLejera & strBlockName,
                    .Explodable = False
                }

                bTable.Add(btrRedukcija)
                ' The new record is registered with the transaction, so it is rolled back with
                ' everything else if the placement is abandoned.
                tr.AddNewlyCreatedDBObject(btrRedukcija, True)

                ' Angles passed to PolarPoint are radians: 1.57079633 is π/2 (up), 3.14159265 is π
                ' (left) and 4.71238898 is 3π/2 (down). 0.78539816, 2.35619449, 3.92699082 and
                ' 5.49778714 are the diagonals π/4, 3π/4, 5π/4 and 7π/4. The upper arm starts 1.6
                ' × decB1veci above the origin, the height at which the X-axis ends meet the arms.
                Dim ptCL As Point3d = PolarPoint(RedukcijaStaticPoint, 1.57079633, 1.6 * decB1veci)
                ' ptTack is the outer end of the upper arm. Its distance from the origin is 1.6 ×
                ' decB1veci + 4.4 × decB1manji × kf2 + 0.4 × decB1manji, the same expression
                ' stored later as dbx3.
                Dim ptTack As Point3d = PolarPoint(ptCL, 1.57079633, 4.4 * decB1manji * kf2 + 0.4 * decB1manji)
                ' pt1 and pt2 lie 2.3 × decB1manji either side of the axis, so the end face is 4.6
                ' units of the smaller DN wide. pt3 and pt8 close a band 0.4 × kf2 units deep
                ' below that face.
                Dim pt1 As Point3d = PolarPoint(ptTack, 0, 2.3 * decB1manji)
                'pravoaonik
                Dim pt2 As Point3d = PolarPoint(pt1, 3.14159265, 4.6 * decB1manji)
                Dim pt3 As Point3d = PolarPoint(pt1, 4.71238898, 0.4 * decB1manji * kf2)
                ' From the band, the outline steps inward 0.3 units, runs down 2 × kf2, steps in
                ' along a diagonal, then runs down a final 2 × kf2. pt8 to pt12 mirror pt3 to pt7
                ' on the left side.
                Dim pt4 As Point3d = PolarPoint(pt3, 3.14159265, 0.3 * decB1manji)
                Dim pt5 As Point3d = PolarPoint(pt4, 4.71238898, 2 * decB1manji * kf2)
                ' A 0.5657 step at 45° moves about 0.4 on each axis (0.5657 × cos 45° ≈ 0.4). pt6
                ' therefore lies at x = 2.3 − 0.3 − 0.4 = 1.6 units of the smaller DN.
                Dim pt6 As Point3d = PolarPoint(pt5, 3.92699082, 0.5657 * decB1manji)
                ' Tracing the drops 0.4 × kf2, 2 × kf2, 0.4 and 2 × kf2 cancels exactly the rise
                ' to ptTack, so pt7 lands at y = 1.6 × decB1veci, the height where it is later
                ' joined to the right-hand end.
                Dim pt7 As Point3d = PolarPoint(pt6, 4.71238898, 2 * decB1manji * kf2)
                Dim pt8 As Point3d = PolarPoint(pt2, 4.71238898, 0.4 * decB1manji * kf2)
                Dim pt9 As Point3d = PolarPoint(pt8, 0, 0.3 * decB1manji)
                Dim pt10 As Point3d = PolarPoint(pt9, 4.71238898, 2 * decB1manji * kf2)
                Dim pt11 As Point3d = PolarPoint(pt10, 5.49778714, 0.5657 * decB1manji)
                Dim pt12 As Point3d = PolarPoint(pt11, 4.71238898, 2 * decB1manji * kf2)

                ' SetDatabaseDefaults also assigns the current colour, so ColorIndex has to be set
                ' after it; reversing the two calls would lose colour 50.
                Dim lnRed As Line = New Line(pt1, pt2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                ' Each segment is first appended to the definition and then registered with the
                ' transaction, and every segment below repeats this pair.
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt1, pt3)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt2, pt8)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt3, pt8)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt4, pt5)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt9, pt10)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt5, pt6)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt10, pt11)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt5, pt10)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt6, pt11)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                ' The innermost segment on each side of an arm keeps the database default colour
                ' instead of 50, as do the joining lines drawn further down.
                lnRed = New Line(pt6, pt7)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt11, pt12)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)


                ' The left end sits on the negative X axis at an offset built from the
                ' module-level kDNmanji, kDNveci and kfb1 plus 0.4 × decB1veci. ptCL1CL2 further
                ' down uses the same offset on the positive axis.
                Dim ptCLMani As Point3d = PolarPoint(RedukcijaStaticPoint, 3.14159265, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * decB1veci)
                ' pt13 and pt14 form the left end face, 3.2 units of the larger DN tall and
                ' centred on the axis at ±1.6 × decB1veci.
                Dim pt13 As Point3d = PolarPoint(ptCLMani, 4.71238898, 1.6 * decB1veci)
                Dim pt14 As Point3d = PolarPoint(pt13, 1.57079633, 3.2 * decB1veci)
                lnRed = New Line(pt13, pt14)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                ' The 'g' points trace the lower edge and the 'v' points the upper edge, both
                ' running right from the face. Each edge takes a 45° step outward, runs 2 × kf1
                ' along, steps 0.3 outward and runs 0.4 × kf1 along, so the outer edge ends at
                ' ±(1.6 + 0.4 + 0.3) = ±2.3 units of the larger DN.
                Dim pt14g As Point3d = PolarPoint(pt13, 5.49778714, 0.5657 * decB1veci)
                lnRed = New Line(pt13, pt14g)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt15g As Point3d = PolarPoint(pt14g, 0, 2 * decB1veci * kf1)
                lnRed = New Line(pt14g, pt15g)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt16g As Point3d = PolarPoint(pt15g, 4.71238898, 0.3 * decB1veci)
                lnRed = New Line(pt15g, pt16g)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt17g As Point3d = PolarPoint(pt16g, 0, 0.4 * decB1veci * kf1)
                lnRed = New Line(pt16g, pt17g)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt15v As Point3d = PolarPoint(pt14, 0.78539816, 0.5657 * decB1veci)
                lnRed = New Line(pt14, pt15v)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt16v As Point3d = PolarPoint(pt15v, 0, 2 * decB1veci * kf1)
                lnRed = New Line(pt15v, pt16v)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt17v As Point3d = PolarPoint(pt16v, 1.57079633, 0.3 * decB1veci)
                lnRed = New Line(pt16v, pt17v)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt18v As Point3d = PolarPoint(pt17v, 0, 0.4 * decB1veci * kf1)
                lnRed = New Line(pt17v, pt18v)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)

                ' These three vertical segments join the lower and upper traces at matching x
                ' positions, closing the left end into bands.
                lnRed = New Line(pt16g, pt17v)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt14g, pt15v)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt17g, pt18v)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)

                ' pt19g and pt20g sit 0.7 units back toward the axis from the outer edge: 2.3 −
                ' 0.7 = 1.6 units of the larger DN, the same height as the arms' inner ends. The
                ' joining lines drawn later are therefore horizontal.
                Dim pt19g As Point3d = PolarPoint(pt18v, 4.71238898, 0.7 * decB1veci)
                Dim pt20g As Point3d = PolarPoint(pt17g, 1.57079633, 0.7 * decB1veci)


                ' The right end mirrors the left across the Y axis at the same offset. Its face
                ' pt1CL1CL2–pt2CL1CL2 is 4.6 units tall (±2.3 × decB1veci), and its outline steps
                ' toward the origin at angle π.
                Dim ptCL1CL2 As Point3d = PolarPoint(RedukcijaStaticPoint, 0, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * decB1veci)
                Dim pt1CL1CL2 As Point3d = PolarPoint(ptCL1CL2, 4.71238898, 2.3 * decB1veci)
                Dim pt2CL1CL2 As Point3d = PolarPoint(pt1CL1CL2, 1.57079633, 4.6 * decB1veci)
                lnRed = New Line(pt1CL1CL2, pt2CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt3CL1CL2 As Point3d = PolarPoint(pt1CL1CL2, 3.14159265, 0.4 * decB1veci * kf1)
                lnRed = New Line(pt1CL1CL2, pt3CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt4CL1CL2 As Point3d = PolarPoint(pt3CL1CL2, 1.57079633, 0.3 * decB1veci)
                lnRed = New Line(pt3CL1CL2, pt4CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt5CL1CL2 As Point3d = PolarPoint(pt4CL1CL2, 3.14159265, 2 * decB1veci * kf1)
                lnRed = New Line(pt4CL1CL2, pt5CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                ' The 135° and 225° diagonals bring pt6CL1CL2 down to −1.6 and pt11CL1CL2 to +1.6
                ' units of the larger DN (2.3 − 0.3 − 0.4). These are the points the arms' inner
                ' ends connect to.
                Dim pt6CL1CL2 As Point3d = PolarPoint(pt5CL1CL2, 2.35619449, 0.5657 * decB1veci)
                lnRed = New Line(pt5CL1CL2, pt6CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt8CL1CL2 As Point3d = PolarPoint(pt2CL1CL2, 3.14159265, 0.4 * decB1veci * kf1)
                lnRed = New Line(pt2CL1CL2, pt8CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt9CL1CL2 As Point3d = PolarPoint(pt8CL1CL2, 4.71238898, 0.3 * decB1veci)
                lnRed = New Line(pt8CL1CL2, pt3CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt10CL1CL2 As Point3d = PolarPoint(pt9CL1CL2, 3.14159265, 2 * decB1veci * kf1)
                lnRed = New Line(pt9CL1CL2, pt10CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                Dim pt11CL1CL2 As Point3d = PolarPoint(pt10CL1CL2, 3.92699082, 0.5657 * decB1veci)
                lnRed = New Line(pt10CL1CL2, pt11CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt5CL1CL2, pt10CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt6CL1CL2, pt11CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                ' These default-colour lines run along y = 1.6 × decB1veci. pt12, on the left side
                ' of the upper arm, joins the left end, and pt7, on the right side, joins the
                ' right end.
                lnRed = New Line(pt12, pt19g)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt7, pt11CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)


                ' The lower arm repeats the upper arm mirrored through the X axis, with the π/2
                ' and 3π/2 angles swapped. Its end face lies the same dbx3 distance below the
                ' origin, and pt8T2 and pt13T2 end at y = −1.6 × decB1veci.
                Dim ptTack2 As Point3d = PolarPoint(RedukcijaStaticPoint, 4.71238898, 1.6 * decB1veci)
                Dim pt1T2 As Point3d = PolarPoint(ptTack2, 4.71238898, 4.4 * decB1manji * kf2 + 0.4 * decB1manji)
                Dim pt2T2 As Point3d = PolarPoint(pt1T2, 3.14159265, 2.3 * decB1manji)
                'pravoaonik
                Dim pt3T2 As Point3d = PolarPoint(pt2T2, 0, 4.6 * decB1manji)
                Dim pt4T2 As Point3d = PolarPoint(pt2T2, 1.57079633, 0.4 * decB1manji * kf2)
                Dim pt5T2 As Point3d = PolarPoint(pt4T2, 0, 0.3 * decB1manji)
                Dim pt6T2 As Point3d = PolarPoint(pt5T2, 1.57079633, 2 * decB1manji * kf2)
                Dim pt7T2 As Point3d = PolarPoint(pt6T2, 0.78539816, 0.5657 * decB1manji)
                Dim pt8T2 As Point3d = PolarPoint(pt7T2, 1.57079633, 2 * decB1manji * kf2)
                Dim pt9T2 As Point3d = PolarPoint(pt3T2, 1.57079633, 0.4 * decB1manji * kf2)
                Dim pt10T2 As Point3d = PolarPoint(pt9T2, 3.14159265, 0.3 * decB1manji)
                Dim pt11T2 As Point3d = PolarPoint(pt10T2, 1.57079633, 2 * decB1manji * kf2)
                Dim pt12T2 As Point3d = PolarPoint(pt11T2, 2.35619449, 0.5657 * decB1manji)
                Dim pt13T2 As Point3d = PolarPoint(pt12T2, 1.57079633, 2 * decB1manji * kf2)


                lnRed = New Line(pt2T2, pt3T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt2T2, pt4T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt3T2, pt9T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt4T2, pt9T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt5T2, pt6T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt10T2, pt11T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt6T2, pt7T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt11T2, pt12T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt6T2, pt11T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt7T2, pt12T2)
                lnRed.SetDatabaseDefaults(dbMain)
                lnRed.ColorIndex = 50
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt7T2, pt8T2)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt12T2, pt13T2)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                ' These closing segments run along y = −1.6 × decB1veci, joining the lower arm's
                ' left side to the left end and its right side to the right end.
                lnRed = New Line(pt20g, pt8T2)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)
                lnRed = New Line(pt13T2, pt6CL1CL2)
                lnRed.SetDatabaseDefaults(dbMain)
                btrRedukcija.AppendEntity(lnRed)
                tr.AddNewlyCreatedDBObject(lnRed, True)

                ' Looking the new record up by name returns the ObjectId the reference needs; the
                ' record was added earlier in this same transaction.
                Dim RedukcijaID As ObjectId = bTable(btrRedukcija.Name)
                Dim RedukcijaRef As New BlockReference(RedukcijaStaticPoint, RedukcijaID)
                ' identifikator is a module-level flag that is cleared before the drag. Only a
                ' value of 1 afterwards leads to a commit, so a value left over from an earlier
                ' placement cannot carry over.
                identifikator = 0
                RedukcijaRef.Rotation = dbRot

                Dim parameters = New insertBlock(RedukcijaRef)
                ' Drag runs the insertBlock jig on a reference that is not yet in any space. That
                ' same object, with whatever position the drag leaves on it, is what gets appended
                ' below.
                docMain.Editor.Drag(parameters)

                If identifikator = 1 Then
                    ' XData may only name an application registered in the RegAppTable, so
                    ' "ISSObjekt" is registered on first use before it is written into the buffer.
                    Dim rat As RegAppTable = tr.GetObject(dbMain.RegAppTableId, OpenMode.ForRead)
                    If Not (rat.Has("ISSObjekt")) Then
                        rat.UpgradeOpen()

                        Dim ratr As New RegAppTableRecord With {
                            .Name = "ISSObjekt"
                        }
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)

                    End If

                    ' The DN text is relabelled only when Mat_kan is "SML" or "As". Each test
                    ' names one material, so at most one line matches, and pairs not listed pass
                    ' through unchanged. For example, "110/75" with "SML" becomes "100/80", while
                    ' "110/75" with any other material stays "110/75".
                    Dim strDNtoXdata As String = strdn


                    If strdn = "75/75" And Mat_kan = "SML" Then strDNtoXdata = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strDNtoXdata = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strDNtoXdata = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then strDNtoXdata = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strDNtoXdata = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strDNtoXdata = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strDNtoXdata = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strDNtoXdata = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strDNtoXdata = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strDNtoXdata = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strDNtoXdata = "200/150"
                    ' The "As" table differs from the "SML" table for several pairs, e.g. "75/50"
                    ' becomes "70/56" here but "80/50" above.
                    If strdn = "50/50" And Mat_kan = "As" Then strDNtoXdata = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strDNtoXdata = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strDNtoXdata = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strDNtoXdata = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then strDNtoXdata = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strDNtoXdata = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strDNtoXdata = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strDNtoXdata = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strDNtoXdata = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strDNtoXdata = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strDNtoXdata = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strDNtoXdata = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strDNtoXdata = "200/150"

                    Dim dbx1 As Double
                    Dim dby1 As Double
                    Dim dbx2 As Double
                    Dim dby2 As Double
                    Dim dbx3 As Double
                    Dim dby3 As Double

                    ' dbx1/dby1 and dbx2/dby2 use identical expressions. dbx3 equals the distance
                    ' from the origin to each Y-axis end face. With DN 110/75 and kf2 = 1, dbx3 =
                    ' 5.5 + 10.3125 + 0.9375 = 16.75 and dby3 = 5.625 + 0.9375 = 6.5625.
                    dbx1 = 1.6 * decB1manji + (4.4 - kfb1) * decB1veci * kf1 + 0.4 * decB1veci
                    dby1 = 2.4 * decB1veci * kf1 + 0.4 * decB1veci
                    dbx2 = 1.6 * decB1manji + (4.4 - kfb1) * decB1veci * kf1 + 0.4 * decB1veci
                    dby2 = 2.4 * decB1veci * kf1 + 0.4 * decB1veci
                    dbx3 = 1.6 * decB1veci + 4.4 * decB1manji * kf2 + 0.4 * decB1manji
                    dby3 = 2.4 * decB1manji * kf2 + 0.4 * decB1manji


                    Dim rbXdata As ResultBuffer

                    ' Sixteen entries, indices 0 to 15. Code 1001 opens the group with the
                    ' registered application name, and each following entry is a 1000 string.
                    ' Entries carry no keys, so a value's meaning comes only from its slot.
                    Dim rbbXdata(15) As TypedValue

                    rbbXdata.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    ' ToString uses the current culture, so the decimal separator inside these
                    ' "x;y" strings depends on the machine's regional settings, while ';' stays
                    ' the pair separator.
                    rbbXdata.SetValue(New TypedValue(1000, dbx1.ToString() & ";" & dby1.ToString()), 1)
                    rbbXdata.SetValue(New TypedValue(1000, dbx3.ToString() & ";" & dby3.ToString()), 2)
                    ' Slots 1 to 6 alternate between computed pairs and literal "0;0". Slots 1 and
                    ' 4 hold the identical X-axis pair, slots 2 and 6 the Y-axis pair, and slots 3
                    ' and 5 zeros.
                    rbbXdata.SetValue(New TypedValue(1000, "0;0"), 3)
                    rbbXdata.SetValue(New TypedValue(1000, dbx2.ToString() & ";" & dby2.ToString()), 4)
                    rbbXdata.SetValue(New TypedValue(1000, "0;0"), 5)
                    rbbXdata.SetValue(New TypedValue(1000, dbx3.ToString() & ";" & dby3.ToString()), 6)
                    ' Slots 7 to 15 hold text: the relabelled DN with a "DN " prefix, the
                    ' module-level Tip_kan, Mat_kan and Pro_kan, and fixed markers.
                    rbbXdata.SetValue(New TypedValue(1000, "DN " & strDNtoXdata), 7)
                    rbbXdata.SetValue(New TypedValue(1000, Tip_kan), 8)
                    rbbXdata.SetValue(New TypedValue(1000, Mat_kan), 9)
                    rbbXdata.SetValue(New TypedValue(1000, Pro_kan), 10)
                    rbbXdata.SetValue(New TypedValue(1000, "DR90"), 11)
                    rbbXdata.SetValue(New TypedValue(1000, "ISSOdb90_"), 12)
                    rbbXdata.SetValue(New TypedValue(1000, "0"), 13)
                    rbbXdata.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    rbbXdata.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    rbXdata = New ResultBuffer(rbbXdata)
                    RedukcijaRef.XData = rbXdata
                    ' X and Y keep the dragged position while Z is forced to 0, so the fitting
                    ' always lies in the XY plane.
                    RedukcijaRef.Position = New Point3d(RedukcijaRef.Position.X, RedukcijaRef.Position.Y, 0)

                    ' Database defaults are applied first so that the layer named by strLejer
                    ' overrides the current layer.
                    RedukcijaRef.SetDatabaseDefaults(dbMain)
                    RedukcijaRef.Layer = strLejer
                    ' Model space is opened for write only after the placement has been accepted.
                    Dim btr As BlockTableRecord = tr.GetObject(bTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr.Origin = RedukcijaStaticPoint
                    btr.AppendEntity(RedukcijaRef)
                    tr.AddNewlyCreatedDBObject(RedukcijaRef, True)


                    rat.Dispose()

                    ' Committing keeps the new definition, the registered application and the
                    ' reference together. Exit Sub skips the rest of the method, and End Using
                    ' still runs on the way out.
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                Else
                    ' A reference never appended to a database has to be disposed here. Because
                    ' the transaction then ends uncommitted, the definition built above is
                    ' discarded too, and the next call draws it again.
                    RedukcijaRef.Dispose()
                End If

            Else
                ' Because the existing definition is reused as it stands, a change to the drawing
                ' code above only reaches drawings that do not yet contain a block with this name.
                Dim strImeBloka As String = "ISSOdb90_REAL" & imeLejera & strBlockName
                Dim RedukcijaID As ObjectId = bTable(strImeBloka)
                Dim RedukcijaRef As New BlockReference(RedukcijaStaticPoint, RedukcijaID)
                ' From here on, the drag, XData and insert steps match the first branch, except
                ' that model space's Origin is not set.
                identifikator = 0
                RedukcijaRef.Rotation = dbRot

                Dim parameters = New insertBlock(RedukcijaRef)
                docMain.Editor.Drag(parameters)

                If identifikator = 1 Then
                    Dim rat As RegAppTable = tr.GetObject(dbMain.RegAppTableId, OpenMode.ForRead)
                    If Not (rat.Has("ISSObjekt")) Then
                        rat.UpgradeOpen()

                        Dim ratr As New RegAppTableRecord With {
                            .Name = "ISSObjekt"
                        }
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)

                    End If

                    ' This is the same relabelling table as in the first branch; an edit must be
                    ' made in both copies to keep the stored DN text consistent.
                    Dim strDNtoXdata As String = strdn


                    If strdn = "75/75" And Mat_kan = "SML" Then strDNtoXdata = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strDNtoXdata = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strDNtoXdata = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then strDNtoXdata = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strDNtoXdata = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strDNtoXdata = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strDNtoXdata = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strDNtoXdata = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strDNtoXdata = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strDNtoXdata = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strDNtoXdata = "200/150"
                    If strdn = "50/50" And Mat_kan = "As" Then strDNtoXdata = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strDNtoXdata = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strDNtoXdata = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strDNtoXdata = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then strDNtoXdata = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strDNtoXdata = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strDNtoXdata = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strDNtoXdata = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strDNtoXdata = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strDNtoXdata = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strDNtoXdata = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strDNtoXdata = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strDNtoXdata = "200/150"

                    Dim dbx1 As Double
                    Dim dby1 As Double
                    Dim dbx2 As Double
                    Dim dby2 As Double
                    Dim dbx3 As Double
                    Dim dby3 As Double

                    dbx1 = 1.6 * decB1manji + (4.4 - kfb1) * decB1veci * kf1 + 0.4 * decB1veci
                    dby1 = 2.4 * decB1veci * kf1 + 0.4 * decB1veci
                    dbx2 = 1.6 * decB1manji + (4.4 - kfb1) * decB1veci * kf1 + 0.4 * decB1veci
                    dby2 = 2.4 * decB1veci * kf1 + 0.4 * decB1veci
                    dbx3 = 1.6 * decB1veci + 4.4 * decB1manji * kf2 + 0.4 * decB1manji
                    dby3 = 2.4 * decB1manji * kf2 + 0.4 * decB1manji


                    Dim rbXdata As ResultBuffer

                    Dim rbbXdata(15) As TypedValue

                    rbbXdata.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    rbbXdata.SetValue(New TypedValue(1000, dbx1.ToString() & ";" & dby1.ToString()), 1)
                    rbbXdata.SetValue(New TypedValue(1000, dbx3.ToString() & ";" & dby3.ToString()), 2)
                    rbbXdata.SetValue(New TypedValue(1000, "0;0"), 3)
                    rbbXdata.SetValue(New TypedValue(1000, dbx2.ToString() & ";" & dby2.ToString()), 4)
                    rbbXdata.SetValue(New TypedValue(1000, "0;0"), 5)
                    rbbXdata.SetValue(New TypedValue(1000, dbx3.ToString() & ";" & dby3.ToString()), 6)
                    rbbXdata.SetValue(New TypedValue(1000, "DN " & strDNtoXdata), 7)
                    rbbXdata.SetValue(New TypedValue(1000, Tip_kan), 8)
                    rbbXdata.SetValue(New TypedValue(1000, Mat_kan), 9)
                    rbbXdata.SetValue(New TypedValue(1000, Pro_kan), 10)
                    rbbXdata.SetValue(New TypedValue(1000, "DR90"), 11)
                    rbbXdata.SetValue(New TypedValue(1000, "ISSOdb90_"), 12)
                    rbbXdata.SetValue(New TypedValue(1000, "0"), 13)
                    rbbXdata.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    rbbXdata.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    rbXdata = New ResultBuffer(rbbXdata)
                    RedukcijaRef.XData = rbXdata
                    RedukcijaRef.Position = New Point3d(RedukcijaRef.Position.X, RedukcijaRef.Position.Y, 0)

                    RedukcijaRef.SetDatabaseDefaults(dbMain)
                    RedukcijaRef.Layer = strLejer
                    ' The model-space record is opened for write and cast in one expression, and
                    ' the reference is registered with the transaction right after it is appended.
                    CType(tr.GetObject(bTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(RedukcijaRef)
                    tr.AddNewlyCreatedDBObject(RedukcijaRef, True)


                    rat.Dispose()

                    ' Commit is the only path that keeps the reference; without it, End Using
                    ' aborts the transaction.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' On this path nothing has been added to the database, so disposing the unused
                    ' reference is the only cleanup needed.
                    RedukcijaRef.Dispose()
                End If
            End If
        End Using

    End Sub

End Module
