' Builds a block definition for a branch fitting if the drawing lacks it, then lets the user place
' a rotated reference to it. The definition is named from a fixed prefix, imeLejera and strdn
' without its slash. It holds two circles at the origin and two outlines, one on each side along
' the X axis, sized from each diameter divided by 32 and the module value kf1, plus joining lines
' picked by strdn. In both branches the reference is passed to the insertBlock jig through
' Editor.Drag. Only if the module variable identifikator reads 1 afterwards does the code attach
' ISSObjekt XData, put the reference in model space on layer strLejer and commit; otherwise the
' transaction ends without a commit.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1
    'R90 strdn, decDNveci, decDNmanji, dbRot, strTocka, imeLejera
    Public Sub RotBranche90_1(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim AcadApp As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = AcadApp.Database
        ' strdn must contain at least one "/", or strdne(1) throws IndexOutOfRangeException. Only
        ' the first two parts are joined, so "110/50" gives "11050", and that suffix keys the
        ' block name.
        Dim strdne() As String = strdn.Split("/")
        Dim strdnj As String = (strdne(0) & strdne(1))
        ' In VB, "/" on two Integers returns a Double, so nothing is truncated: 110 / 32 = 3.4375,
        ' and 50 / 32 = 1.5625 for R2.
        Dim R1 As Double = decDNveci / 32  'poluprecnik1 glavnog cevovoda
        Dim koef As Double = decDNveci / decDNmanji
        Dim R2 As Double = decDNmanji / 32 'poluprecnik1 prikljucka
        Dim acPoint3dStart As Point3d = New Point3d(0, 0, 0)
        ' Commit is called only inside the identifikator = 1 blocks. If the Using block ends
        ' without it, the transaction is aborted, and this also discards a block definition
        ' created in this call.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            ' The name depends only on imeLejera and strdn. It does not depend on kf1 or dbRot, so
            ' once a definition exists it is reused with the geometry it was first drawn with.
            If acBlkTbl.Has("ISSOb902_REAL" & imeLejera & strdnj) = False Then
                Dim acBlkTblRecBranche As BlockTableRecord
                ' The table was opened ForRead. Adding a record needs write access, so the table
                ' is upgraded only on this path, where a record is actually added.
                acBlkTbl.UpgradeOpen()
                acBlkTblRecBranche = New BlockTableRecord()
                acBlkTblRecBranche.Name = "ISSOb902_REAL" & imeLejera & strdnj
                acBlkTblRecBranche.Explodable = False
                acBlkTbl.Add(acBlkTblRecBranche)
                ' Registering the new record with the transaction ties it to the commit or abort
                ' that follows.
                acTrans.AddNewlyCreatedDBObject(acBlkTblRecBranche, True)
                'domaliranje
                Dim acCirc1 As Circle = New Circle()
                ' SetDatabaseDefaults comes before the ColorIndex assignment, so the explicit
                ' colour 50 is not overwritten by the current drawing defaults. Every entity below
                ' keeps this order.
                acCirc1.SetDatabaseDefaults(acCurDb)
                acCirc1.Center = acPoint3dStart
                ' With R2 = 1.5625 the inner circle has radius 2.5 and the outer one 3.59375. The
                ' outer radius 2.3 * R2 also places the join points TO23 to TO26 further down.
                acCirc1.Radius = 1.6 * R2
                acCirc1.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acCirc1)
                acTrans.AddNewlyCreatedDBObject(acCirc1, True)
                Dim acCirc2 As Circle = New Circle()
                acCirc2.SetDatabaseDefaults(acCurDb)
                acCirc2.Center = acPoint3dStart
                acCirc2.Radius = 2.3 * R2
                acCirc2.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acCirc2)
                acTrans.AddNewlyCreatedDBObject(acCirc2, True)
                'centar branche
                Dim oCentar As Point3d = PolarPoint(acPoint3dStart, 3.14159265, 4.4 * R1 * kf1 + 2.3 * R2 + 0.4 * R1)
                ' TO1 lies 1.6R1 below the centre and TO2 3.2R1 above TO1, so this vertical line
                ' runs from -1.6R1 to +1.6R1 about oCentar.
                Dim TO1Glavni As Point3d = PolarPoint(oCentar, 4.71238898, 1.6 * R1)
                Dim TO2Glavni As Point3d = PolarPoint(TO1Glavni, 1.57079633, 3.2 * R1)
                Dim acLineGlavni As Line = New Line(TO1Glavni, TO2Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' 0.5657 is about 0.4 × √2, and the angle is 7π/4. So the diagonal moves TO5 0.4R1
                ' right and 0.4R1 down from TO1, which puts it 2.0R1 below the centre.
                Dim TO5Glavni As Point3d = PolarPoint(TO1Glavni, 5.49778714, 0.5657 * R1)
                acLineGlavni = New Line(TO1Glavni, TO5Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' Steps 2R1·kf1 along +X, so only the horizontal lengths of the outline scale with
                ' kf1.
                Dim TO6Glavni As Point3d = PolarPoint(TO5Glavni, 0, 2 * R1 * kf1)
                acLineGlavni = New Line(TO5Glavni, TO6Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' Drops 0.3R1, so TO7 sits 2.3R1 below the centre line.
                Dim TO7Glavni As Point3d = PolarPoint(TO6Glavni, 4.71238898, 0.3 * R1)
                acLineGlavni = New Line(TO6Glavni, TO7Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' TO8 is the lower end of the outline's outer edge, 0.4R1 + 2.4R1·kf1 right of
                ' oCentar.
                Dim TO8Glavni As Point3d = PolarPoint(TO7Glavni, 0, 0.4 * R1 * kf1)
                acLineGlavni = New Line(TO7Glavni, TO8Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' Mirrors TO5 above the axis: π/4 with the same length moves TO3 0.4R1 right and
                ' 0.4R1 up from TO2, so it sits 2.0R1 above the centre.
                Dim TO3Glavni As Point3d = PolarPoint(TO2Glavni, 0.78539816, 0.5657 * R1)
                acLineGlavni = New Line(TO2Glavni, TO3Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                Dim TO4Glavni As Point3d = PolarPoint(TO3Glavni, 0, 2 * R1 * kf1)
                acLineGlavni = New Line(TO3Glavni, TO4Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' Mirrors TO7: TO9 is 2.3R1 above the centre, directly over TO7, since both are
                ' offset 0.4R1 + 2R1·kf1 in X.
                Dim TO9Glavni As Point3d = PolarPoint(TO4Glavni, 1.57079633, 0.3 * R1)
                acLineGlavni = New Line(TO4Glavni, TO9Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                Dim TO10Glavni As Point3d = PolarPoint(TO9Glavni, 0, 0.4 * R1 * kf1)
                acLineGlavni = New Line(TO9Glavni, TO10Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' These three lines close the outline vertically: TO7 to TO9, TO5 to TO3 and the
                ' outer edge TO8 to TO10.
                acLineGlavni = New Line(TO7Glavni, TO9Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                acLineGlavni = New Line(TO5Glavni, TO3Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                acLineGlavni = New Line(TO8Glavni, TO10Glavni)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' These are not drawn. They are start points for the joining lines further down:
                ' TO11 is 2.3R1 - 0.7R1 = 1.6R1 above the centre and TO12 1.6R1 below it, the same
                ' heights as TO2 and TO1.
                Dim TO11Glavni As Point3d = PolarPoint(TO10Glavni, 4.71238898, 0.7 * R1)
                Dim TO12Glavni As Point3d = PolarPoint(TO8Glavni, 1.57079633, 0.7 * R1)
                'prikljucak
                Dim oCentarP As Point3d = PolarPoint(acPoint3dStart, 0, 4.4 * R1 * kf1 + 2.3 * R2 + 0.4 * R1)
                ' This line is sized from R1, not R2: it runs from 2.3R1 below to 2.3R1 above
                ' oCentarP, 4.6R1 in all.
                Dim TO9Prikljucak As Point3d = PolarPoint(oCentarP, 4.71238898, 2.3 * R1)
                Dim TO10Prikljucak As Point3d = PolarPoint(TO9Prikljucak, 1.57079633, 4.6 * R1)
                acLineGlavni = New Line(TO9Prikljucak, TO10Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' The connection outline steps leftward (π), back toward the origin, mirroring the
                ' steps of the main outline.
                Dim TO11Prikljucak As Point3d = PolarPoint(TO9Prikljucak, 3.14159265, 0.4 * R1 * kf1)
                acLineGlavni = New Line(TO9Prikljucak, TO11Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                Dim TO12Prikljucak As Point3d = PolarPoint(TO11Prikljucak, 1.57079633, 0.3 * R1)
                acLineGlavni = New Line(TO11Prikljucak, TO12Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                Dim TO13Prikljucak As Point3d = PolarPoint(TO12Prikljucak, 3.14159265, 2 * R1 * kf1)
                acLineGlavni = New Line(TO12Prikljucak, TO13Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' 3π/4 with 0.5657R1 moves TO14 0.4R1 left and 0.4R1 up from TO13. Since TO12 is
                ' 2.0R1 below oCentarP, TO14 ends 1.6R1 below it, level with TO12Glavni.
                Dim TO14Prikljucak As Point3d = PolarPoint(TO13Prikljucak, 2.35619449, 0.5657 * R1)
                acLineGlavni = New Line(TO13Prikljucak, TO14Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                Dim TO15Prikljucak As Point3d = PolarPoint(TO10Prikljucak, 3.14159265, 0.4 * R1 * kf1)
                acLineGlavni = New Line(TO10Prikljucak, TO15Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' TO16 is computed but not used as an end point. The next line joins TO15 straight
                ' to TO11, and that one segment covers TO16 and TO12 because all four share the
                ' same X.
                Dim TO16Prikljucak As Point3d = PolarPoint(TO15Prikljucak, 4.71238898, 0.3 * R1)
                acLineGlavni = New Line(TO15Prikljucak, TO11Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                Dim TO17Prikljucak As Point3d = PolarPoint(TO16Prikljucak, 3.14159265, 2 * R1 * kf1)
                acLineGlavni = New Line(TO16Prikljucak, TO17Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' 5π/4 puts TO18 0.4R1 left of and below TO17, so 1.6R1 above oCentarP, level with
                ' TO11Glavni.
                Dim TO18Prikljucak As Point3d = PolarPoint(TO17Prikljucak, 3.92699082, 0.5657 * R1)
                acLineGlavni = New Line(TO17Prikljucak, TO18Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' These close the inner side of the connection outline: TO13 to TO17 across the
                ' full 4.0R1, and TO14 to TO18 across 3.2R1.
                acLineGlavni = New Line(TO13Prikljucak, TO17Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                acLineGlavni = New Line(TO14Prikljucak, TO18Prikljucak)
                acLineGlavni.SetDatabaseDefaults(acCurDb)
                acLineGlavni.ColorIndex = 50
                acBlkTblRecBranche.AppendEntity(acLineGlavni)
                acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)

                ' The default points lie on the outer circle (radius 2.3R2) at angles a, 2π - a, π
                ' - a and π + a, with a = 0.767944871. So they mirror about both axes: TO23 is
                ' upper right, TO24 lower right, TO25 upper left and TO26 lower left.
                Dim TO23Glavni As Point3d = PolarPoint(acPoint3dStart, 0.767944871, 2.3 * R2)
                Dim TO24Glavni As Point3d = PolarPoint(acPoint3dStart, 5.51524044, 2.3 * R2)
                Dim TO25Glavni As Point3d = PolarPoint(acPoint3dStart, 2.37364778, 2.3 * R2)
                Dim TO26Glavni As Point3d = PolarPoint(acPoint3dStart, 3.90953752, 2.3 * R2)

                ' Each override keeps the a, 2π - a, π - a, π + a pattern with a different a. The
                ' tests are separate Ifs with disjoint strdn values, so at most one applies, and
                ' any other size keeps the defaults.
                If strdn = "50/32" Or strdn = "75/50" Or strdn = "125/110" Then
                    TO23Glavni = PolarPoint(acPoint3dStart, 0.907571211, 2.3 * R2)
                    TO24Glavni = PolarPoint(acPoint3dStart, 5.3756141, 2.3 * R2)
                    TO25Glavni = PolarPoint(acPoint3dStart, 2.23402144, 2.3 * R2)
                    TO26Glavni = PolarPoint(acPoint3dStart, 4.04916386, 2.3 * R2)
                End If
                If strdn = "110/50" Then
                    TO23Glavni = PolarPoint(acPoint3dStart, 1.01229097, 2.3 * R2)
                    TO24Glavni = PolarPoint(acPoint3dStart, 5.27089434, 2.3 * R2)
                    TO25Glavni = PolarPoint(acPoint3dStart, 2.12930169, 2.3 * R2)
                    TO26Glavni = PolarPoint(acPoint3dStart, 4.15388362, 2.3 * R2)
                End If
                ' Here a = π/2, so π - a equals a and π + a equals 2π - a. TO25 coincides with
                ' TO23 at the top of the circle and TO26 with TO24 at the bottom.
                If strdn = "160/110" Then
                    TO23Glavni = PolarPoint(acPoint3dStart, 1.57079633, 2.3 * R2)
                    TO24Glavni = PolarPoint(acPoint3dStart, 4.71238898, 2.3 * R2)
                    TO25Glavni = PolarPoint(acPoint3dStart, 1.57079633, 2.3 * R2)
                    TO26Glavni = PolarPoint(acPoint3dStart, 4.71238898, 2.3 * R2)
                End If
                If strdn = "160/125" Then
                    TO23Glavni = PolarPoint(acPoint3dStart, 1.09955743, 2.3 * R2)
                    TO24Glavni = PolarPoint(acPoint3dStart, 5.18362788, 2.3 * R2)
                    TO25Glavni = PolarPoint(acPoint3dStart, 2.04203522, 2.3 * R2)
                    TO26Glavni = PolarPoint(acPoint3dStart, 4.24115008, 2.3 * R2)
                End If
                If strdn = "200/160" Or strdn = "250/200" Or strdn = "125/75" Then
                    TO23Glavni = PolarPoint(acPoint3dStart, 1.04719755, 2.3 * R2)
                    TO24Glavni = PolarPoint(acPoint3dStart, 5.23598776, 2.3 * R2)
                    TO25Glavni = PolarPoint(acPoint3dStart, 2.0943951, 2.3 * R2)
                    TO26Glavni = PolarPoint(acPoint3dStart, 4.1887902, 2.3 * R2)
                End If
                If strdn = "110/75" Then
                    TO23Glavni = PolarPoint(acPoint3dStart, 0.872664626, 2.3 * R2)
                    TO24Glavni = PolarPoint(acPoint3dStart, 5.41052068, 2.3 * R2)
                    TO25Glavni = PolarPoint(acPoint3dStart, 2.26892803, 2.3 * R2)
                    TO26Glavni = PolarPoint(acPoint3dStart, 4.01425728, 2.3 * R2)
                End If

                ' For these five sizes the outlines are joined directly: TO11Glavni and
                ' TO18Prikljucak are both 1.6R1 above the axis, and TO12Glavni and TO14Prikljucak
                ' both 1.6R1 below it. TO23 to TO26 are then not used. These joining lines get no
                ' ColorIndex and keep the database default colour.
                If strdn = "50/32" Or strdn = "75/50" Or strdn = "110/50" Or strdn = "110/75" Or strdn = "125/75" Then
                    acLineGlavni = New Line(TO11Glavni, TO18Prikljucak)
                    acLineGlavni.SetDatabaseDefaults(acCurDb)
                    acBlkTblRecBranche.AppendEntity(acLineGlavni)
                    acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)
                    acLineGlavni = New Line(TO12Glavni, TO14Prikljucak)
                    acLineGlavni.SetDatabaseDefaults(acCurDb)
                    acBlkTblRecBranche.AppendEntity(acLineGlavni)
                    acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)
                Else
                    ' All other sizes route the joins through the outer circle. The main outline
                    ' goes to the left points TO25 and TO26, and the connection outline comes in
                    ' from the right points TO23 and TO24.
                    acLineGlavni = New Line(TO11Glavni, TO25Glavni)
                    acLineGlavni.SetDatabaseDefaults(acCurDb)
                    acBlkTblRecBranche.AppendEntity(acLineGlavni)
                    acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)
                    acLineGlavni = New Line(TO12Glavni, TO26Glavni)
                    acLineGlavni.SetDatabaseDefaults(acCurDb)
                    acBlkTblRecBranche.AppendEntity(acLineGlavni)
                    acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)
                    acLineGlavni = New Line(TO23Glavni, TO18Prikljucak)
                    acLineGlavni.SetDatabaseDefaults(acCurDb)
                    acBlkTblRecBranche.AppendEntity(acLineGlavni)
                    acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)
                    acLineGlavni = New Line(TO24Glavni, TO14Prikljucak)
                    acLineGlavni.SetDatabaseDefaults(acCurDb)
                    acBlkTblRecBranche.AppendEntity(acLineGlavni)
                    acTrans.AddNewlyCreatedDBObject(acLineGlavni, True)
                End If

                ' Looking the record up by its name returns the id of the record just added in
                ' this transaction.
                Dim acBTRid1 As ObjectId = acBlkTbl(acBlkTblRecBranche.Name)
                ' The reference starts at the origin, where the definition's circles are centred.
                ' The jig is expected to move it.
                Dim acRefB As BlockReference = New BlockReference(acPoint3dStart, acBTRid1)
                ' Only a change made during Drag should count as acceptance. Without this reset, a
                ' 1 left over from an earlier call would let this one add the reference.
                identifikator = 0

                acRefB.Rotation = dbRot
                Dim acJigZ5 As New insertBlock(acRefB)
                ' The result of Drag is not checked here; whether the reference is kept depends
                ' only on identifikator.
                AcadApp.Editor.Drag(acJigZ5)

                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    ' XData naming an unregistered application is rejected. So the ISSObjekt
                    ' record is created, if absent, before the XData is assigned.
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTbl.UpgradeOpen()
                        acRegAppTblRec = New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' The stored DN label starts as strdn and is replaced for SML and As
                    ' materials. The pairs are disjoint, so at most one test matches; for example,
                    ' "110/75" with Mat_kan "As" becomes "100/70". Other materials or sizes keep
                    ' strdn unchanged.
                    Dim tddn As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then tddn = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then tddn = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then tddn = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then tddn = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then tddn = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then tddn = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then tddn = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then tddn = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then tddn = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then tddn = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then tddn = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then tddn = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then tddn = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then tddn = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then tddn = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then tddn = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then tddn = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then tddn = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then tddn = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then tddn = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then tddn = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then tddn = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then tddn = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then tddn = "200/150"

                    ' x1 is the same distance used to place oCentar and oCentarP. y1 follows its
                    ' own formula, and x2 and y2 are computed identically to x1 and y1.
                    Dim x1 As Double = 4.4 * R1 * kf1 + 2.3 * R2 + 0.4 * R1
                    Dim y1 As Double = 2.4 * R1 * kf1 + 0.4 * R1
                    Dim x2 As Double = 4.4 * R1 * kf1 + 2.3 * R2 + 0.4 * R1
                    Dim y2 As Double = 2.4 * R1 * kf1 + 0.4 * R1

                    ' Slot 0 uses group code 1001, which names the registered application. The
                    ' other fifteen use code 1000, plain strings.
                    Dim DataForBranche(0 To 15) As TypedValue
                    DataForBranche.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    ' Double.ToString uses the current culture, so the decimal separator can be a
                    ' comma (for example "20,09375"). Code that reads the "x;y" pair back has to
                    ' parse it the same way.
                    DataForBranche.SetValue(New TypedValue(1000, x1.ToString & ";" & y1.ToString), 1) 'velicina
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 2)
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 3)
                    DataForBranche.SetValue(New TypedValue(1000, x2.ToString & ";" & y2.ToString), 4)
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 5)
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 6)
                    DataForBranche.SetValue(New TypedValue(1000, "DN " & tddn), 7)
                    DataForBranche.SetValue(New TypedValue(1000, Tip_kan), 8)
                    DataForBranche.SetValue(New TypedValue(1000, Mat_kan), 9)
                    DataForBranche.SetValue(New TypedValue(1000, Pro_kan), 10)
                    DataForBranche.SetValue(New TypedValue(1000, "R90"), 11)
                    DataForBranche.SetValue(New TypedValue(1000, "ISSOb902_"), 12)
                    DataForBranche.SetValue(New TypedValue(1000, "0"), 13)
                    DataForBranche.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    DataForBranche.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim DBranche As New ResultBuffer(DataForBranche)
                    acRefB.XData = DBranche
                    ' Keeps the X and Y left by the drag and forces Z to 0.
                    acRefB.Position = New Point3d(acRefB.Position.X, acRefB.Position.Y, 0)

                    ' SetDatabaseDefaults comes before the layer assignment, because it sets the
                    ' current layer itself and would replace strLejer if run afterwards.
                    acRefB.SetDatabaseDefaults(acCurDb)
                    acRefB.Layer = strLejer
                    Dim acBTR1 As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch sets the model space Origin; the branch that reuses an
                    ' existing definition leaves it unchanged.
                    acBTR1.Origin = acPoint3dStart
                    acBTR1.AppendEntity(acRefB)
                    acTrans.AddNewlyCreatedDBObject(acRefB, True)
                    acRegAppTbl.Dispose()
                    ' The commit keeps the new definition and the placed reference together. If
                    ' the drag was not accepted, neither survives.
                    acTrans.Commit()
                    acTrans.Dispose()
                End If
            Else
                Dim blockName As String = "ISSOb902_REAL" & imeLejera & strdnj
                ' The existing definition is reused as stored: its geometry reflects kf1 and the
                ' sizes from when it was built, not the values in this call.
                Dim pltRecId As ObjectId = acBlkTbl(blockName)
                Dim acRefB As BlockReference = New BlockReference(acPoint3dStart, pltRecId)
                ' Cleared before the drag for the same reason as in the branch above.
                identifikator = 0

                acRefB.Rotation = dbRot
                Dim acJigZ5 As New insertBlock(acRefB)
                AcadApp.Editor.Drag(acJigZ5)

                ' From here on the code mirrors the first branch: register the application, build
                ' the label and XData, and append to model space.
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTbl.UpgradeOpen()
                        acRegAppTblRec = New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' Same size-to-label mapping as the first branch; both copies must be edited
                    ' together to stay consistent.
                    Dim tddn As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then tddn = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then tddn = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then tddn = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then tddn = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then tddn = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then tddn = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then tddn = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then tddn = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then tddn = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then tddn = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then tddn = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then tddn = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then tddn = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then tddn = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then tddn = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then tddn = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then tddn = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then tddn = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then tddn = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then tddn = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then tddn = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then tddn = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then tddn = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then tddn = "200/150"

                    ' These sizes come from the current R1, R2 and kf1, even though the reused
                    ' definition's geometry may have been drawn with an earlier kf1.
                    Dim x1 As Double = 4.4 * R1 * kf1 + 2.3 * R2 + 0.4 * R1
                    Dim y1 As Double = 2.4 * R1 * kf1 + 0.4 * R1
                    Dim x2 As Double = 4.4 * R1 * kf1 + 2.3 * R2 + 0.4 * R1
                    Dim y2 As Double = 2.4 * R1 * kf1 + 0.4 * R1

                    Dim DataForBranche(0 To 15) As TypedValue
                    DataForBranche.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    DataForBranche.SetValue(New TypedValue(1000, x1.ToString & ";" & y1.ToString), 1) 'velicina
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 2)
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 3)
                    DataForBranche.SetValue(New TypedValue(1000, x2.ToString & ";" & y2.ToString), 4)
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 5)
                    DataForBranche.SetValue(New TypedValue(1000, "0;0"), 6)
                    DataForBranche.SetValue(New TypedValue(1000, "DN " & tddn), 7)
                    DataForBranche.SetValue(New TypedValue(1000, Tip_kan), 8)
                    DataForBranche.SetValue(New TypedValue(1000, Mat_kan), 9)
                    DataForBranche.SetValue(New TypedValue(1000, Pro_kan), 10)
                    DataForBranche.SetValue(New TypedValue(1000, "R90"), 11)
                    DataForBranche.SetValue(New TypedValue(1000, "ISSOb902_"), 12)
                    DataForBranche.SetValue(New TypedValue(1000, "0"), 13)
                    DataForBranche.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    DataForBranche.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim DBranche As New ResultBuffer(DataForBranche)
                    acRefB.XData = DBranche
                    acRefB.Position = New Point3d(acRefB.Position.X, acRefB.Position.Y, 0)

                    acRefB.SetDatabaseDefaults(acCurDb)
                    ' As in the first branch, the layer is set after SetDatabaseDefaults so
                    ' strLejer is not overwritten.
                    acRefB.Layer = strLejer
                    Dim acBTR1 As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBTR1.AppendEntity(acRefB)
                    acTrans.AddNewlyCreatedDBObject(acRefB, True)
                    acRegAppTbl.Dispose()
                    ' This commit keeps only the new reference, plus the ISSObjekt record if it
                    ' was just created; the block definition already existed.
                    acTrans.Commit()
                    acTrans.Dispose()
                End If
            End If
        End Using
    End Sub
End Module
