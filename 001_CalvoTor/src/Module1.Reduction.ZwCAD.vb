' Builds a named block that draws a pipe reducer between two diameters, then lets the user drag a
' rotated reference to it. If the drag is accepted, the reference is stored in model space with
' extended data describing it. The block name comes from the size string and a layer name, so each
' definition is built once per name and reused by later calls. Scale factors kf1, kfb1, kf2 and
' kfb2, the Mat_kan, Tip_kan, Pro_kan and strLejer values, and the identifikator flag are read
' here but not declared here. All work runs in one transaction, which is committed only when
' identifikator reads 1 after the drag.
Imports Newtonsoft.Json.Linq
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Partial Public Module Module1

    ''' <summary>
    ''' strdn must look like "DN big/small" with a slash in it. decDNveci and decDNmanji are the two
    ''' diameters. dbRot is applied as BlockReference.Rotation, which is in radians. imeLejera
    ''' becomes part of the block name.
    ''' </summary>
    Public Sub Reduction(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim acaddoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim trenutnaBaza As Database = acaddoc.Database
        Dim nizdn As String()
        Dim DN As String
        ' Splitting on the slash yields two parts; a string with no slash leaves nizdn(1) missing
        ' and throws IndexOutOfRangeException.
        nizdn = strdn.Split("/"c)
        ' Mid from position 4 drops the leading "DN ", so "DN 110/75" gives "110" & "75" = "11075"
        ' as the name suffix.
        DN = Mid(nizdn(0), 4, Len(nizdn(0)) - 3) & nizdn(1)
        ' Integer / Integer gives a Double in VB, so DN 110 yields dbvp = 3.4375 and DN 75 yields
        ' dbmp = 2.34375. Every big-end dimension below is a multiple of dbvp and every small-end
        ' one a multiple of dbmp.
        Dim dbvp As Double = decDNveci / 32
        Dim dbratioDN As Double = decDNveci / decDNmanji
        Dim dbmp As Double = decDNmanji / 32

        ' p0 is both the block's base point and the initial insertion point. The large end is
        ' drawn on the negative X side of it and the small end on the positive X side.
        Dim p0 As Point3d = New Point3d(0, 0, 0)
        ' The lookups, any new definition and the new reference all share this transaction. If it
        ' is disposed without a commit, everything in it is rolled back, including a freshly built
        ' definition.
        Using trenutnaTrans As Transaction = trenutnaBaza.TransactionManager.StartTransaction
            Dim BT As BlockTable
            Dim btr As BlockTableRecord
            Dim Linija As Line
            Dim p1 As Point3d
            Dim p2 As Point3d
            Dim p3 As Point3d
            Dim p4 As Point3d
            Dim p5 As Point3d
            Dim p6 As Point3d
            Dim p7 As Point3d
            Dim p8 As Point3d
            Dim p9 As Point3d
            Dim p10 As Point3d
            Dim p11 As Point3d
            Dim p12 As Point3d
            Dim p13 As Point3d
            Dim p14 As Point3d
            Dim p15 As Point3d
            Dim p16 As Point3d
            Dim p17 As Point3d
            Dim p18 As Point3d
            Dim p19 As Point3d
            Dim p20 As Point3d
            Dim p21 As Point3d
            Dim p22 As Point3d
            Dim p23 As Point3d
            Dim p24 As Point3d
            Dim p25 As Point3d
            Dim p26 As Point3d

            Dim refBlockId As ObjectId
            Dim inseBlockRef As BlockReference
            Dim myDrag As insertBlock
            ' The block table is opened for read and upgraded only when a definition has to be
            ' added.
            BT = trenutnaTrans.GetObject(trenutnaBaza.BlockTableId, OpenMode.ForRead)
            ' This test picks between drawing new geometry and reusing a definition of the same
            ' name. A different size or layer name gives a different block.
            If Not BT.Has("ISSOred_REAL" & imeLejera & DN) Then
                BT.UpgradeOpen()
                btr = New BlockTableRecord
                btr.Name = "ISSOred_REAL" & imeLejera & DN
                ' Explodable = False stops the inserted fitting from being broken into loose lines
                ' by EXPLODE.
                btr.Explodable = False
                BT.Add(btr)
                trenutnaTrans.AddNewlyCreatedDBObject(btr, True)
                ' PolarPoint receives a base point, an angle in radians and a distance. The angles
                ' used are π/2, 3π/2, π, 0 and odd multiples of π/4 to eight digits. p1 and p2 lie
                ' 1.6·dbvp above and below the origin, which is ±5.5 for DN 110.
                p1 = PolarPoint(p0, 1.57079633, 1.6 * dbvp)
                p2 = PolarPoint(p0, 4.71238898, 1.6 * dbvp)
                ' The distance from the origin to p3 is the same expression later saved as a1 in
                ' the xdata. Changing one without the other makes them disagree.
                p3 = PolarPoint(p0, 3.14159265, (4.4 - kfb1) * dbvp * kf1 + 0.4 * dbvp)
                p4 = PolarPoint(p3, 4.71238898, 1.6 * dbvp)
                p5 = PolarPoint(p4, 1.57079633, 3.2 * dbvp)
                ' The big-end face runs 3.2·dbvp from p4 up to p5, which is 11 units for DN 110.
                ' ColorIndex 50 goes on every end segment, while the four body lines keep the
                ' database default color.
                Linija = New Line(p4, p5)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' A length of 0.5657 at 45° moves about 0.4 in both X and Y, so p6 sits 0.4·dbvp
                ' right of and below p4. The same chamfer step is repeated, mirrored, at each
                ' corner.
                p6 = PolarPoint(p4, 5.49778714, 0.5657 * dbvp)
                Linija = New Line(p4, p6)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' The lower socket edge goes 2·dbvp·kf1 right, 0.3·dbvp down, then 0.4·dbvp·kf1
                ' right. This leaves p9 2.3·dbvp below the axis and 0.4·dbvp + 2.4·dbvp·kf1 to the
                ' right of the face.
                p7 = PolarPoint(p6, 0, 2 * dbvp * kf1)
                Linija = New Line(p6, p7)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p8 = PolarPoint(p7, 4.71238898, 0.3 * dbvp)
                Linija = New Line(p7, p8)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p9 = PolarPoint(p8, 0, 0.4 * dbvp * kf1)
                Linija = New Line(p8, p9)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' The upper edge mirrors the lower one through p10 to p13, so p13 ends 2.3·dbvp
                ' above the axis.
                p10 = PolarPoint(p5, 0.78539816, 0.5657 * dbvp)
                Linija = New Line(p5, p10)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p11 = PolarPoint(p10, 0, 2 * dbvp * kf1)
                Linija = New Line(p10, p11)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p12 = PolarPoint(p11, 1.57079633, 0.3 * dbvp)
                Linija = New Line(p11, p12)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p13 = PolarPoint(p12, 0, 0.4 * dbvp * kf1)
                Linija = New Line(p12, p13)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' Three verticals close the socket: p8–p12 at the step, p6–p10 behind the
                ' chamfers, and p9–p13 at the inner edge.
                Linija = New Line(p8, p12)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                Linija = New Line(p6, p10)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                Linija = New Line(p9, p13)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' Moving 0.7·dbvp from p13 and from p9 lands p14 and p15 at ±1.6·dbvp, level with
                ' p1 and p2. Because of this, the body lines from p1 and p2 run parallel to X.
                p14 = PolarPoint(p13, 4.71238898, 0.7 * dbvp)
                p15 = PolarPoint(p9, 1.57079633, 0.7 * dbvp)
                ' The small end mirrors the big end on the positive X side, using dbmp, kf2 and
                ' kfb2. Its distance from the origin is stored later as a3.
                p16 = PolarPoint(p0, 0, (4.4 - kfb2) * dbmp * kf2 + 0.4 * dbmp)
                ' The small-end face p17–p18 is 4.6·dbmp tall, about 10.78 for DN 75, and its
                ' socket steps back toward the origin.
                p17 = PolarPoint(p16, 4.71238898, 2.3 * dbmp)
                p18 = PolarPoint(p17, 1.57079633, 4.6 * dbmp)
                Linija = New Line(p17, p18)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p19 = PolarPoint(p17, 3.14159265, 0.4 * dbmp * kf2)
                Linija = New Line(p17, p19)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p20 = PolarPoint(p19, 1.57079633, 0.3 * dbmp)
                Linija = New Line(p19, p20)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p21 = PolarPoint(p20, 3.14159265, 2 * dbmp * kf2)
                Linija = New Line(p20, p21)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' The 3π/4 chamfer puts p22 1.6·dbmp below the axis, and the 5π/4 chamfer from p25
                ' puts p26 1.6·dbmp above it.
                p22 = PolarPoint(p21, 2.35619449, 0.5657 * dbmp)
                Linija = New Line(p21, p22)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p23 = PolarPoint(p18, 3.14159265, 0.4 * dbmp * kf2)
                Linija = New Line(p18, p23)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p24 = PolarPoint(p23, 4.71238898, 0.3 * dbmp)
                ' This vertical joins p23 directly to p19 and spans both halves at the outer step;
                ' p24 only starts the upper 2·dbmp·kf2 run.
                Linija = New Line(p23, p19)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p25 = PolarPoint(p24, 3.14159265, 2 * dbmp * kf2)
                Linija = New Line(p24, p25)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                p26 = PolarPoint(p25, 3.92699082, 0.5657 * dbmp)
                Linija = New Line(p25, p26)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                Linija = New Line(p21, p25)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                Linija = New Line(p22, p26)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                Linija.ColorIndex = 50
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' These four lines get no ColorIndex. p1–p14 and p2–p15 stay parallel to X over
                ' the big socket. p1–p26 and p2–p22 narrow from ±1.6·dbvp to ±1.6·dbmp to draw the
                ' taper, which for 110/75 is from ±5.5 to ±3.75.
                Linija = New Line(p1, p14)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                Linija = New Line(p1, p26)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                Linija = New Line(p2, p15)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                Linija = New Line(p2, p22)
                Linija.SetDatabaseDefaults(trenutnaBaza)
                btr.AppendEntity(Linija)
                trenutnaTrans.AddNewlyCreatedDBObject(Linija, True)
                ' The reference is looked up through the table by name and starts with no owner.
                ' It joins model space only in the accept path.
                refBlockId = BT(btr.Name)
                inseBlockRef = New BlockReference(p0, refBlockId)
                ' identifikator is cleared before the drag, so a 1 left over from an earlier call
                ' cannot mark this drag as accepted.
                identifikator = 0
                inseBlockRef.Rotation = dbRot
                myDrag = New insertBlock(inseBlockRef)
                ' Drag does not return until the user places or cancels the jig built around the
                ' reference.
                acaddoc.Editor.Drag(myDrag)
                ' Only a value of 1 after Drag counts as acceptance; any other value takes the
                ' cancel branch.
                If identifikator = 1 Then
                    ' Extended data must name a registered application, so ISSObjekt is added to
                    ' the RegApp table when it is absent.
                    Dim rat As RegAppTable = trenutnaTrans.GetObject(trenutnaBaza.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr = New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        trenutnaTrans.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    Dim xdatastrdn As String
                    xdatastrdn = strdn
                    ' For the SML and As materials, the listed sizes are replaced by other labels
                    ' that are used only in the xdata; the drawing and block name still use strdn.
                    ' Any combination not listed keeps strdn. VB's And does not short-circuit, so
                    ' both comparisons are always evaluated.
                    If strdn = "DN 75/50" And Mat_kan = "SML" Then xdatastrdn = "DN 80/50"
                    If strdn = "DN 110/75" And Mat_kan = "SML" Then xdatastrdn = "DN 100/80"
                    If strdn = "DN 125/110" And Mat_kan = "SML" Then xdatastrdn = "DN 125/100"
                    If strdn = "DN 160/125" And Mat_kan = "SML" Then xdatastrdn = "DN 150/125"
                    If strdn = "DN 200/160" And Mat_kan = "SML" Then xdatastrdn = "DN 200/150"
                    If strdn = "DN 50/40" And Mat_kan = "As" Then xdatastrdn = "DN 56/40"
                    If strdn = "DN 75/50" And Mat_kan = "As" Then xdatastrdn = "DN 70/56"
                    If strdn = "DN 110/75" And Mat_kan = "As" Then xdatastrdn = "DN 100/70"
                    If strdn = "DN 125/110" And Mat_kan = "As" Then xdatastrdn = "DN 125/100"
                    If strdn = "DN 160/125" And Mat_kan = "As" Then xdatastrdn = "DN 150/125"
                    If strdn = "DN 200/160" And Mat_kan = "As" Then xdatastrdn = "DN 200/150"
                    Dim a1, a2, a3, a4 As Double
                    ' a1 and a3 repeat the distances from the origin to p3 and p16. a2 and a4 are
                    ' each socket's X extent: 2.4·kf in socket steps plus 0.4 for the chamfer.
                    a1 = (4.4 - kfb1) * dbvp * kf1 + 0.4 * dbvp
                    a2 = 2.4 * dbvp * kf1 + 0.4 * dbvp
                    a3 = (4.4 - kfb2) * dbmp * kf2 + 0.4 * dbmp
                    a4 = 2.4 * dbmp * kf2 + 0.4 * dbmp
                    Dim xdatades() As TypedValue
                    ' ReDim with 15 creates 16 slots, indices 0 to 15. Slot 0 uses code 1001 for
                    ' the application name, and the remaining slots use 1000 string codes.
                    ReDim xdatades(15)
                    xdatades.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    ' Slots 1 and 4 hold "offset;extent" text for the big and small ends, and
                    ' slots 2, 3, 5 and 6 get "0;0". Double.ToString follows the current culture,
                    ' so the decimal separator depends on system settings.
                    xdatades.SetValue(New TypedValue(1000, a1.ToString + ";" + a2.ToString), 1)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 2)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 3)
                    xdatades.SetValue(New TypedValue(1000, a3.ToString + ";" + a4.ToString), 4)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 5)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 6)
                    ' Slot 7 holds the possibly relabelled size. Slots 8 to 10 copy Tip_kan,
                    ' Mat_kan and Pro_kan, and slot 11 is the constant "Red".
                    xdatades.SetValue(New TypedValue(1000, xdatastrdn), 7)
                    xdatades.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdatades.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdatades.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdatades.SetValue(New TypedValue(1000, "Red"), 11)
                    xdatades.SetValue(New TypedValue(1000, "ISSOred_" & ""), 12)
                    xdatades.SetValue(New TypedValue(1000, "0"), 13)
                    xdatades.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdatades.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim xdatabuf8 As ResultBuffer = New ResultBuffer(xdatades)
                    inseBlockRef.XData = xdatabuf8
                    ' Z is forced to 0 so the reference lies in the XY plane whatever point the
                    ' drag produced.
                    inseBlockRef.Position = New Point3d(inseBlockRef.Position.X, inseBlockRef.Position.Y, 0)
                    ' SetDatabaseDefaults resets layer, color and similar properties to the
                    ' database's current values. The layer must therefore be set after it, or
                    ' strLejer would be overwritten.
                    inseBlockRef.SetDatabaseDefaults(trenutnaBaza)
                    inseBlockRef.Layer = strLejer
                    ' Model space is opened for write only after the user has accepted the drag.
                    Dim modelSpa As BlockTableRecord = trenutnaTrans.GetObject(BT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only the build path sets the model-space Origin to p0.
                    modelSpa.Origin = p0
                    modelSpa.AppendEntity(inseBlockRef)
                    trenutnaTrans.AddNewlyCreatedDBObject(inseBlockRef, True)
                    rat.Dispose()
                    ' One commit saves the new definition, the registered app and the reference
                    ' together.
                    trenutnaTrans.Commit()
                    trenutnaTrans.Dispose()
                Else
                    ' A cancelled reference was never added to the database, so it is disposed
                    ' directly. With no commit, leaving the Using also drops the definition built
                    ' above, and the next call rebuilds it.
                    inseBlockRef.Dispose()
                End If
            Else
                ' This reuse path builds the same name, skips drawing, and goes straight to the
                ' drag.
                Dim BrlIme As String = "ISSOred_REAL" & imeLejera & DN
                refBlockId = BT(BrlIme)
                inseBlockRef = New BlockReference(p0, refBlockId)
                identifikator = 0
                inseBlockRef.Rotation = dbRot
                myDrag = New insertBlock(inseBlockRef)
                acaddoc.Editor.Drag(myDrag)
                ' The RegApp check still runs here, because the definition can exist while
                ' ISSObjekt is not yet registered.
                If identifikator = 1 Then
                    Dim rat As RegAppTable = trenutnaTrans.GetObject(trenutnaBaza.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr = New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        trenutnaTrans.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    ' Keep these relabelling rules and the xdata layout identical to the build
                    ' path so references match whichever path created them.
                    Dim xdatastrdn As String
                    xdatastrdn = strdn
                    If strdn = "DN 75/50" And Mat_kan = "SML" Then xdatastrdn = "DN 80/50"
                    If strdn = "DN 110/75" And Mat_kan = "SML" Then xdatastrdn = "DN 100/80"
                    If strdn = "DN 125/110" And Mat_kan = "SML" Then xdatastrdn = "DN 125/100"
                    If strdn = "DN 160/125" And Mat_kan = "SML" Then xdatastrdn = "DN 150/125"
                    If strdn = "DN 200/160" And Mat_kan = "SML" Then xdatastrdn = "DN 200/150"
                    If strdn = "DN 50/40" And Mat_kan = "As" Then xdatastrdn = "DN 56/40"
                    If strdn = "DN 75/50" And Mat_kan = "As" Then xdatastrdn = "DN 70/56"
                    If strdn = "DN 110/75" And Mat_kan = "As" Then xdatastrdn = "DN 100/70"
                    If strdn = "DN 125/110" And Mat_kan = "As" Then xdatastrdn = "DN 125/100"
                    If strdn = "DN 160/125" And Mat_kan = "As" Then xdatastrdn = "DN 150/125"
                    If strdn = "DN 200/160" And Mat_kan = "As" Then xdatastrdn = "DN 200/150"
                    Dim a1, a2, a3, a4 As Double
                    a1 = (4.4 - kfb1) * dbvp * kf1 + 0.4 * dbvp
                    a2 = 2.4 * dbvp * kf1 + 0.4 * dbvp
                    a3 = (4.4 - kfb2) * dbmp * kf2 + 0.4 * dbmp
                    a4 = 2.4 * dbmp * kf2 + 0.4 * dbmp
                    Dim xdatades() As TypedValue
                    ReDim xdatades(15)
                    xdatades.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    xdatades.SetValue(New TypedValue(1000, a1.ToString + ";" + a2.ToString), 1)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 2)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 3)
                    xdatades.SetValue(New TypedValue(1000, a3.ToString + ";" + a4.ToString), 4)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 5)
                    xdatades.SetValue(New TypedValue(1000, "0;0"), 6)
                    xdatades.SetValue(New TypedValue(1000, xdatastrdn), 7)
                    xdatades.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdatades.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdatades.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdatades.SetValue(New TypedValue(1000, "Red"), 11)
                    xdatades.SetValue(New TypedValue(1000, "ISSOred_" & ""), 12)
                    xdatades.SetValue(New TypedValue(1000, "0"), 13)
                    xdatades.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdatades.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim xdatabuf8 As ResultBuffer = New ResultBuffer(xdatades)
                    inseBlockRef.XData = xdatabuf8
                    inseBlockRef.Position = New Point3d(inseBlockRef.Position.X, inseBlockRef.Position.Y, 0)
                    inseBlockRef.SetDatabaseDefaults(trenutnaBaza)
                    inseBlockRef.Layer = strLejer
                    Dim modelSpa As BlockTableRecord = trenutnaTrans.GetObject(BT(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' Unlike the build path, model-space Origin is left unchanged here.
                    modelSpa.AppendEntity(inseBlockRef)
                    trenutnaTrans.AddNewlyCreatedDBObject(inseBlockRef, True)
                    rat.Dispose()
                    trenutnaTrans.Commit()
                    trenutnaTrans.Dispose()
                Else
                    ' In this path a cancel creates nothing, so the uncommitted transaction leaves
                    ' the drawing as it was.
                    inseBlockRef.Dispose()
                End If
            End If

        End Using

    End Sub
End Module
