' Builds, once per drawing, a non-explodable block that outlines a T-shaped 90-degree branch
' fitting, then lets the user drag an insert of it into model space. Branche90 names the block
' from a layer-name argument and the slash-separated size string. It draws the block's lines only
' if that name is not yet in the block table, and otherwise reuses the stored definition. Both
' paths reset the shared flag identifikator, run the insertBlock jig, and commit only when the
' flag reads 1 afterwards. On commit they attach ISSObjekt extended data holding lengths, the
' displayed size and the module-level Tip_kan, Mat_kan and Pro_kan values.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput

Partial Public Module Module1
    ''' <summary>
    ''' strdn must contain a slash, as in "110/75". decDNveci sizes the horizontal run and
    ''' decDNmanji the downward branch. dbRot becomes the reference's starting Rotation, in radians.
    ''' imeLejera only enters the block name.
    ''' </summary>
    Public Sub Branche90(strdn As String, decDNveci As Integer,
                         decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' Splitting "110/75" gives ("110","75"), so strdn2 is "11075"; a string without "/" makes
        ' strdn1(1) throw. The name "ISSOb90_REAL" & imeLejera & strdn2 differs for each
        ' layer-name and size pair, so each pair gets its own definition.
        Dim strdn1() As String = strdn.Split("/")
        Dim strdn2 As String = strdn1(0) & strdn1(1)

        ' Dividing Integers with / yields a Double, so 110 becomes 3.4375 and 75 becomes 2.34375.
        ' Every length drawn below is a multiple of these two units, scaled further by the module
        ' factors kf1, kf2 and kfb1.
        Dim dbDNveci As Double = decDNveci / 32
        Dim dblg As Double = decDNveci / decDNmanji
        Dim dbDNmanji As Double = decDNmanji / 32

        ' The block is drawn around this point, which becomes its base point; the reference is
        ' later created at the same point before dragging.
        Dim inspt As Point3d = New Point3d(0, 0, 0)

        ' If this transaction is disposed without Commit, as happens when identifikator is not 1
        ' after the drag, everything created in it is rolled back, including a freshly drawn
        ' definition, so the next call rebuilds it.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Has is checked before UpgradeOpen so the table is opened for write only when a
            ' record must be added.
            If acBlkTbl.Has("ISSOb90_REAL" & imeLejera & strdn2) = False Then
                acBlkTbl.UpgradeOpen()

                Dim acBlkTblRec As New BlockTableRecord

                acBlkTblRec.Name = "ISSOb90_REAL" & imeLejera & strdn2
                ' Explodable = False stops inserts of this block from being exploded into loose
                ' lines.
                acBlkTblRec.Explodable = False
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' Bottom branch, scaled by dbDNmanji and kf2. The angles are radians: 0 is right,
                ' 1.57079633 (π/2) up, 3.14159265 (π) left, 4.71238898 (3π/2) down, and
                ' 0.78539816, 2.35619449, 3.92699082 and 5.49778714 are the diagonals. dtcrd2, the
                ' far end, lies 1.6·dbDNveci + 4.4·dbDNmanji·kf2 + 0.4·dbDNmanji straight below
                ' the origin.
                Dim dtcrd1 As Point3d = PolarPoint(inspt, 4.71238898, 1.6 * dbDNveci)
                Dim dtcrd2 As Point3d = PolarPoint(dtcrd1, 4.71238898, 4.4 * dbDNmanji * kf2 + 0.4 * dbDNmanji)
                ' dtcrd3 and dtcrd4 sit 2.3·dbDNmanji on either side of the branch axis, so the
                ' end edge is 4.6·dbDNmanji wide and centred.
                Dim dtcrd3 As Point3d = PolarPoint(dtcrd2, 3.14159265, 2.3 * dbDNmanji)
                Dim dtcrd4 As Point3d = PolarPoint(dtcrd3, 0, 4.6 * dbDNmanji)
                ' dtcrd5 raises the edge by 0.4·dbDNmanji·kf2 to close a band, and dtcrd6 steps
                ' 0.3·dbDNmanji inward.
                Dim dtcrd5 As Point3d = PolarPoint(dtcrd3, 1.57079633, 0.4 * dbDNmanji * kf2)
                Dim dtcrd6 As Point3d = PolarPoint(dtcrd5, 0, 0.3 * dbDNmanji)
                Dim dtcrd7 As Point3d = PolarPoint(dtcrd6, 1.57079633, 2 * dbDNmanji * kf2)
                ' A 45° step of 0.5657·d moves about 0.4·d on each axis, so dtcrd8 lands at x =
                ' −2.3 + 0.3 + 0.4 = −1.6·dbDNmanji. The vertical steps cancel except the first,
                ' since −4.4 + 0.4 + 2 + 2 = 0 in kf2 terms and −0.4 + 0.4 = 0. That puts dtcrd9
                ' exactly 1.6·dbDNveci below the origin.
                Dim dtcrd8 As Point3d = PolarPoint(dtcrd7, 0.78539816, 0.5657 * dbDNmanji)
                Dim dtcrd9 As Point3d = PolarPoint(dtcrd8, 1.57079633, 2 * dbDNmanji * kf2)
                ' dtcrd10 to dtcrd14 mirror dtcrd5 to dtcrd9 across the branch axis, so the neck
                ' from dtcrd8/dtcrd13 upward is 3.2·dbDNmanji wide.
                Dim dtcrd10 As Point3d = PolarPoint(dtcrd4, 1.57079633, 0.4 * dbDNmanji * kf2)
                Dim dtcrd11 As Point3d = PolarPoint(dtcrd10, 3.14159265, 0.3 * dbDNmanji)
                Dim dtcrd12 As Point3d = PolarPoint(dtcrd11, 1.57079633, 2 * dbDNmanji * kf2)
                Dim dtcrd13 As Point3d = PolarPoint(dtcrd12, 2.35619449, 0.5657 * dbDNmanji)
                Dim dtcrd14 As Point3d = PolarPoint(dtcrd13, 1.57079633, 2 * dbDNmanji * kf2)

                ' Each line is appended to the new definition and then registered with
                ' AddNewlyCreatedDBObject so the transaction owns it. ColorIndex 50 is set after
                ' SetDatabaseDefaults, which would otherwise overwrite it.
                Dim acLine As Line = New Line(dtcrd3, dtcrd4)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)


                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd3, dtcrd5)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd4, dtcrd10)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd5, dtcrd10)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd6, dtcrd7)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd11, dtcrd12)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd7, dtcrd8)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd12, dtcrd13)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                ' dtcrd7–dtcrd12 and dtcrd8–dtcrd13 cross the branch where the 45° taper starts
                ' and ends.
                acLine = New Line(dtcrd7, dtcrd12)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd8, dtcrd13)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' The neck lines dtcrd8–dtcrd9 and dtcrd13–dtcrd14 set no ColorIndex, so they keep
                ' the colour from SetDatabaseDefaults, as do the three joining lines at the end.
                acLine = New Line(dtcrd8, dtcrd9)

                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd13, dtcrd14)

                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Left end of the run, scaled by dbDNveci and kf1. dtcrd16 lies on the horizontal
                ' axis at 1.6·kDNmanji + (4.4 − kfb1)·kDNveci·kf1 + 0.4·dbDNveci to the left; this
                ' offset reads the module-level kDNmanji and kDNveci. dtcrd17 and dtcrd18 sit
                ' 1.6·dbDNveci below and above it, forming an end edge 3.2·dbDNveci high.
                Dim dtcrd16 As Point3d = PolarPoint(inspt, 3.14159265, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * dbDNveci)
                Dim dtcrd17 As Point3d = PolarPoint(dtcrd16, 4.71238898, 1.6 * dbDNveci)
                Dim dtcrd18 As Point3d = PolarPoint(dtcrd17, 1.57079633, 3.2 * dbDNveci)
                ' From that edge, 45° steps move 0.4·dbDNveci outward to y = ∓2.0·dbDNveci, and
                ' runs of 2·dbDNveci·kf1 head right. Steps of 0.3·dbDNveci then reach ∓2.3, so the
                ' band from dtcrd21/dtcrd25 to dtcrd22/dtcrd26 is 4.6·dbDNveci high and
                ' 0.4·dbDNveci·kf1 wide.
                Dim dtcrd19 As Point3d = PolarPoint(dtcrd17, 5.49778714, 0.5657 * dbDNveci)
                Dim dtcrd20 As Point3d = PolarPoint(dtcrd19, 0, 2 * dbDNveci * kf1)
                Dim dtcrd21 As Point3d = PolarPoint(dtcrd20, 4.71238898, 0.3 * dbDNveci)
                Dim dtcrd22 As Point3d = PolarPoint(dtcrd21, 0, 0.4 * dbDNveci * kf1)
                Dim dtcrd23 As Point3d = PolarPoint(dtcrd18, 0.78539816, 0.5657 * dbDNveci)
                Dim dtcrd24 As Point3d = PolarPoint(dtcrd23, 0, 2 * dbDNveci * kf1)
                Dim dtcrd25 As Point3d = PolarPoint(dtcrd24, 1.57079633, 0.3 * dbDNveci)
                Dim dtcrd26 As Point3d = PolarPoint(dtcrd25, 0, 0.4 * dbDNveci * kf1)

                acLine = New Line(dtcrd17, dtcrd18)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd17, dtcrd19)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd19, dtcrd20)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd20, dtcrd21)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd21, dtcrd22)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd18, dtcrd23)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd23, dtcrd24)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd24, dtcrd25)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd25, dtcrd26)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                ' dtcrd21–dtcrd25 and dtcrd22–dtcrd26 are the band's two uprights, and
                ' dtcrd19–dtcrd23 crosses where the taper meets the straight part.
                acLine = New Line(dtcrd21, dtcrd25)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd19, dtcrd23)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd22, dtcrd26)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' dtcrd27 and dtcrd28 come 0.7·dbDNveci in from the band's corners at ±2.3,
                ' landing at ±1.6·dbDNveci. That is the height of dtcrd9, dtcrd14, dtcrd35 and
                ' dtcrd39, so the joining lines drawn last are horizontal.
                Dim dtcrd27 As Point3d = PolarPoint(dtcrd26, 4.71238898, 0.7 * dbDNveci)
                Dim dtcrd28 As Point3d = PolarPoint(dtcrd22, 1.57079633, 0.7 * dbDNveci)

                ' The right end uses the same distance to the right. Here the 4.6·dbDNveci edge
                ' dtcrd30–dtcrd31 is outermost, and the outline steps inward by 0.4·dbDNveci·kf1,
                ' then 0.3·dbDNveci, then 2·dbDNveci·kf1, then a 45° step. dtcrd35 and dtcrd39 end
                ' at y = −1.6 and +1.6·dbDNveci.
                Dim dtcrd29 As Point3d = PolarPoint(inspt, 0, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * dbDNveci)
                Dim dtcrd30 As Point3d = PolarPoint(dtcrd29, 4.71238898, 2.3 * dbDNveci)
                Dim dtcrd31 As Point3d = PolarPoint(dtcrd30, 1.57079633, 4.6 * dbDNveci)
                Dim dtcrd32 As Point3d = PolarPoint(dtcrd30, 3.14159265, 0.4 * dbDNveci * kf1)
                Dim dtcrd33 As Point3d = PolarPoint(dtcrd32, 1.57079633, 0.3 * dbDNveci)
                Dim dtcrd34 As Point3d = PolarPoint(dtcrd33, 3.14159265, 2 * dbDNveci * kf1)
                Dim dtcrd35 As Point3d = PolarPoint(dtcrd34, 2.35619449, 0.5657 * dbDNveci)
                Dim dtcrd36 As Point3d = PolarPoint(dtcrd31, 3.14159265, 0.4 * dbDNveci * kf1)
                Dim dtcrd37 As Point3d = PolarPoint(dtcrd36, 4.71238898, 0.3 * dbDNveci)
                Dim dtcrd38 As Point3d = PolarPoint(dtcrd37, 3.14159265, 2 * dbDNveci * kf1)
                Dim dtcrd39 As Point3d = PolarPoint(dtcrd38, 3.92699082, 0.5657 * dbDNveci)

                acLine = New Line(dtcrd30, dtcrd31)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd30, dtcrd32)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd32, dtcrd33)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd33, dtcrd34)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd34, dtcrd35)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd31, dtcrd36)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                ' dtcrd36–dtcrd32 closes the outer band on its inner side; dtcrd34–dtcrd38 and
                ' dtcrd35–dtcrd39 cross at the taper's start and end.
                acLine = New Line(dtcrd36, dtcrd32)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd37, dtcrd38)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd38, dtcrd39)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd34, dtcrd38)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd35, dtcrd39)

                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                ' These three lines complete the outline. dtcrd28–dtcrd9 and dtcrd14–dtcrd35 run
                ' along y = −1.6·dbDNveci from each end of the run to the branch neck, and
                ' dtcrd27–dtcrd39 spans the whole run along y = +1.6·dbDNveci.
                acLine = New Line(dtcrd28, dtcrd9)

                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd14, dtcrd35)

                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)
                acLine = New Line(dtcrd27, dtcrd39)

                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Looks up the record just added by its name to get the ObjectId for the
                ' reference.
                Dim acObjId As ObjectId = acBlkTbl(acBlkTblRec.Name)

                Dim acInsertJig As insertBlock
                Dim acBlkRef As BlockReference = New BlockReference(inspt, acObjId)

                ' identifikator is module-level state shared with the drag. Resetting it to 0
                ' first means only a value set during this Drag can pass the check below.
                identifikator = 0
                acBlkRef.Rotation = dbRot
                ' The reference starts at the origin with rotation dbRot and is handed to the
                ' insertBlock jig. The outcome of Drag is read only through identifikator, not
                ' through its return value.
                acInsertJig = New insertBlock(acBlkRef)
                acDoc.Editor.Drag(acInsertJig)

                ' On 1 the reference is tagged, placed in model space and committed; any other
                ' value disposes it and leaves the transaction uncommitted.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    ' The ISSObjekt application name must be registered before XData naming it is
                    ' assigned; it is added at most once per drawing.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As New RegAppTableRecord

                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' DN1 is the size text written to the XData. It starts as strdn and is
                    ' replaced only for the listed SML and As sizes: "110/75" becomes "100/80"
                    ' with SML and "100/70" with As, while other materials or sizes stay as given.
                    ' No size repeats within a material, so at most one If applies.
                    Dim DN1 As String = strdn

                    If strdn = "75/75" And Mat_kan = "SML" Then DN1 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then DN1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then DN1 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then DN1 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then DN1 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then DN1 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then DN1 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then DN1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then DN1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then DN1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then DN1 = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then DN1 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then DN1 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then DN1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then DN1 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then DN1 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then DN1 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then DN1 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then DN1 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then DN1 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then DN1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then DN1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then DN1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then DN1 = "200/150"

                    ' xDataVG1 and xDataVG3 are the same expression, as are xDataVG2 and xDataVG4,
                    ' so entries 1 and 4 hold equal values. xDataVG1 has the form of the
                    ' dtcrd16/dtcrd29 offset written with dbDNmanji and dbDNveci. xDataVG5 equals
                    ' the full distance from the origin to dtcrd2.
                    Dim xDataVG1 As Double = 1.6 * dbDNmanji + (4.4 - kfb1) * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG2 As Double = 2.4 * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG3 As Double = 1.6 * dbDNmanji + (4.4 - kfb1) * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG4 As Double = 2.4 * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG5 As Double = 1.6 * dbDNveci + 4.4 * dbDNmanji * kf2 + 0.4 * dbDNmanji
                    Dim xDataVG6 As Double = 2.4 * dbDNmanji * kf2 + 0.4 * dbDNmanji

                    ' acTypVal(15) holds 16 entries, indices 0 to 15, and each SetValue fills one.
                    ' Index 0 must be the application name; every later entry is a string.
                    Dim acTypVal(15) As TypedValue
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' Double.ToString uses the current culture, so the decimal separator here
                    ' follows system settings; whatever splits these on ";" must parse with the
                    ' same culture.
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDataVG1.ToString & ";" & xDataVG2.ToString), 1)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDataVG5.ToString & ";" & xDataVG6.ToString), 2)
                    ' Entries 1, 2 and 4 carry value pairs, with entry 2 from the branch values,
                    ' and entries 3, 5 and 6 are fixed "0;0" pairs.
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDataVG3.ToString & ";" & xDataVG4.ToString), 4)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    ' Entries 7 to 15 are, in order: the DN text, Tip_kan, Mat_kan, Pro_kan,
                    ' "R90", "ISSOb90_", "0" and "IssObjekt" twice. Any reader of this XData
                    ' depends on these positions.
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & DN1), 7)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), 11)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb90_"), 12)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim acRbXData As New ResultBuffer(acTypVal)

                    acBlkRef.XData = acRbXData

                    ' Zeroing Z keeps the insert on the XY plane whatever elevation the drag
                    ' produced.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                    ' SetDatabaseDefaults must come before the Layer assignment because it applies
                    ' the current layer and would replace strLejer. The layer used is strLejer,
                    ' not the imeLejera in the block name.
                    acBlkRef.SetDatabaseDefaults(acCurDb)
                    acBlkRef.Layer = strLejer

                    ' Model space is opened for write only after the drag returned 1, so a
                    ' cancelled drag never touches it.
                    Dim acBlkTblRec1 As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' This path also sets model space's Origin to the origin point before
                    ' appending the reference.
                    acBlkTblRec1.Origin = inspt
                    acBlkTblRec1.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()

                    ' This Commit keeps the new definition, the RegApp record and the reference
                    ' together; it is the only commit on this path.
                    acTrans.Commit()
                Else
                    ' The reference was never added to the database, so it is disposed here, and
                    ' the uncommitted definition is dropped when the Using block ends.
                    acBlkRef.Dispose()
                End If

            Else
                ' The definition already exists, so only an insert is made. Its geometry comes
                ' from the call that drew it, with whatever module factors were in effect then.
                Dim acBlkTblRecR As String = "ISSOb90_REAL" & imeLejera & strdn2

                Dim acObjIdR As ObjectId = acBlkTbl(acBlkTblRecR)

                Dim acInsertJigR As insertBlock
                Dim acBlkRefR As BlockReference = New BlockReference(inspt, acObjIdR)

                ' Same reset, drag and check sequence as the first path, against the stored
                ' definition.
                identifikator = 0
                acBlkRefR.Rotation = dbRot
                acInsertJigR = New insertBlock(acBlkRefR)
                acDoc.Editor.Drag(acInsertJigR)

                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As New RegAppTableRecord

                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    ' Same size relabelling as the first path; a change to one list must be made
                    ' in both.
                    Dim DN1 As String = strdn

                    If strdn = "75/75" And Mat_kan = "SML" Then DN1 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then DN1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then DN1 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then DN1 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then DN1 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then DN1 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then DN1 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then DN1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then DN1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then DN1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then DN1 = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then DN1 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then DN1 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then DN1 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then DN1 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then DN1 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then DN1 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then DN1 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then DN1 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then DN1 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then DN1 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then DN1 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then DN1 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then DN1 = "200/150"

                    ' These values use the current arguments and module factors, so they can
                    ' differ from the reused geometry if kf1, kf2 or kfb1 changed since the
                    ' definition was drawn.
                    Dim xDataVG1 As Double = 1.6 * dbDNmanji + (4.4 - kfb1) * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG2 As Double = 2.4 * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG3 As Double = 1.6 * dbDNmanji + (4.4 - kfb1) * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG4 As Double = 2.4 * dbDNveci * kf1 + 0.4 * dbDNveci
                    Dim xDataVG5 As Double = 1.6 * dbDNveci + 4.4 * dbDNmanji * kf2 + 0.4 * dbDNmanji
                    Dim xDataVG6 As Double = 2.4 * dbDNmanji * kf2 + 0.4 * dbDNmanji

                    Dim acTypVal(15) As TypedValue
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDataVG1.ToString & ";" & xDataVG2.ToString), 1)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDataVG5.ToString & ";" & xDataVG6.ToString), 2)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDataVG3.ToString & ";" & xDataVG4.ToString), 4)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & DN1), 7)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), 11)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb90_"), 12)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    acTypVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim acRbXData As New ResultBuffer(acTypVal)

                    acBlkRefR.XData = acRbXData

                    acBlkRefR.Position = New Point3d(acBlkRefR.Position.X, acBlkRefR.Position.Y, 0)

                    acBlkRefR.SetDatabaseDefaults(acCurDb)
                    acBlkRefR.Layer = strLejer

                    Dim acBlkTblRec1 As BlockTableRecord =
            acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                              OpenMode.ForWrite)

                    ' Unlike the first path, model space's Origin is left unchanged here.
                    acBlkTblRec1.AppendEntity(acBlkRefR)
                    acTrans.AddNewlyCreatedDBObject(acBlkRefR, True)
                    acRegAppTbl.Dispose()
                    ' Commit saves the RegApp record and the reference; without it both are
                    ' discarded.
                    acTrans.Commit()
                Else
                    ' Cancelled drag: the reference is discarded and nothing is written to the
                    ' drawing.
                    acBlkRefR.Dispose()
                End If

            End If


        End Using

    End Sub

End Module
