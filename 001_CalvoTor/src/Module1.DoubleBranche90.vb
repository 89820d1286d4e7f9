Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' Draws a cross-shaped fitting: a main run along the block's X axis sized from decDNveci, and
    ''' two opposite branches along ±Y sized from decDNmanji, all centred on pt0. It builds the
    ''' block definition only when its name is missing, then lets the user drag one reference. On
    ''' acceptance it tags that reference with XData and appends it to model space in the same
    ''' transaction. Besides its arguments it reads kf1, kf2, kfb1, kDNveci, kDNmanji, Mat_kan,
    ''' Tip_kan, Pro_kan and identifikator, so their values at call time affect both geometry and
    ''' tags.
    ''' </summary>
    Public Sub DoubleBranche90(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        ' Works on whichever drawing is active when the call is made.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        ' SetDatabaseDefaults below takes layer, linetype and the other entity defaults from this
        ' database, so each new line picks up the active drawing's current settings.
        Dim acCurDb As Database = acDoc.Database

        ' Only DN(0) and DN(1) are read, and only to build the block-name suffix. The numeric
        ' sizes come from decDNveci and decDNmanji, so nothing here checks that the text and the
        ' integers agree.
        Dim DN As String()

        ' strdn must contain at least one "/". Without one, DN(1) raises IndexOutOfRangeException.
        ' Text after a second "/" is ignored.
        DN = strdn.Split("/")

        ' Both parts are joined without a separator to form the block-name suffix, e.g. "110/75"
        ' gives "11075".
        Dim strdn1 As String = DN(0) + DN(1)

        ' Integer operands with "/" give a Double, so nothing is truncated. Example: 110 / 32 =
        ' 3.4375 and 75 / 32 = 2.34375.
        Dim decDNveciJD As Double = decDNveci / 32

        Dim decDia As Double = decDNveci / decDNmanji

        ' Every branch length below is a multiple of decDNmanjiJD. With decDNmanji = 0 it is 0, so
        ' every branch offset collapses to its start point; these Double divisions raise no
        ' exception.
        Dim decDNmanjiJD As Double = decDNmanji / 32

        ' pt0 is the definition's base point and the centre of the cross. Both branches start 1.6
        ' × decDNveciJD above and below it, and the main-run ends sit symmetrically left and
        ' right, so the placed reference's position is the junction centre.
        Dim pt0 As Point3d = New Point3d(0, 0, 0)

        ' The drag runs while this transaction is still open. Every database change of one call
        ' belongs to it: the block definition, the RegApp record and the placed reference.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            ' Opened for read; the first branch upgrades it to write only when a new definition
            ' must be added.
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' The definition is built only when no block of this name exists. Later calls reuse
            ' it, so geometry changes below do not reach drawings that already hold a block with
            ' the same name. In this branch the new definition and the placed reference share one
            ' transaction. If placement is not accepted, nothing is committed and the new
            ' definition is discarded along with it.
            If acBlkTbl.Has("ISSOdb90_REAL" + imeLejera + strdn1) = False Then
                ' Add requires the table to be open for write, so the read-only handle from
                ' GetObject is upgraded here before the new record is built.
                acBlkTbl.UpgradeOpen()
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = New BlockTableRecord()
                ' The name carries imeLejera and the size suffix but none of kf1, kf2 or kfb1. A
                ' definition built once under one set of those values is therefore reused by later
                ' calls that have different values.
                acBlkTblRec.Name = "ISSOdb90_REAL" + imeLejera + strdn1

                Dim pt1 As Point3d
                ' The angle literals are π/2, 0, π, 3π/2, 5π/4, 7π/4, π/4 and 3π/4 to eight
                ' decimals. 1.6 × decDNveciJD is half the 3.2 × decDNveciJD width drawn between
                ' ptA and pt17, so the branch starts at the main run's edge (5.5 for DN 110).
                pt1 = PolarPoint(pt0, 1.57079633, 1.6 * decDNveciJD)

                Dim pt2 As Point3d
                ' The branch length from pt1 to its outer end is 4.4·kf2 + 0.4 branch units. With
                ' decDNmanjiJD = 2.34375 and kf2 = 1 that is 10.3125 + 0.9375 = 11.25.
                pt2 = PolarPoint(pt1, 1.57079633, (4.4 * decDNmanjiJD * kf2) + (0.4 * decDNmanjiJD))

                Dim pt3 As Point3d
                ' ptL1 and ptL2 sit ±2.3 × decDNmanjiJD from the branch axis (4.6 wide). pt6/pt11
                ' step in to ±2.0, and pt8/pt13 to ±1.6, leaving a 3.2-wide branch.
                pt3 = PolarPoint(pt2, 0, 2.3 * decDNmanjiJD)
                Dim ptL1 As Point3d = pt3

                Dim pt4 As Point3d
                ' pt4 is reached from ptL1 by going back 4.6 units, which lands at −2.3 ×
                ' decDNmanjiJD, the mirror of ptL1 about the branch axis.
                pt4 = PolarPoint(ptL1, 3.14159265, 4.6 * decDNmanjiJD)
                Dim ptL2 As Point3d = pt4

                Dim pt5 As Point3d
                ' The right-hand profile walks down from ptL1: 0.4·kf2 down to pt5, 0.3 inward to
                ' pt6, 2·kf2 down to pt7, the chamfer to pt8, then 2·kf2 down to pt9.
                pt5 = PolarPoint(ptL1, 4.71238898, 0.4 * decDNmanjiJD * kf2)

                Dim pt6 As Point3d
                pt6 = PolarPoint(pt5, 3.14159265, 0.3 * decDNmanjiJD)

                Dim pt7 As Point3d
                pt7 = PolarPoint(pt6, 4.71238898, 2 * decDNmanjiJD * kf2)

                Dim pt8 As Point3d
                ' 0.5657 ≈ 0.4 × √2, so a 45° step of that length moves 0.4 × decDNmanjiJD along
                ' each axis.
                pt8 = PolarPoint(pt7, 3.92699082, 0.5657 * decDNmanjiJD)

                ' The downward steps from pt2 sum to 0.4·kf2 + 2·kf2 + 0.4 + 2·kf2 = 4.4·kf2 + 0.4
                ' branch units, exactly the length added between pt1 and pt2. So pt9 lands at y =
                ' 1.6 × decDNveciJD, on the main run's upper edge. For 110/75 with kf2 = 1: 16.75
                ' − 0.9375 − 4.6875 − 0.9375 − 4.6875 = 5.5.
                Dim pt9 As Point3d
                pt9 = PolarPoint(pt8, 4.71238898, 2 * decDNmanjiJD * kf2)

                Dim pt10 As Point3d
                ' The left-hand profile pt10 to pt14 repeats pt5 to pt9 with every horizontal step
                ' reversed, so each left point is the x-mirror of its right partner.
                pt10 = PolarPoint(ptL2, 4.71238898, 0.4 * decDNmanjiJD * kf2)

                Dim pt11 As Point3d
                pt11 = PolarPoint(pt10, 0, 0.3 * decDNmanjiJD)

                Dim pt12 As Point3d
                pt12 = PolarPoint(pt11, 4.71238898, 2 * decDNmanjiJD * kf2)

                Dim pt13 As Point3d
                ' 5π/4 at pt8 and 7π/4 here both point downward, one leaning left and one right,
                ' so the two chamfers narrow the branch from ±2.0 to ±1.6 units symmetrically.
                pt13 = PolarPoint(pt12, 5.49778714, 0.5657 * decDNmanjiJD)

                Dim pt14 As Point3d
                pt14 = PolarPoint(pt13, 4.71238898, 2 * decDNmanjiJD * kf2)

                ' ptL1–ptL2 is the branch's outer end face, 4.6 × decDNmanjiJD wide.
                Dim acLine As Line
                acLine = New Line(ptL1, ptL2)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptL1, pt5)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptL2, pt10)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' pt5–pt10 closes the 0.4·kf2-deep rim that hangs below the end face from ptL1 and
                ' ptL2.
                acLine = New Line(pt5, pt10)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt6, pt7)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt11, pt12)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt7, pt8)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt12, pt13)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' pt7–pt12 and pt8–pt13 are cross lines across the branch where each chamfer
                ' starts and ends.
                acLine = New Line(pt7, pt12)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt8, pt13)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' Lines drawn without ColorIndex keep the database's current color instead of 50.
                ' This applies here, at pt13–pt14, and to the connecting lines further down.
                acLine = New Line(pt8, pt9)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt13, pt14)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                Dim pt15 As Point3d
                ' pt15 and pt18 lie on opposite sides of pt0 at the same distance, so the left and
                ' right main-run ends are symmetric about the insertion point.
                pt15 = PolarPoint(pt0, 3.14159265, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * decDNveciJD))

                Dim pt16 As Point3d
                ' ptA sits 1.6 × decDNveciJD below pt15 and is the lower corner of the left outer
                ' face.
                pt16 = PolarPoint(pt15, 4.71238898, 1.6 * decDNveciJD)
                Dim ptA As Point3d = pt16

                Dim pt17 As Point3d
                pt17 = PolarPoint(ptA, 1.57079633, 3.2 * decDNveciJD)

                ' The left end is narrowest at its outer face: 3.2 units here, widening through
                ' the chamfers to 4.0 and then to 4.6 further in. The right end, by contrast, is
                ' 4.6 units wide at pt19–ptL.
                acLine = New Line(ptA, pt17)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptB As Point3d
                ' The 7π/4 step moves 0.4 units right and 0.4 down, so ptB is at y = −2.0 ×
                ' decDNveciJD. ptF mirrors it at +2.0 through the π/4 step.
                ptB = PolarPoint(ptA, 5.49778714, 0.5657 * decDNveciJD)

                acLine = New Line(ptA, ptB)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptC As Point3d
                ptC = PolarPoint(ptB, 0, 2 * decDNveciJD * kf1)

                acLine = New Line(ptB, ptC)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptD As Point3d
                ' ptD drops 0.3 units to y = −2.3 × decDNveciJD, the outer width of the left
                ' socket. ptH rises to +2.3 in the same way.
                ptD = PolarPoint(ptC, 4.71238898, 0.3 * decDNveciJD)

                acLine = New Line(ptC, ptD)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptE As Point3d
                ' ptE ends the left socket at x = pt15.X + (0.4 + 2.4·kf1) × decDNveciJD. That is
                ' the sum of the 0.4 chamfer, the 2·kf1 run and this 0.4·kf1 step.
                ptE = PolarPoint(ptD, 0, 0.4 * decDNveciJD * kf1)

                acLine = New Line(ptD, ptE)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptF As Point3d
                ptF = PolarPoint(pt17, 0.78539816, 0.5657 * decDNveciJD)

                acLine = New Line(pt17, ptF)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptG As Point3d
                ptG = PolarPoint(ptF, 0, 2 * decDNveciJD * kf1)

                acLine = New Line(ptF, ptG)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptH As Point3d
                ptH = PolarPoint(ptG, 1.57079633, 0.3 * decDNveciJD)

                acLine = New Line(ptG, ptH)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptI As Point3d
                ptI = PolarPoint(ptH, 0, 0.4 * decDNveciJD * kf1)

                acLine = New Line(ptH, ptI)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' ptD–ptH spans the full 4.6 units at the step and ptB–ptF the 4.0-unit chamfer
                ' end. Together with ptE–ptI they draw three cross lines across the left socket.
                acLine = New Line(ptD, ptH)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptB, ptF)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptE, ptI)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptJ As Point3d
                ' ptJ and ptK come back 0.7 units from ptI and ptE, i.e. from ±2.3 to ±1.6 ×
                ' decDNveciJD, the main run's pipe edges. For DN 110: 7.90625 − 2.40625 = 5.5.
                ptJ = PolarPoint(ptI, 4.71238898, 0.7 * decDNveciJD)

                Dim ptK As Point3d
                ptK = PolarPoint(ptE, 1.57079633, 0.7 * decDNveciJD)

                Dim pt18 As Point3d
                pt18 = PolarPoint(pt0, 0, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * decDNveciJD))

                Dim pt19 As Point3d
                ' The right end starts at its widest: pt19 is 2.3 units below pt18 and ptL 4.6
                ' above pt19, so pt19–ptL is 4.6 × decDNveciJD wide.
                pt19 = PolarPoint(pt18, 4.71238898, 2.3 * decDNveciJD)

                Dim ptL As Point3d
                ptL = PolarPoint(pt19, 1.57079633, 4.6 * decDNveciJD)

                acLine = New Line(pt19, ptL)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptM As Point3d
                ' From pt19 the right profile goes 0.4·kf1 inward to ptM, up 0.3 to ptN at −2.0,
                ' 2·kf1 further in to ptO, then takes the 3π/4 chamfer to ptP at −1.6 units. ptQ
                ' to ptT repeat this along the upper edge.
                ptM = PolarPoint(pt19, 3.14159265, 0.4 * decDNveciJD * kf1)

                acLine = New Line(pt19, ptM)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptN As Point3d
                ptN = PolarPoint(ptM, 1.57079633, 0.3 * decDNveciJD)

                acLine = New Line(ptM, ptN)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptO As Point3d
                ptO = PolarPoint(ptN, 3.14159265, 2 * decDNveciJD * kf1)

                acLine = New Line(ptN, ptO)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptP As Point3d
                ptP = PolarPoint(ptO, 2.35619449, 0.5657 * decDNveciJD)

                acLine = New Line(ptO, ptP)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptQ As Point3d
                ptQ = PolarPoint(ptL, 3.14159265, 0.4 * decDNveciJD * kf1)

                acLine = New Line(ptL, ptQ)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptR As Point3d
                ptR = PolarPoint(ptQ, 4.71238898, 0.3 * decDNveciJD)

                ' ptQ–ptM runs the whole 4.6 units at x = pt18.X − 0.4·kf1 × decDNveciJD. The
                ' 0.3-unit step from ptQ to ptR has no line of its own but lies on this one.
                acLine = New Line(ptQ, ptM)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptS As Point3d
                ptS = PolarPoint(ptR, 3.14159265, 2 * decDNveciJD * kf1)

                acLine = New Line(ptR, ptS)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim ptT As Point3d
                ptT = PolarPoint(ptS, 3.92699082, 0.5657 * decDNveciJD)

                acLine = New Line(ptS, ptT)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptO, ptS)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' ptP–ptT is the inner face of the right end at ±1.6 units, where pt9–ptT and
                ' pt33–ptP join it. Its distance from pt19–ptL is 2.4·kf1 + 0.4 units, the value
                ' stored as data2.
                acLine = New Line(ptP, ptT)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' These two lines join the upper branch's edges to the main-run ends. ptK–pt28 and
                ' pt33–ptP below do the same for the lower branch.
                acLine = New Line(pt14, ptJ)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                ' pt9 and ptT both lie at y = 1.6 × decDNveciJD, so this line runs horizontally
                ' along the main run's upper edge between the branch and the right end.
                acLine = New Line(pt9, ptT)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                ' The lower branch is the upper one turned 180° about pt0: same distances with
                ' every angle shifted by π, so pt20 to pt33 correspond to pt1 to pt14.
                Dim pt20 As Point3d
                pt20 = PolarPoint(pt0, 4.71238898, 1.6 * decDNveciJD)

                Dim pt21 As Point3d
                ' pt21 goes the same 4.4·kf2 + 0.4 branch units below pt20 as pt2 goes above pt1,
                ' so the lower branch has the same length as the upper.
                pt21 = PolarPoint(pt20, 4.71238898, (4.4 * decDNmanjiJD * kf2) + (0.4 * decDNmanjiJD))

                Dim pt22 As Point3d
                pt22 = PolarPoint(pt21, 3.14159265, 2.3 * decDNmanjiJD)
                Dim ptL3 As Point3d = pt22

                Dim pt23 As Point3d
                pt23 = PolarPoint(ptL3, 0, 4.6 * decDNmanjiJD)
                Dim ptL4 As Point3d = pt23

                Dim pt24 As Point3d
                pt24 = PolarPoint(ptL3, 1.57079633, 0.4 * decDNmanjiJD * kf2)

                Dim pt25 As Point3d
                pt25 = PolarPoint(pt24, 0, 0.3 * decDNmanjiJD)

                Dim pt26 As Point3d
                pt26 = PolarPoint(pt25, 1.57079633, 2 * decDNmanjiJD * kf2)

                Dim pt27 As Point3d
                ' π/4 here and 3π/4 at pt32 are the lower-branch counterparts of 5π/4 and 7π/4
                ' above. Each chamfer runs upward and inward, from ±2.0 to ±1.6 branch units.
                pt27 = PolarPoint(pt26, 0.78539816, 0.5657 * decDNmanjiJD)

                Dim pt28 As Point3d
                pt28 = PolarPoint(pt27, 1.57079633, 2 * decDNmanjiJD * kf2)

                Dim pt29 As Point3d
                pt29 = PolarPoint(ptL4, 1.57079633, 0.4 * decDNmanjiJD * kf2)

                Dim pt30 As Point3d
                pt30 = PolarPoint(pt29, 3.14159265, 0.3 * decDNmanjiJD)

                Dim pt31 As Point3d
                pt31 = PolarPoint(pt30, 1.57079633, 2 * decDNmanjiJD * kf2)

                Dim pt32 As Point3d
                pt32 = PolarPoint(pt31, 2.35619449, 0.5657 * decDNmanjiJD)

                Dim pt33 As Point3d
                ' As with pt9, the upward steps cancel the drop to pt21, so pt28 and pt33 land on
                ' y = −1.6 × decDNveciJD, where ptK–pt28 and pt33–ptP meet them.
                pt33 = PolarPoint(pt32, 1.57079633, 2 * decDNmanjiJD * kf2)

                acLine = New Line(ptL3, ptL4)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptL3, pt24)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptL4, pt29)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt24, pt29)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt25, pt26)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt30, pt31)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt26, pt27)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt31, pt32)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt26, pt31)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt27, pt32)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt27, pt28)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt32, pt33)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptK, pt28)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(pt33, ptP)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                ' Placed references cannot be exploded, so each fitting stays one reference
                ' carrying its XData.
                acBlkTblRec.Explodable = False
                ' Add places the record in the table, and AddNewlyCreatedDBObject then hands it to
                ' the transaction. It is written on Commit and thrown away if the Using block ends
                ' without one.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                Dim BtrId As ObjectId
                ' The lookup by name succeeds because Add has already entered the record under
                ' that name in this transaction.
                BtrId = acBlkTbl(acBlkTblRec.Name)

                Dim acBlkRef As BlockReference
                ' The reference starts at pt0 in world coordinates and points at the new
                ' definition.
                acBlkRef = New BlockReference(pt0, BtrId)
                ' identifikator is cleared before the drag, so a 1 left over from an earlier call
                ' is not read as acceptance.
                identifikator = 0
                ' BlockReference.Rotation is in radians, so dbRot is taken as radians.
                acBlkRef.Rotation = dbRot

                ' The jig wraps this same reference object, so the reference that is later tagged
                ' and appended is the one the drag worked on.
                Dim acJig As New insertBlock(acBlkRef)
                Dim acDocEd As Editor = acDoc.Editor

                Dim acDragStatus As PromptStatus
                ' The returned status is kept, but the branch below is chosen by identifikator,
                ' which this method itself only ever sets to 0.
                acDragStatus = acDocEd.Drag(acJig).Status

                ' The reference is added and the transaction committed only when identifikator is
                ' 1 after the drag. For any other value the Using block ends without Commit, and
                ' every change made inside it is rolled back.
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    ' Opened for read first; it is upgraded to write only when the name must be
                    ' added.
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    ' The application name must exist in the RegApp table before XData naming it
                    ' is attached. It is added once per drawing and reused afterwards.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord()

                        acRegAppTblRec.Name = "ISSObjekt"

                        acRegAppTbl.Add(acRegAppTblRec)
                        ' Registering the new record with the transaction ties it to the same
                        ' Commit as the reference. Without acceptance of the drag this record is
                        ' never created.
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim dn90 As String
                    ' dn90 starts as the unchanged strdn, so the label falls back to the input
                    ' text.
                    dn90 = strdn
                    ' Only the "SML" and "As" materials relabel sizes. Any other material, or a
                    ' pair not listed, keeps strdn unchanged. Matching is an exact string compare,
                    ' so "110/75" matches but "110 / 75" does not. Each pair appears at most once
                    ' per material, so at most one assignment fires.
                    If strdn = "75/75" And Mat_kan = "SML" Then dn90 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then dn90 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then dn90 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then dn90 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then dn90 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then dn90 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then dn90 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then dn90 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then dn90 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then dn90 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then dn90 = "200/150"

                    ' The "As" list differs from the "SML" one for the same input: "75/75" becomes
                    ' "70/70" here but "80/80" there. It also covers "50/50" and "50/32", which
                    ' the "SML" list does not.
                    If strdn = "50/50" And Mat_kan = "As" Then dn90 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then dn90 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then dn90 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then dn90 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then dn90 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then dn90 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then dn90 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then dn90 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then dn90 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then dn90 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then dn90 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then dn90 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then dn90 = "200/150"

                    ' data1/data2 and data3/data4 use the same formulas, so both main-run slots
                    ' carry the same pair. data5 equals the distance from pt0 to pt2, the end of
                    ' the upper branch. Example with decDNveci = 110, decDNmanji = 75 and kf2 = 1:
                    ' decDNveciJD = 3.4375, decDNmanjiJD = 2.34375, data5 = 5.5 + 10.3125 + 0.9375
                    ' = 16.75, data6 = 5.625 + 0.9375 = 6.5625.
                    Dim data1 As Double = (1.6 * decDNmanjiJD) + ((4.4 - kfb1) * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    ' data2 equals the main run's socket depth: the x-distance from the right face
                    ' pt19–ptL to ptP–ptT, or from ptA–pt17 to ptE–ptI. With decDNveciJD = 3.4375
                    ' and kf1 = 1 it is 8.25 + 1.375 = 9.625.
                    Dim data2 As Double = (2.4 * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    ' Example with decDNmanjiJD = 2.34375, decDNveciJD = 3.4375, kf1 = 1 and kfb1
                    ' = 0: data1 = 3.75 + 15.125 + 1.375 = 20.25.
                    Dim data3 As Double = (1.6 * decDNmanjiJD) + ((4.4 - kfb1) * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    Dim data4 As Double = (2.4 * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    Dim data5 As Double = (1.6 * decDNveciJD) + ((4.4 * decDNmanjiJD) * kf2) + (0.4 * decDNmanjiJD)
                    ' data6 is the same depth for a branch: the distance from the outer face
                    ' ptL1–ptL2 down to pt8–pt13, which is 0.4·kf2 + 2·kf2 + 0.4 branch units.
                    Dim data6 As Double = (2.4 * decDNmanjiJD * kf2) + (0.4 * decDNmanjiJD)
                    ' XData is read by position. Slot 0 is the registered application name (code
                    ' 1001). Slots 1 to 6 hold "a;b" offset pairs, 7 the size label, 8 to 10
                    ' Tip_kan, Mat_kan and Pro_kan, and 11 to 15 fixed tags. Reordering or
                    ' inserting entries shifts every later index. The array is sized 16 (indices 0
                    ' to 15), so a new entry also needs a larger bound.
                    Dim xdataValues() As TypedValue = New TypedValue(15) {}
                    xdataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    ' Double.ToString follows the current culture, so the decimal separator
                    ' depends on machine settings (for example "6,4375" under a comma locale). The
                    ' ";" keeps the two numbers separable either way.
                    xdataValues.SetValue(New TypedValue(1000, data1.ToString + ";" + data2.ToString), 1)
                    ' Slot 6 repeats this branch pair, and slots 3 and 5 between them hold the
                    ' fixed text "0;0".
                    xdataValues.SetValue(New TypedValue(1000, data5.ToString + ";" + data6.ToString), 2)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 3)
                    xdataValues.SetValue(New TypedValue(1000, data3.ToString + ";" + data4.ToString), 4)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 5)
                    xdataValues.SetValue(New TypedValue(1000, data5.ToString + ";" + data6.ToString), 6)
                    ' The label is "DN " plus the possibly relabelled size. For example, "110/75"
                    ' gives "DN 100/80" with Mat_kan "SML", and "DN 110/75" for a material other
                    ' than "SML" or "As".
                    xdataValues.SetValue(New TypedValue(1000, "DN " + dn90), 7)
                    ' Slots 8 to 10 copy Tip_kan, Mat_kan and Pro_kan as they stand when the drag
                    ' is accepted.
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "DR90"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOdb90_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    ' The ResultBuffer is built from all 16 entries in array order, which is the
                    ' order readers see.
                    Dim RB As ResultBuffer = New ResultBuffer(xdataValues)

                    acBlkRef.XData = RB
                    ' Z is forced to 0, so the fitting lies in the XY plane whatever elevation the
                    ' drag produced.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                    Dim acBlkTblRec3 As BlockTableRecord
                    ' Model space must be open for write before AppendEntity. Item only reads the
                    ' record's id from the block table.
                    acBlkTblRec3 = acTrans.GetObject(acBlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' Only this branch sets model space's Origin to pt0 before appending.
                    acBlkTblRec3.Origin = pt0
                    ' AppendEntity gives the reference its place in model space, and
                    ' AddNewlyCreatedDBObject registers it with the transaction. Both are needed
                    ' before Commit for the reference to persist.
                    acBlkTblRec3.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()
                    ' Commit writes the new definition, any new RegApp record and the reference
                    ' together.
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' The reference was never appended, so the database does not own it and it is
                    ' released here. The open transaction then ends uncommitted with the Using
                    ' block.
                    acBlkRef.Dispose()
                End If
            Else
                ' Same placement and tagging as above, against the existing definition with its
                ' original geometry.
                Dim strBlockName As String
                ' Built from the same expression tested by Has, so the indexer below finds the
                ' existing record.
                strBlockName = "ISSOdb90_REAL" + imeLejera + strdn1

                Dim BtrId As ObjectId
                BtrId = acBlkTbl(strBlockName)

                Dim acBlkRef As BlockReference
                acBlkRef = New BlockReference(pt0, BtrId)
                ' Same reset as in the first branch. The existing definition is not reopened, so
                ' its geometry is used as stored.
                identifikator = 0
                acBlkRef.Rotation = dbRot

                Dim acJig As New insertBlock(acBlkRef)
                Dim acDocEd As Editor = acDoc.Editor

                Dim acDragStatus As PromptStatus
                acDragStatus = acDocEd.Drag(acJig).Status

                ' Here only the RegApp record and the reference can be added. The definition
                ' already exists, so a refused drag leaves the drawing unchanged.
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord()

                        acRegAppTblRec.Name = "ISSObjekt"

                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim dn90 As String
                    dn90 = strdn
                    ' Same relabelling table as in the first branch. A pair added to one copy has
                    ' to be added to the other, or the two paths label the same size differently.
                    If strdn = "75/75" And Mat_kan = "SML" Then dn90 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then dn90 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then dn90 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then dn90 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then dn90 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then dn90 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then dn90 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then dn90 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then dn90 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then dn90 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then dn90 = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then dn90 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then dn90 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then dn90 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then dn90 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then dn90 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then dn90 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then dn90 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then dn90 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then dn90 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then dn90 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then dn90 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then dn90 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then dn90 = "200/150"

                    ' Same formulas as in the first branch, computed from the current kf1, kf2 and
                    ' kfb1. These may differ from the values in force when the stored definition
                    ' was drawn.
                    Dim data1 As Double = (1.6 * decDNmanjiJD) + ((4.4 - kfb1) * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    Dim data2 As Double = (2.4 * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    Dim data3 As Double = (1.6 * decDNmanjiJD) + ((4.4 - kfb1) * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    Dim data4 As Double = (2.4 * decDNveciJD * kf1) + (0.4 * decDNveciJD)
                    Dim data5 As Double = (1.6 * decDNveciJD) + ((4.4 * decDNmanjiJD) * kf2) + (0.4 * decDNmanjiJD)
                    Dim data6 As Double = (2.4 * decDNmanjiJD * kf2) + (0.4 * decDNmanjiJD)
                    Dim xdataValues() As TypedValue = New TypedValue(15) {}
                    ' Same 16-slot layout as the first branch. Readers find fields by index, so
                    ' the two copies need to stay identical.
                    xdataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    xdataValues.SetValue(New TypedValue(1000, data1.ToString + ";" + data2.ToString), 1)
                    xdataValues.SetValue(New TypedValue(1000, data5.ToString + ";" + data6.ToString), 2)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 3)
                    xdataValues.SetValue(New TypedValue(1000, data3.ToString + ";" + data4.ToString), 4)
                    xdataValues.SetValue(New TypedValue(1000, "0" + ";" + "0"), 5)
                    xdataValues.SetValue(New TypedValue(1000, data5.ToString + ";" + data6.ToString), 6)
                    xdataValues.SetValue(New TypedValue(1000, "DN " + dn90), 7)
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "DR90"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOdb90_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim RB As ResultBuffer = New ResultBuffer(xdataValues)

                    acBlkRef.XData = RB
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    acBlkTblRec.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()
                    ' Commits the RegApp record, if one was added, and the reference; nothing else
                    ' changes in this branch.
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' Same release as in the first branch when the drag is not accepted.
                    acBlkRef.Dispose()
                End If
            End If
        End Using
    End Sub

End Module
