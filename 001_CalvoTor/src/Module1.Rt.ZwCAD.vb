' Draws a non-explodable block made of two circles and an outline of lines, with sizes taken from
' two integer values. The block is stored once in the block table under a name built from a layer
' tag and the size string. The user places one reference of it by dragging with an insertBlock
' jig. All work runs in one transaction, which is committed only when the shared identifikator
' flag reads 1 after the drag. An accepted reference is moved to Z = 0, put on the strLejer layer
' and tagged with MELREMEXObjekt XData: two spacing values, a relabelled DN size and the
' module-level Tip_kan, Mat_kan and Pro_kan strings.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

Partial Public Module Module1


    ''' <summary>
    ''' strdn must contain at least one slash, such as "110/75", or ss(1) throws. decDNveci sizes
    ''' the circles and decDNmanji sizes the outline. dbRot is the starting rotation of the dragged
    ''' reference. imeLejera becomes part of the block name, so each tag and size pair gets its own
    ''' definition.
    ''' </summary>
    Public Sub Rt(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim acDoc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As ZwSoft.ZwCAD.DatabaseServices.Database = acDoc.Database
        Dim ss() As String = strdn.Split("/"c)
        ' Joins the first two parts without the slash, so "110/75" gives "11075" for the block
        ' name; any third part is ignored.
        Dim strDNime As String = ss(0) + ss(1)
        ' Sizes are divided by 32 to get drawing units: for 110 and 75, debeljina = 3.4375 and
        ' kDNmanji = 2.34375, which gives circle radii of 5.5 and 7.90625.
        Dim debeljina As Double = decDNveci / 32
        Dim tt As Double = decDNveci / decDNmanji
        Dim kDNmanji As Double = decDNmanji / 32
        Dim pointCentar As Point3d = New Point3d(0, 0, 0)
        ' Every change Rt makes, including a newly defined block, belongs to this transaction, so
        ' leaving it without Commit discards all of it.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Otvaranje BlockTable za citanje 
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            Dim node As ObjectId
            node = New ObjectId
            Dim circbig As Circle
            Dim circsmal As Circle
            ' The definition is built only when the name is missing; otherwise the Else branch
            ' reuses the stored one, so edits to the geometry below reach only names not yet
            ' present in the drawing.
            If acBlkTbl.Has("MELREMEXOrt_REAL" + imeLejera + strDNime) = False Then
                'Ako block jos nije inicijalizovan, uradi ovo 
                acBlkTbl.UpgradeOpen()
                acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = "MELREMEXOrt_REAL" + imeLejera + strDNime
                ' A non-explodable definition keeps its references from being broken into loose
                ' entities by the EXPLODE command.
                acBlkTblRec.Explodable = False
                'Dodaje novo-kreirani block table record u block table 
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                ' Both circles are centred on the block origin, so that point is the insertion
                ' point of every reference.
                circbig = New Circle
                circbig.SetDatabaseDefaults(acCurDb)
                circbig.Center = pointCentar
                circbig.Radius = 1.6 * debeljina
                circbig.ColorIndex = 50
                acBlkTblRec.AppendEntity(circbig)
                acTrans.AddNewlyCreatedDBObject(circbig, True)
                ' circsmal actually gets the larger radius, 2.3 * debeljina against 1.6 *
                ' debeljina for circbig. This outer radius is reused for the slanted end lines and
                ' inside odstojanjeSD.
                circsmal = New Circle
                circsmal.SetDatabaseDefaults(acCurDb)
                circsmal.Center = pointCentar
                circsmal.Radius = 2.3 * debeljina
                circsmal.ColorIndex = 50
                acBlkTblRec.AppendEntity(circsmal)
                acTrans.AddNewlyCreatedDBObject(circsmal, True)

                Dim pCentar As Point3d
                ' pCentar lies on the positive X axis, 4.4 * kDNmanji * kf2 + 0.4 * kDNmanji
                ' beyond the outer circle. kf2 is a module-level factor that stretches only the
                ' horizontal lengths. The same expression is stored later as the first XData
                ' distance, so the two must change together.
                pCentar = PolarPoint(pointCentar, 0, 4.4 * kDNmanji * kf2 + 2.3 * debeljina + 0.4 * kDNmanji)
                Dim p1 As Point3d
                ' The angle constants are radians: 4.71238898 ≈ 3π/2 and 1.57079633 ≈ π/2. So p1
                ' sits 2.3 * kDNmanji below pCentar and p2 sits 4.6 * kDNmanji above p1, making l
                ' a vertical edge centred on pCentar.
                p1 = PolarPoint(pCentar, 4.71238898, 2.3 * kDNmanji)
                Dim p2 As Point3d
                p2 = PolarPoint(p1, 1.57079633, 4.6 * kDNmanji)

                Dim l As Line
                l = New Line(p1, p2)
                l.SetDatabaseDefaults(acCurDb)
                l.ColorIndex = 50
                acBlkTblRec.AppendEntity(l)
                acTrans.AddNewlyCreatedDBObject(l, True)
                Dim p21 As Point3d
                ' 3.14159265 ≈ π, so p21 steps left of p1 by 0.4 * kDNmanji * kf2. p3 then rises
                ' 0.3 * kDNmanji and p4 runs a further 2 * kDNmanji * kf2 left, giving the lower
                ' stepped edge.
                p21 = PolarPoint(p1, 3.14159265, 0.4 * kDNmanji * kf2)
                Dim l21 As Line
                l21 = New Line(p1, p21)
                l21.SetDatabaseDefaults(acCurDb)
                l21.ColorIndex = 50
                acBlkTblRec.AppendEntity(l21)
                acTrans.AddNewlyCreatedDBObject(l21, True)
                Dim p3 As Point3d
                p3 = PolarPoint(p21, 1.57079633, 0.3 * kDNmanji)
                Dim l3 As Line
                l3 = New Line(p21, p3)
                l3.SetDatabaseDefaults(acCurDb)
                l3.ColorIndex = 50
                acBlkTblRec.AppendEntity(l3)
                acTrans.AddNewlyCreatedDBObject(l3, True)
                Dim p4 As Point3d
                p4 = PolarPoint(p3, 3.14159265, 2 * kDNmanji * kf2)
                Dim l4 As Line
                l4 = New Line(p3, p4)
                l4.SetDatabaseDefaults(acCurDb)
                l4.ColorIndex = 50
                acBlkTblRec.AppendEntity(l4)
                acTrans.AddNewlyCreatedDBObject(l4, True)
                Dim p5 As Point3d
                ' 0.5657 is close to 0.4 * √2 and 2.35619449 ≈ 3π/4, so p5 lies 0.4 * kDNmanji
                ' left of and 0.4 * kDNmanji above p4, a 45° chamfer.
                p5 = PolarPoint(p4, 2.35619449, 0.5657 * kDNmanji)
                Dim l5 As Line
                l5 = New Line(p4, p5)
                l5.SetDatabaseDefaults(acCurDb)
                l5.ColorIndex = 50
                acBlkTblRec.AppendEntity(l5)
                acTrans.AddNewlyCreatedDBObject(l5, True)
                Dim p211 As Point3d
                ' The upper edge mirrors the lower one about the horizontal line through pCentar,
                ' starting from p2.
                p211 = PolarPoint(p2, 3.14159265, 0.4 * kDNmanji * kf2)
                Dim l211 As Line
                l211 = New Line(p2, p211)
                l211.SetDatabaseDefaults(acCurDb)
                l211.ColorIndex = 50
                acBlkTblRec.AppendEntity(l211)
                acTrans.AddNewlyCreatedDBObject(l211, True)
                Dim p31 As Point3d
                p31 = PolarPoint(p211, 4.71238898, 0.3 * kDNmanji)
                Dim l31 As Line
                ' l31 joins p211 straight down to p21; p31 is used only as the start of l41.
                l31 = New Line(p211, p21)
                l31.SetDatabaseDefaults(acCurDb)
                l31.ColorIndex = 50
                acBlkTblRec.AppendEntity(l31)
                acTrans.AddNewlyCreatedDBObject(l31, True)
                Dim p41 As Point3d
                p41 = PolarPoint(p31, 3.14159265, 2 * kDNmanji * kf2)
                Dim l41 As Line
                l41 = New Line(p31, p41)
                l41.SetDatabaseDefaults(acCurDb)
                l41.ColorIndex = 50
                acBlkTblRec.AppendEntity(l41)
                acTrans.AddNewlyCreatedDBObject(l41, True)
                Dim p51 As Point3d
                ' 3.92699082 ≈ 5π/4, so p51 lies 0.4 * kDNmanji left of and below p41, mirroring
                ' p5 across the axis.
                p51 = PolarPoint(p41, 3.92699082, 0.5657 * kDNmanji)
                Dim l51 As Line
                l51 = New Line(p41, p51)
                l51.SetDatabaseDefaults(acCurDb)
                l51.ColorIndex = 50

                acBlkTblRec.AppendEntity(l51)
                acTrans.AddNewlyCreatedDBObject(l51, True)
                Dim l61 As Line
                ' l61 is the vertical line joining the left ends of the two long horizontal edges,
                ' and l612 joins the two chamfer ends.
                l61 = New Line(p4, p41)
                l61.SetDatabaseDefaults(acCurDb)
                l61.ColorIndex = 50
                acBlkTblRec.AppendEntity(l61)
                acTrans.AddNewlyCreatedDBObject(l61, True)
                Dim l612 As Line
                l612 = New Line(p5, p51)
                l612.SetDatabaseDefaults(acCurDb)
                l612.ColorIndex = 50
                acBlkTblRec.AppendEntity(l612)
                acTrans.AddNewlyCreatedDBObject(l612, True)

                Dim pCent As Point3d
                ' 5.51524044 rad is 316° and 0.767944871 rad is 44°, so pCent and pCent2 lie on
                ' the outer circle 44° below and above the X axis. The lower chamfer end p5 links
                ' to pCent and the upper one p51 links to pCent2.
                pCent = PolarPoint(pointCentar, 5.51524044, 2.3 * debeljina)
                Dim l63 As Line
                ' l63 and l64 get no ColorIndex, so unlike the rest of the outline they keep the
                ' colour given by SetDatabaseDefaults.
                l63 = New Line(p5, pCent)
                l63.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(l63)
                acTrans.AddNewlyCreatedDBObject(l63, True)

                Dim pCent2 As Point3d
                pCent2 = PolarPoint(pointCentar, 0.767944871, 2.3 * debeljina)
                Dim l64 As Line
                l64 = New Line(p51, pCent2)
                l64.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(l64)
                acTrans.AddNewlyCreatedDBObject(l64, True)
                ' node is the id of the definition just added. The reference starts at the origin
                ' and gets its place only through the drag.
                node = acBlkTbl(acBlkTblRec.Name)
                Dim imens As New BlockReference(pointCentar, node)
                ' identifikator is a module-level flag, cleared here and read after Editor.Drag
                ' returns. Only the value 1 stores the reference; the PromptResult of Drag itself
                ' is not inspected.
                identifikator = 0
                imens.Rotation = dbRot
                Dim ins = New insertBlock(imens)
                acDoc.Editor.Drag(ins)
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    ' Passing 0 means OpenMode.ForRead. The table is upgraded only when the name
                    ' is missing, because XData may carry only registered application names.
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, 0)
                    If acRegAppTbl.Has("MELREMEXObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "MELREMEXObjekt" 'set name of your Xdata 
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' strdn1 is only the label written into XData; the block name still uses the
                    ' unmapped strDNime. For SML or As a matching pair is rewritten, e.g. "110/75"
                    ' becomes "100/80" with SML and "100/70" with As. Other combinations keep
                    ' strdn. Each test reads the original strdn, so at most one assignment
                    ' applies.
                    Dim strdn1 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        strdn1 = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        strdn1 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        strdn1 = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        strdn1 = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        strdn1 = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        strdn1 = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        strdn1 = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        strdn1 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        strdn1 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        strdn1 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        strdn1 = "200/150"
                    End If
                    If strdn = "50/50" And Mat_kan = "As" Then
                        strdn1 = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        strdn1 = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        strdn1 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        strdn1 = "150/150"
                    End If
                    If strdn = "50/32" And Mat_kan = "As" Then
                        strdn1 = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        strdn1 = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        strdn1 = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        strdn1 = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        strdn1 = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        strdn1 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        strdn1 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        strdn1 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        strdn1 = "200/150"
                    End If
                    'Postavi vrednosti medjusobnih odstojanja objekata
                    Dim odstojanjeSD As Double
                    ' odstojanjeSD repeats the origin-to-pCentar distance. odstojanjeSP is the
                    ' horizontal reach from the vertical edge to a chamfer end: 0.4 + 2 times
                    ' kDNmanji * kf2, plus the 0.4 * kDNmanji chamfer.
                    odstojanjeSD = 4.4 * kDNmanji * kf2 + 2.3 * debeljina + 0.4 * kDNmanji
                    Dim odstojanjeSP As Double
                    odstojanjeSP = 2.4 * kDNmanji * kf2 + 0.4 * kDNmanji

                    ' The XData layout is positional. Group 1001 names the application, then come
                    ' 1000 strings: both distances joined by ";", five "0;0" pairs, "DN " plus the
                    ' label, the three module-level strings, then fixed tags. Double.ToString
                    ' follows the current culture, so the decimal separator depends on machine
                    ' settings.
                    Dim rbbNum = New ResultBuffer(
                                    New TypedValue(1001, "MELREMEXObjekt"),
                                    New TypedValue(1000, odstojanjeSD.ToString + ";" + odstojanjeSP.ToString),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "DN " + strdn1),
                                    New TypedValue(1000, Tip_kan),
                                    New TypedValue(1000, Mat_kan),
                                    New TypedValue(1000, Pro_kan),
                                    New TypedValue(1000, "R90"),
                                    New TypedValue(1000, "MELREMEXOrt_"),
                                    New TypedValue(1000, "0"),
                                    New TypedValue(1000, "MelremexObjekt"),
                                    New TypedValue(1000, "MelremexObjekt"))
                    imens.XData = rbbNum

                    ' Z is forced to 0 so the stored reference lies on the XY plane whatever
                    ' elevation the drag left.
                    imens.Position = New Point3d(imens.Position.X, imens.Position.Y, 0)
                    imens.SetDatabaseDefaults(acCurDb) 'Ensures the properties of the BlockReference column with that of the database
                    ' Layer is assigned after SetDatabaseDefaults, which would otherwise replace
                    ' it with the database's current layer.
                    imens.Layer = strLejer
                    Dim acBlkTblRec1 As BlockTableRecord
                    ' Model space is opened for write only after acceptance, so a cancelled drag
                    ' never touches it.
                    acBlkTblRec1 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch sets the model-space Origin, here to the block origin.
                    acBlkTblRec1.Origin = pointCentar
                    acBlkTblRec1.AppendEntity(imens)
                    acTrans.AddNewlyCreatedDBObject(imens, True)

                    acRegAppTbl.Dispose()
                    ' Commit stores the new definition, the application name and the reference in
                    ' one step.
                    acTrans.Commit()
                    acTrans.Dispose()

                Else
                    ' For any flag value other than 1, the unsaved reference is disposed and the
                    ' transaction ends uncommitted. The new definition is rolled back too and gets
                    ' rebuilt on the next call.
                    imens.Dispose()
                End If
            Else
                ' This is the same name tested above. Reaching this branch means it exists, so the
                ' indexer lookup finds it.
                Dim insName As String = "MELREMEXOrt_REAL" + imeLejera + strDNime
                'Ako block je vec inicijalizovan, uzmi je od block table 
                Dim node1 As ObjectId
                node1 = acBlkTbl(insName)
                'Kreiraj novu instancu od block reference za start point // the origin of the block table record.
                Dim imens1 As New BlockReference(pointCentar, node1)
                ' From here the flow mirrors the first branch, but cancelling loses only the
                ' reference, not a definition.
                identifikator = 0
                imens1.Rotation = dbRot
                Dim ins = New insertBlock(imens1)
                acDoc.Editor.Drag(ins)
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    If acRegAppTbl.Has("MELREMEXObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "MELREMEXObjekt" 'set name of your Xdata 
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    Dim strdn1 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        strdn1 = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        strdn1 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        strdn1 = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        strdn1 = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        strdn1 = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        strdn1 = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        strdn1 = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        strdn1 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        strdn1 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        strdn1 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        strdn1 = "200/150"
                    End If
                    If strdn = "50/50" And Mat_kan = "As" Then
                        strdn1 = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        strdn1 = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        strdn1 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        strdn1 = "150/150"
                    End If
                    If strdn = "50/32" And Mat_kan = "As" Then
                        strdn1 = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        strdn1 = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        strdn1 = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        strdn1 = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        strdn1 = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        strdn1 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        strdn1 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        strdn1 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        strdn1 = "200/150"
                    End If
                    'Postavi vrednosti medjusobnih odstojanja objekata
                    Dim odstojanjeSD As Double
                    ' Module1.kDNmanji and kDNveci here are module-level fields, not the locals
                    ' computed at the start of Rt. The unqualified kDNmanji on the SP line is the
                    ' local.
                    odstojanjeSD = 4.4 * Module1.kDNmanji * kf2 + 2.3 * kDNveci + 0.4 * Module1.kDNmanji
                    Dim odstojanjeSP As Double
                    odstojanjeSP = 2.4 * kDNmanji * kf2 + 0.4 * kDNmanji

                    Dim rbbNum = New ResultBuffer(
                                    New TypedValue(1001, "MELREMEXObjekt"),
                                    New TypedValue(1000, odstojanjeSD.ToString + ";" + odstojanjeSP.ToString),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "0;0"),
                                    New TypedValue(1000, "DN " + strdn1),
                                    New TypedValue(1000, Tip_kan),
                                    New TypedValue(1000, Mat_kan),
                                    New TypedValue(1000, Pro_kan),
                                    New TypedValue(1000, "R90"),
                                    New TypedValue(1000, "MELREMEXOrt_"),
                                    New TypedValue(1000, "0"),
                                    New TypedValue(1000, "MelremexObjekt"),
                                    New TypedValue(1000, "MelremexObjekt"))
                    ' Same positional XData layout as the first branch, so readers of it need not
                    ' know which branch placed the reference.
                    imens1.XData = rbbNum

                    imens1.Position = New Point3d(imens1.Position.X, imens1.Position.Y, 0)
                    imens1.SetDatabaseDefaults(acCurDb) 'Ensures the properties of the BlockReference column with that of the database
                    imens1.Layer = strLejer
                    Dim acBlkTblRec1 As BlockTableRecord
                    acBlkTblRec1 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' This branch leaves the model-space Origin untouched.
                    acBlkTblRec1.AppendEntity(imens1)
                    acTrans.AddNewlyCreatedDBObject(imens1, True)
                    acRegAppTbl.Dispose()
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' A cancelled placement discards only this reference object; the stored
                    ' definition remains for later calls.
                    imens1.Dispose()
                End If

            End If
        End Using
    End Sub
End Module
