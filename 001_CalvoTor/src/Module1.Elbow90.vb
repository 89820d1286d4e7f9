' Draws a 90-degree pipe elbow in the active drawing as a block reference that the user places
' interactively. The block definition is named from imeLejera and the numeric part of the size. It
' is built once from two concentric quarter arcs and two straight legs with collar and chamfer
' outlines, sized by decRad, kf and sirinaDN, and later calls that give the same name reuse it. A
' reference at the origin with the given rotation is passed to Editor.Drag through an insertBlock
' jig, and the shared flag identifikator decides afterwards whether it is kept. A kept reference
' gets sixteen ordered xdata strings under the ISSObjekt application and goes into model space;
' the transaction is committed only in that case.
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Microsoft.VisualBasic
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports System.Drawing.Drawing2D

Partial Public Module Module1

    ''' <summary>
    ''' strdn is a size label such as "DN 110", dbRot is a rotation in radians applied before
    ''' dragging, and imeLejera becomes part of the block name. strTocka is not read here.
    ''' </summary>
    Public Sub Elbow90(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim pointCnt As Point3d = New Point3d(0.0, 0.0, 0.0)
        ' Drops the first three characters of strdn, so "DN 110" (length 6) gives Mid(strdn, 4, 3)
        ' = "110". strdn must have at least three characters, or the length argument turns
        ' negative and Mid throws.
        Dim _SelDN As String = Mid(strdn, 4, (Len(strdn) - 3))
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' The block name depends only on imeLejera and the size digits, so an existing
            ' definition is reused as drawn earlier, even when decRad or sirinaDN now differ.
            If Not bt.Has("ISSOe90_REAL" & imeLejera & "_" & _SelDN) Then
                bt.UpgradeOpen()
                ' Every entity below is built around the local origin pointCnt, so the insertion
                ' point of the block is the corner where the construction starts.
                Dim blockDef As BlockTableRecord = New BlockTableRecord()
                blockDef.Name = "ISSOe90_REAL" & imeLejera & "_" & _SelDN
                Dim ll As Line
                ' The angle literals are radians: 1.5708 is 90°, 3.1416 is 180°, 4.7124 is 270°,
                ' 2.3562 is 135°, 3.9270 is 225° and 5.4978 is 315°. Taking s = sirinaDN and R =
                ' decRad * kf, A and B sit 1.6s above and below the origin.
                Dim APoint As Point3d = PolarPoint(pointCnt, 1.57079633, 1.6 * sirinaDN)
                Dim BPoint As Point3d = PolarPoint(pointCnt, 4.71238898, 1.6 * sirinaDN)
                Dim CPoint As Point3d = PolarPoint(APoint, 0, 1.6 * sirinaDN)
                Dim DPoint As Point3d = PolarPoint(BPoint, 3.141592653, 1.6 * sirinaDN)
                ' E lies 2R left of D and F lies 2R below E, so F is the common centre of both
                ' bend arcs.
                Dim EPoint As Point3d = PolarPoint(DPoint, 3.14159265, 2 * decRad * kf)
                Dim FPoint As Point3d = PolarPoint(EPoint, 4.71238898, 2 * decRad * kf)
                ' Inner arc, radius 2R, from 0° to 90° about F. Its 90° end is exactly E, and its
                ' 0° end is F + (2R, 0), which equals Y further down.
                Dim arcK As Arc = New Autodesk.AutoCAD.DatabaseServices.Arc(FPoint, (2 * decRad) * kf, 0, 1.57079633)
                arcK.SetDatabaseDefaults(db)
                blockDef.AppendEntity(arcK)
                ' Outer arc, with a radius larger by 3.2s, so the drawn pipe width is 3.2s. Its
                ' ends land on G (E shifted up 3.2s) and Z (Y shifted right 3.2s).
                Dim arcL As Arc = New Autodesk.AutoCAD.DatabaseServices.Arc(FPoint, ((2 * decRad) * kf + 3.2 * sirinaDN), 0, 1.57079633)
                arcL.SetDatabaseDefaults(db)
                blockDef.AppendEntity(arcL)
                Dim GPoint As Point3d = PolarPoint(EPoint, 1.57079633, 3.2 * sirinaDN)
                Dim HPoint As Point3d = PolarPoint(EPoint, 4.71238898, 0.7 * sirinaDN)
                Dim IPoint As Point3d = PolarPoint(HPoint, 3.14159265, 0.4 * decRad * kf)
                ' J and P pull 0.3s back inside the collar, and the straight run K–J and R–P has
                ' length 2R.
                Dim JPoint As Point3d = PolarPoint(IPoint, 1.57079633, 0.3 * sirinaDN)
                Dim KPoint As Point3d = PolarPoint(JPoint, 3.14159265, 2 * decRad * kf)
                ' 0.5657s at 45° gives offsets of 0.4s on both axes, so L = K + (−0.4s, +0.4s)
                ' lands at E's height and S lands at G's height. The far end is therefore
                ' chamfered back to the pipe's width of 3.2s.
                Dim LPoint As Point3d = PolarPoint(KPoint, 2.35619449, 0.5657 * sirinaDN)
                Dim NPoint As Point3d = PolarPoint(GPoint, 1.57079633, 0.7 * sirinaDN)
                Dim OPoint As Point3d = PolarPoint(NPoint, 3.14159265, 0.4 * decRad * kf)
                Dim PPoint As Point3d = PolarPoint(OPoint, 4.71238898, 0.3 * sirinaDN)
                Dim RPoint As Point3d = PolarPoint(PPoint, 3.14159265, 2 * decRad * kf)
                Dim SPoint As Point3d = PolarPoint(RPoint, 3.92699082, 0.5657 * sirinaDN)
                ' All straight lines use colour index 50, while the arcs keep the database
                ' defaults.
                ll = New Line(HPoint, NPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(HPoint, IPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(NPoint, OPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(OPoint, IPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ' The two long edges of the leg, each 2R long.
                ll = New Line(JPoint, KPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(PPoint, RPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ' K–R closes the run at the wider 4.0s span (0.3s inside the 4.6s collar), before
                ' the chamfer lines narrow it.
                ll = New Line(KPoint, RPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(RPoint, SPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(KPoint, LPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(LPoint, SPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ' The vertical leg hangs from Y and Z, the 0° ends of the two arcs, and is
                ' mirrored in order: the chamfer comes first, next to the bend, and the collar
                ' comes at the far end.
                Dim YPoint As Point3d = PolarPoint(DPoint, 4.71238898, 2 * decRad * kf)
                Dim ZPoint As Point3d = PolarPoint(YPoint, 0, 3.2 * sirinaDN)
                ' AD = Y + (−0.4s, −0.4s) and AC = Z + (+0.4s, −0.4s), which widen the leg from
                ' 3.2s to 4.0s.
                Dim ADPoint As Point3d = PolarPoint(YPoint, 3.92699082, 0.5657 * sirinaDN)
                Dim AEPoint As Point3d = PolarPoint(ADPoint, 4.71238898, 2 * decRad * kf)
                ' AG and AF step a further 0.3s outward, and AH and AI drop 0.4R, forming the end
                ' collar 4.6s wide.
                Dim AGPoint As Point3d = PolarPoint(AEPoint, 3.14159265, 0.3 * sirinaDN)
                Dim AHPoint As Point3d = PolarPoint(AGPoint, 4.71238898, 0.4 * decRad * kf)
                Dim ACPoint As Point3d = PolarPoint(ZPoint, 5.49778714, 0.5657 * sirinaDN)
                Dim ABPoint As Point3d = PolarPoint(ACPoint, 4.71238898, 2 * decRad * kf)
                Dim AFPoint As Point3d = PolarPoint(ABPoint, 0, 0.3 * sirinaDN)
                Dim AIPoint As Point3d = PolarPoint(AFPoint, 4.71238898, 0.4 * decRad * kf)

                ' The cross line Y–Z marks where the bend meets the vertical leg, matching E–G on
                ' the other side.
                ll = New Line(YPoint, ZPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(YPoint, ADPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(ZPoint, ACPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(ADPoint, ACPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(ADPoint, AEPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(ACPoint, ABPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(AGPoint, AFPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(AGPoint, AHPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(AFPoint, AIPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ll = New Line(AHPoint, AIPoint)
                ll.SetDatabaseDefaults(db)
                ll.ColorIndex = 50
                blockDef.AppendEntity(ll)
                ' Explodable = False keeps users from exploding the references into loose lines
                ' and arcs.
                blockDef.Explodable = False
                bt.Add(blockDef)
                ' The definition exists only inside this transaction. If the drag below is not
                ' accepted, the Using block disposes the transaction without a commit, so the new
                ' definition is rolled back as well.
                tr.AddNewlyCreatedDBObject(blockDef, True)
                ' Deklaracija blok recorda
                Dim blockId As ObjectId = bt(blockDef.Name)
                Dim blockRefCnt As BlockReference
                ' The reference starts at the origin. The jig is expected to move it, because its
                ' position is read back after the drag.
                blockRefCnt = New BlockReference(pointCnt, blockId)
                Dim insertBlockObj As insertBlock
                ' The flag is reset before each drag, so a value of 1 left over from an earlier
                ' call cannot cause an insertion.
                identifikator = 0
                blockRefCnt.Rotation = dbRot
                insertBlockObj = New insertBlock(blockRefCnt)
                doc.Editor.Drag(insertBlockObj)
                ' Only identifikator = 1 counts as an accepted placement; any other value falls
                ' through to disposal.
                If identifikator = 1 Then

                    ' Xdata can only be attached under an application name registered in the
                    ' RegAppTable, so ISSObjekt is added on first use.
                    Dim regTable As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    If Not (regTable.Has("ISSObjekt")) Then
                        regTable.UpgradeOpen()
                        Dim appTableRecord As New RegAppTableRecord
                        appTableRecord.Name = "ISSObjekt"
                        regTable.Add(appTableRecord)
                        tr.AddNewlyCreatedDBObject(appTableRecord, True)
                    End If

                    ' The size label stored in the xdata is remapped for the SML and As materials,
                    ' for example "DN 110" with Mat_kan "SML" becomes "DN 100". Each test is
                    ' separate, but at most one matches a given pair, and all other pairs keep
                    ' strdn unchanged.
                    Dim _SelDNRed As String = strdn
                    If (strdn = "DN 75" And Mat_kan = "SML") Then _SelDNRed = "DN 80"
                    If (strdn = "DN 110" And Mat_kan = "SML") Then _SelDNRed = "DN 100"
                    If (strdn = "DN 160" And Mat_kan = "SML") Then _SelDNRed = "DN 150"
                    If (strdn = "DN 50" And Mat_kan = "As") Then _SelDNRed = "DN 56"
                    If (strdn = "DN 75" And Mat_kan = "As") Then _SelDNRed = "DN 70"
                    If (strdn = "DN 110" And Mat_kan = "As") Then _SelDNRed = "DN 100"
                    If (strdn = "DN 160" And Mat_kan = "As") Then _SelDNRed = "DN 150"


                    Dim duzina, sirina As Double
                    ' The footprint uses decRazlika, not decRad. With decRazlika * kf = 10 and
                    ' sirinaDN = 5, duzina = 44 + 10 = 54 and sirina = 24 + 2 = 26, which is
                    ' stored as "54;26".
                    duzina = (4.4 * decRazlika * kf + 2 * sirinaDN)
                    sirina = (2.4 * decRazlika * kf + 0.4 * sirinaDN)

                    ' Sixteen entries, indexes 0 to 15, with slot 0 holding the application name.
                    ' Any code that reads this xdata by position relies on this order.
                    Dim xdataValues(15) As TypedValue
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' Slots 1 and 2 both hold the same "length;width" pair.
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, duzina.ToString() & ";" & sirina.ToString()), 1)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, duzina.ToString() & ";" & sirina.ToString()), 2)
                    ' Slots 3 to 6 are fixed "0;0" pairs.
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    ' Slot 7 holds the remapped size label, and slots 8 to 10 hold the current
                    ' values of the shared Tip_kan, Mat_kan and Pro_kan.
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, _SelDNRed), 7)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    ' Slot 11 holds the kind code "L90", slot 12 the block name prefix without its
                    ' REAL suffix, and slot 13 "0".
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe90_"), 12)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14) 'sifra1
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15) 'sifra2
                    Dim xDataCnt As ResultBuffer = New ResultBuffer(xdataValues)
                    blockRefCnt.XData = xDataCnt
                    ' Z is forced to 0, so the reference always sits in the XY plane whatever
                    ' elevation the drag produced.
                    blockRefCnt.Position = New Point3d(blockRefCnt.Position.X, blockRefCnt.Position.Y, 0)
                    Dim modelSpace As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this first-creation branch resets the model space origin; the reuse
                    ' branch below leaves it untouched.
                    modelSpace.Origin = pointCnt
                    modelSpace.AppendEntity(blockRefCnt)
                    tr.AddNewlyCreatedDBObject(blockRefCnt, True)
                    regTable.Dispose()
                    ' The commit stores the block definition (when new), the registered app and
                    ' the reference together.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' The reference was never added to the database, so it is disposed directly,
                    ' and the uncommitted transaction discards everything else.
                    blockRefCnt.Dispose()
                End If
            Else

                ' Deklaracija blok recorda
                Dim BlockTabeleRecordName As String = "ISSOe90_REAL" & imeLejera & "_" & _SelDN
                ' Same flow as above, but with the stored definition; only the reference, the app
                ' registration and the xdata are new.
                Dim blockId As ObjectId = bt(BlockTabeleRecordName)
                Dim blockRefCnt As BlockReference
                blockRefCnt = New BlockReference(pointCnt, blockId)
                Dim insertBlockObj As insertBlock
                ' Reset again so that only a drag accepted in this call leads to an insertion.
                identifikator = 0
                blockRefCnt.Rotation = dbRot
                insertBlockObj = New insertBlock(blockRefCnt)
                doc.Editor.Drag(insertBlockObj)
                If identifikator = 1 Then

                    Dim regTable As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    If Not (regTable.Has("ISSObjekt")) Then
                        regTable.UpgradeOpen()
                        Dim appTableRecord As New RegAppTableRecord
                        appTableRecord.Name = "ISSObjekt"
                        regTable.Add(appTableRecord)
                        tr.AddNewlyCreatedDBObject(appTableRecord, True)
                    End If

                    Dim _SelDNRed As String = strdn
                    If (strdn = "DN 75" And Mat_kan = "SML") Then _SelDNRed = "DN 80"
                    If (strdn = "DN 110" And Mat_kan = "SML") Then _SelDNRed = "DN 100"
                    If (strdn = "DN 160" And Mat_kan = "SML") Then _SelDNRed = "DN 150"
                    If (strdn = "DN 50" And Mat_kan = "As") Then _SelDNRed = "DN 56"
                    If (strdn = "DN 75" And Mat_kan = "As") Then _SelDNRed = "DN 70"
                    If (strdn = "DN 110" And Mat_kan = "As") Then _SelDNRed = "DN 100"
                    If (strdn = "DN 160" And Mat_kan = "As") Then _SelDNRed = "DN 150"


                    Dim duzina, sirina As Double
                    duzina = (4.4 * decRazlika * kf + 2 * sirinaDN)
                    sirina = (2.4 * decRazlika * kf + 0.4 * sirinaDN)

                    Dim xdataValues(15) As TypedValue
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, duzina.ToString() & ";" & sirina.ToString()), 1)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, duzina.ToString() & ";" & sirina.ToString()), 2)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, _SelDNRed), 7)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe90_"), 12)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14) 'sifra1
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15) 'sifra2
                    Dim xDataCnt As ResultBuffer = New ResultBuffer(xdataValues)
                    blockRefCnt.XData = xDataCnt
                    blockRefCnt.Position = New Point3d(blockRefCnt.Position.X, blockRefCnt.Position.Y, 0)
                    Dim modelSpace As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Unlike the creation branch, model space Origin is not set here.
                    modelSpace.AppendEntity(blockRefCnt)
                    tr.AddNewlyCreatedDBObject(blockRefCnt, True)
                    regTable.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' A cancelled drag leaves the drawing unchanged, because nothing was added to
                    ' model space and there is no commit.
                    blockRefCnt.Dispose()
                End If


            End If
        End Using


    End Sub

End Module
