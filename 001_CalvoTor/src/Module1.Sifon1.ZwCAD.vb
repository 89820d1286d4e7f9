Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry


Partial Public Module Module1

    ''' <summary>
    ''' Draws the siphon symbol and lets the user drag it into place. The block definition is named
    ''' from imeLejera and decDNveci, but the placed reference goes on the layer in strLejer. dbRot
    ''' is written to BlockReference.Rotation, which is in radians.
    ''' </summary>
    Public Sub Sifon1(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)

        ' Everything below works on the drawing that is active when the call starts. The block
        ' table, the drag and model space all come from this one document's database.
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' All symbol lengths are multiples of 1.5625. For example, 4.4 * dvaCet = 6.875 and 2.0 *
        ' dvaCet = 3.125.
        Dim dvaCet As Double = 1.5625
        ' Only the circle's radius uses this value. Every point is derived from dvaCet, so
        ' changing duplo resizes the circle without moving any line.
        Dim duplo As Double = 1.5625
        ' This point is both the centre of the geometry inside the definition and the base point
        ' of the reference. The symbol therefore turns by dbRot about the circle's centre.
        Dim centarIzometrija As New Point3d(0, 0, 0)
        ' One transaction covers building the definition, the drag and the insertion. A new
        ' definition and its first reference are therefore kept or dropped together.
        Using t As Transaction = db.TransactionManager.StartTransaction()
            ' The table is opened for read first. It is upgraded to write only when a new
            ' definition has to be added.
            Dim bt As BlockTable = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' The geometry is built only when no definition with this name exists. Later calls
            ' reuse the stored block, so changes to the drawing code below do not reach drawings
            ' that already hold the name.
            If Not bt.Has("ISSOsif1_REAL" & imeLejera & decDNveci.ToString) Then
                ' UpgradeOpen is needed before bt.Add because the table was opened for read.
                bt.UpgradeOpen()
                ' Explodable is fixed when the definition is created, so no reference to a
                ' definition built here can be exploded into loose lines.
                Dim btr As New BlockTableRecord() With {
                    .Name = "ISSOsif1_REAL" & imeLejera & decDNveci.ToString,
                    .Explodable = False
                }
                ' The record is added to the table before any entity is appended. Each entity
                ' below is then registered with the transaction right after AppendEntity.
                bt.Add(btr)
                t.AddNewlyCreatedDBObject(btr, True)
                'Isscrtati cist izometrijski crtez
                'crtanje loptastog ventila
                Dim piSloptastiVentil As Point3d = PolarPoint(centarIzometrija, 0, 4.4 * dvaCet * kf1 + 4.4 * dvaCet)
                ' Steps down 2.3 * dvaCet = 3.59375, so with kf1 = 1 the outer vertical begins at
                ' (13.75, -3.59375).
                Dim drugiSloptastiVentil As Point3d = PolarPoint(piSloptastiVentil, Pi * (270 / 180), 2.3 * dvaCet)
                Dim ltockaSlop As Point3d
                ' piSloptastiVentil only serves as a waypoint. The drawn outline starts at
                ' ltockaSlop.
                ltockaSlop = drugiSloptastiVentil
                Dim drugatockaSlop As Point3d
                ' 4.6 * dvaCet is twice the 2.3 * dvaCet step down, so this vertical is centred on
                ' the symbol's axis and runs from -3.59375 to +3.59375.
                drugatockaSlop = PolarPoint(ltockaSlop, Pi * (90 / 180), 4.6 * dvaCet)
                Dim linSlop As New Line(ltockaSlop, drugatockaSlop)
                linSlop.SetDatabaseDefaults(db)
                linSlop.ColorIndex = 50
                btr.AppendEntity(linSlop)
                t.AddNewlyCreatedDBObject(linSlop, True)
                Dim treceSlop As Point3d
                ' Like every horizontal run in this symbol, this length scales with kf1, while
                ' vertical and diagonal steps do not. With kf1 = 1, treceSlop lands at x = 13.125.
                treceSlop = PolarPoint(ltockaSlop, 180 * (Pi / 180), 0.4 * dvaCet * kf1)
                Dim linDva As New Line(ltockaSlop, treceSlop)
                linDva.SetDatabaseDefaults(db)
                linDva.ColorIndex = 50
                btr.AppendEntity(linDva)
                t.AddNewlyCreatedDBObject(linDva, True)
                ' Rises 0.3 * dvaCet = 0.46875 to y = -3.125, which is -2.0 * dvaCet.
                Dim cetvrtaSlop As Point3d = PolarPoint(treceSlop, Pi * (90.0 / 180.0), 0.3 * dvaCet)
                Dim linSlop3 As New Line(treceSlop, cetvrtaSlop)
                linSlop3.SetDatabaseDefaults(db)
                linSlop3.ColorIndex = 50
                btr.AppendEntity(linSlop3)
                t.AddNewlyCreatedDBObject(linSlop3, True)
                ' With kf1 = 1, petaSlop is at (10, -3.125).
                Dim petaSlop As Point3d = PolarPoint(cetvrtaSlop, Pi * (180.0 / 180.0), 2.0 * dvaCet * kf1)
                Dim linSlop4 As New Line(cetvrtaSlop, petaSlop)
                linSlop4.SetDatabaseDefaults(db)
                linSlop4.ColorIndex = 50
                btr.AppendEntity(linSlop4)
                t.AddNewlyCreatedDBObject(linSlop4, True)
                ' 0.5657 is about 0.4 * sqrt(2), so this 135 degree leg moves 0.4 * dvaCet both
                ' left and up. The 45, 225 and 315 degree legs below follow the same rule.
                Dim plSlop As Point3d = PolarPoint(petaSlop, Pi * (135.0 / 180.0), 0.5657 * dvaCet)
                Dim linSlop5 As New Line(petaSlop, plSlop)
                linSlop5.SetDatabaseDefaults(db)
                linSlop5.ColorIndex = 50
                btr.AppendEntity(linSlop5)
                t.AddNewlyCreatedDBObject(linSlop5, True)
                ' This is the top counterpart of treceSlop, 0.4 * dvaCet * kf1 left of the outer
                ' vertical's upper end, at (13.125, 3.59375) for kf1 = 1.
                Dim petaSlopdva As Point3d = PolarPoint(drugatockaSlop, Pi * (180.0 / 180.0), 0.4 * dvaCet * kf1)
                Dim linSlop6 As New Line(drugatockaSlop, petaSlopdva)
                linSlop6.SetDatabaseDefaults(db)
                linSlop6.ColorIndex = 50
                btr.AppendEntity(linSlop6)
                t.AddNewlyCreatedDBObject(linSlop6, True)
                ' sestaSlop mirrors cetvrtaSlop across the axis, at y = +2.0 * dvaCet.
                Dim sestaSlop As Point3d = PolarPoint(petaSlopdva, Pi * (270.0 / 180.0), 0.3 * dvaCet)
                ' Joins petaSlopdva and treceSlop into a second vertical. It is just inside the
                ' outer one and has the same length.
                Dim linSlop7 As New Line(petaSlopdva, treceSlop)
                linSlop7.SetDatabaseDefaults(db)
                linSlop7.ColorIndex = 50
                btr.AppendEntity(linSlop7)
                t.AddNewlyCreatedDBObject(linSlop7, True)
                ' With kf1 = 1, sedamSlop is at (10, 3.125), directly above petaSlop.
                Dim sedamSlop As Point3d = PolarPoint(sestaSlop, Pi * (180.0 / 180.0), 2.0 * dvaCet * kf1)
                Dim linSlop8 As New Line(sestaSlop, sedamSlop)
                linSlop8.SetDatabaseDefaults(db)
                linSlop8.ColorIndex = 50
                btr.AppendEntity(linSlop8)
                t.AddNewlyCreatedDBObject(linSlop8, True)
                ' With kf1 = 1, osamSlop ends at (9.375, 2.5), mirroring plSlop at (9.375, -2.5).
                Dim osamSlop As Point3d = PolarPoint(sedamSlop, Pi * (225.0 / 180.0), 0.5657 * dvaCet)
                Dim linSlop9 As New Line(sedamSlop, osamSlop)
                linSlop9.SetDatabaseDefaults(db)
                linSlop9.ColorIndex = 50
                btr.AppendEntity(linSlop9)
                t.AddNewlyCreatedDBObject(linSlop9, True)
                ' Vertical at x = 10 for kf1 = 1, spanning ±2.0 * dvaCet between the two step
                ' levels.
                Dim linSlop10 As New Line(petaSlop, sedamSlop)
                linSlop10.SetDatabaseDefaults(db)
                linSlop10.ColorIndex = 50
                btr.AppendEntity(linSlop10)
                t.AddNewlyCreatedDBObject(linSlop10, True)
                ' A vertical one diagonal step further in, at x = 9.375 for kf1 = 1, spanning ±1.6
                ' * dvaCet.
                Dim linSlop11 As New Line(plSlop, osamSlop)
                linSlop11.SetDatabaseDefaults(db)
                linSlop11.ColorIndex = 50
                btr.AppendEntity(linSlop11)
                t.AddNewlyCreatedDBObject(linSlop11, True)
                ' The kf1 terms cancel here: 4.4 - 0.4 - 2.0 - 2.0 = 0. So for any kf1, devetaSlop
                ' sits at x = 4.0 * dvaCet = 6.25, on the right side of the square drawn below.
                ' With kf1 = 0 this run and the next have zero length.
                Dim devetaSlop As Point3d = PolarPoint(plSlop, Pi * (180.0 / 180.0), 2.0 * dvaCet * kf1)
                ' This line and the next take no ColorIndex, so they keep the database default
                ' colour instead of 50.
                Dim linSlop12 As New Line(plSlop, devetaSlop)
                linSlop12.SetDatabaseDefaults(db)
                btr.AppendEntity(linSlop12)
                t.AddNewlyCreatedDBObject(linSlop12, True)
                ' desetaSlop lands at the same x, 6.25, but at y = +2.5. Both right-hand
                ' connectors therefore end on the square's right side, 1.6 * dvaCet either side of
                ' the axis.
                Dim desetaSlop As Point3d = PolarPoint(osamSlop, Pi * (180.0 / 180.0), 2.0 * dvaCet * kf1)
                Dim linSlop13 As New Line(osamSlop, desetaSlop)
                linSlop13.SetDatabaseDefaults(db)
                btr.AppendEntity(linSlop13)
                t.AddNewlyCreatedDBObject(linSlop13, True)
                'crtanje kuglicnog ventila
                Dim circlkslop2 As New Circle
                circlkslop2.SetDatabaseDefaults(db)
                ' The circle is centred on the insertion base point, inside the square drawn next.
                circlkslop2.Center = centarIzometrija
                ' Radius 3.0 * 1.5625 = 4.6875.
                circlkslop2.Radius = 3.0 * duplo
                circlkslop2.ColorIndex = 50
                btr.AppendEntity(circlkslop2)
                t.AddNewlyCreatedDBObject(circlkslop2, True)
                ' The four points below form a square 8 * dvaCet = 12.5 wide, centred on the
                ' origin.
                Dim osam2Para As Point3d = PolarPoint(centarIzometrija, Math.PI * (180.0 / 180.0), 4.0 * dvaCet)
                Dim devet2Para As Point3d = PolarPoint(osam2Para, Math.PI * (90.0 / 180.0), 4.0 * dvaCet)
                Dim deset2Para As Point3d = PolarPoint(osam2Para, Math.PI * (270.0 / 180.0), 4.0 * dvaCet)
                Dim jedan2Para As Point3d = PolarPoint(centarIzometrija, 0 * (Math.PI / 180.0), 4.0 * dvaCet)
                Dim dva2Para As Point3d = PolarPoint(jedan2Para, Math.PI * (90.0 / 180.0), 4.0 * dvaCet)
                Dim tri2Para As Point3d = PolarPoint(jedan2Para, Math.PI * (270.0 / 180.0), 4.0 * dvaCet)
                ' cetiriKuglicni and petKuglicni lie on the square's left side at ±1.6 * dvaCet =
                ' ±2.5. The left-hand part's two connectors end at these points.
                Dim cetiriKuglicni As Point3d = PolarPoint(osam2Para, Math.PI * (90.0 / 180.0), 1.6 * dvaCet)
                Dim petKuglicni As Point3d = PolarPoint(osam2Para, Math.PI * (270.0 / 180.0), 1.6 * dvaCet)
                ' The four lines that follow are the square's left, right, bottom and top sides,
                ' in that order. Each side spans from -6.25 to +6.25.
                Dim linKugl2 As New Line(devet2Para, deset2Para)
                linKugl2.SetDatabaseDefaults(db)
                linKugl2.ColorIndex = 50
                btr.AppendEntity(linKugl2)
                t.AddNewlyCreatedDBObject(linKugl2, True)
                Dim linKugl3 As New Line(dva2Para, tri2Para)
                linKugl3.SetDatabaseDefaults(db)
                linKugl3.ColorIndex = 50
                btr.AppendEntity(linKugl3)
                t.AddNewlyCreatedDBObject(linKugl3, True)
                Dim linKugl4 As New Line(deset2Para, tri2Para)
                linKugl4.SetDatabaseDefaults(db)
                linKugl4.ColorIndex = 50
                btr.AppendEntity(linKugl4)
                t.AddNewlyCreatedDBObject(linKugl4, True)
                Dim linKugl5 As New Line(devet2Para, dva2Para)
                linKugl5.SetDatabaseDefaults(db)
                linKugl5.ColorIndex = 50
                btr.AppendEntity(linKugl5)
                t.AddNewlyCreatedDBObject(linKugl5, True)
                Dim lokalPoint As Point3d
                ' Moves left of osam2Para by the same distance stored as xD1, then down 1.6 *
                ' dvaCet. This keeps the left part level with the square's side points.
                lokalPoint = PolarPoint(PolarPoint(osam2Para, Pi * (180.0 / 180.0), (4.4 * dvaCet * kf1) + (0.4 * dvaCet)), Pi * (270.0 / 180.0), 1.6 * dvaCet)
                Dim lokalPointVrh As Point3d
                ' Spans 3.2 * dvaCet = 5, from -2.5 to +2.5, matching cetiriKuglicni and
                ' petKuglicni.
                lokalPointVrh = PolarPoint(lokalPoint, Pi * (90.0 / 180.0), 3.2 * dvaCet)
                ' This is the outer vertical of the left part. With kf1 = 1 it sits at x = -13.75,
                ' the same distance from the centre as the right part's outer vertical.
                Dim linKugl6 As New Line(lokalPoint, lokalPointVrh)
                linKugl6.SetDatabaseDefaults(db)
                linKugl6.ColorIndex = 50
                btr.AppendEntity(linKugl6)
                t.AddNewlyCreatedDBObject(linKugl6, True)
                Dim lokalPoint2 As Point3d
                ' With kf1 = 1, lokalPoint2 is (-13.125, -3.125), the same height as cetvrtaSlop
                ' on the right.
                lokalPoint2 = PolarPoint(lokalPoint, Pi * (315.0 / 180.0), 0.5657 * dvaCet)
                Dim linKugl7 As New Line(lokalPoint, lokalPoint2)
                linKugl7.SetDatabaseDefaults(db)
                linKugl7.ColorIndex = 50
                btr.AppendEntity(linKugl7)
                t.AddNewlyCreatedDBObject(linKugl7, True)
                Dim lokalPoint3 As Point3d
                ' With kf1 = 1, this run ends at (-10, -3.125). Below, lokalPoint4 drops to
                ' -3.59375 and lokalPoint5 moves right to x = -9.375.
                lokalPoint3 = PolarPoint(lokalPoint2, Pi * (0.0 / 180.0), 2 * dvaCet * kf1)
                Dim linKugl8 As New Line(lokalPoint2, lokalPoint3)
                linKugl8.SetDatabaseDefaults(db)
                linKugl8.ColorIndex = 50
                btr.AppendEntity(linKugl8)
                t.AddNewlyCreatedDBObject(linKugl8, True)
                Dim lokalPoint4 As Point3d
                lokalPoint4 = PolarPoint(lokalPoint3, Pi * (270.0 / 180.0), 0.3 * dvaCet)
                Dim linKugl9 As New Line(lokalPoint3, lokalPoint4)
                linKugl9.SetDatabaseDefaults(db)
                linKugl9.ColorIndex = 50
                btr.AppendEntity(linKugl9)
                t.AddNewlyCreatedDBObject(linKugl9, True)
                Dim lokalPoint5 As Point3d
                lokalPoint5 = PolarPoint(lokalPoint4, Pi * (0 / 180), 0.4 * dvaCet * kf1)
                Dim linKugl10 As New Line(lokalPoint4, lokalPoint5)
                linKugl10.SetDatabaseDefaults(db)
                linKugl10.ColorIndex = 50
                btr.AppendEntity(linKugl10)
                t.AddNewlyCreatedDBObject(linKugl10, True)
                Dim lokalPoint6 As Point3d
                ' Top counterpart of lokalPoint2. The run from lokalPoint6 to lokalPoint9 mirrors
                ' the bottom run from lokalPoint2 to lokalPoint5 across the axis.
                lokalPoint6 = PolarPoint(lokalPointVrh, Pi * (45 / 180), 0.5657 * dvaCet)
                Dim linKugl11 As New Line(lokalPointVrh, lokalPoint6)
                linKugl11.SetDatabaseDefaults(db)
                linKugl11.ColorIndex = 50
                btr.AppendEntity(linKugl11)
                t.AddNewlyCreatedDBObject(linKugl11, True)
                Dim lokalPoint7 As Point3d
                lokalPoint7 = PolarPoint(lokalPoint6, Pi * (0 / 180), 2 * dvaCet * kf1)
                Dim linKugl12 As New Line(lokalPoint6, lokalPoint7)
                linKugl12.SetDatabaseDefaults(db)
                linKugl12.ColorIndex = 50
                btr.AppendEntity(linKugl12)
                t.AddNewlyCreatedDBObject(linKugl12, True)
                Dim lokalPoint8 As Point3d
                lokalPoint8 = PolarPoint(lokalPoint7, Pi * (90.0 / 180.0), 0.3 * dvaCet)
                Dim linKugl13 As New Line(lokalPoint7, lokalPoint8)
                linKugl13.SetDatabaseDefaults(db)
                linKugl13.ColorIndex = 50
                btr.AppendEntity(linKugl13)
                t.AddNewlyCreatedDBObject(linKugl13, True)
                Dim lokalPoint9 As Point3d
                lokalPoint9 = PolarPoint(lokalPoint8, Pi * (0 / 180), 0.4 * dvaCet * kf1)
                Dim linKugl14 As New Line(lokalPoint8, lokalPoint9)
                linKugl14.SetDatabaseDefaults(db)
                linKugl14.ColorIndex = 50
                btr.AppendEntity(linKugl14)
                t.AddNewlyCreatedDBObject(linKugl14, True)
                ' linKugl15, linKugl16 and linKuglKraj are the three verticals joining the top and
                ' bottom runs. linKuglKraj is the innermost, at x = -9.375 when kf1 = 1.
                Dim linKugl15 As New Line(lokalPoint4, lokalPoint8)
                linKugl15.SetDatabaseDefaults(db)
                linKugl15.ColorIndex = 50
                btr.AppendEntity(linKugl15)
                t.AddNewlyCreatedDBObject(linKugl15, True)
                Dim linKugl16 As New Line(lokalPoint2, lokalPoint6)
                linKugl16.SetDatabaseDefaults(db)
                linKugl16.ColorIndex = 50
                btr.AppendEntity(linKugl16)
                t.AddNewlyCreatedDBObject(linKugl16, True)
                Dim linKuglKraj As New Line(lokalPoint5, lokalPoint9)
                linKuglKraj.SetDatabaseDefaults(db)
                linKuglKraj.ColorIndex = 50
                btr.AppendEntity(linKuglKraj)
                t.AddNewlyCreatedDBObject(linKuglKraj, True)
                Dim lokalPoint10 As Point3d
                ' lokalPoint9 sits (1.6 + 0.4 + 0.3) * dvaCet = 2.3 * dvaCet above the axis.
                ' Dropping 0.7 puts lokalPoint10 at 1.6 * dvaCet, level with cetiriKuglicni, so
                ' the connector is horizontal.
                lokalPoint10 = PolarPoint(lokalPoint9, Pi * (270 / 180), 0.7 * dvaCet)
                Dim lokalPoint11 As Point3d
                ' The mirror case: lokalPoint11 ends at -1.6 * dvaCet, level with petKuglicni.
                lokalPoint11 = PolarPoint(lokalPoint5, Pi * (90 / 180), 0.7 * dvaCet)

                ' lokalPoint10 is at x = -4.0 * dvaCet - 2.0 * dvaCet * kf1, so this connector is
                ' 2.0 * dvaCet * kf1 long, the same as the right-hand connectors. With kf1 = 1
                ' that is 3.125.
                Dim linKugl17 As New Line(lokalPoint10, cetiriKuglicni)
                linKugl17.SetDatabaseDefaults(db)
                btr.AppendEntity(linKugl17)
                t.AddNewlyCreatedDBObject(linKugl17, True)
                ' Like linSlop12 and linSlop13, linKugl17 and linKugl18 get no ColorIndex and keep
                ' the database default colour.
                Dim linKugl18 As New Line(lokalPoint11, petKuglicni)
                linKugl18.SetDatabaseDefaults(db)
                btr.AppendEntity(linKugl18)
                t.AddNewlyCreatedDBObject(linKugl18, True)
                ' The record was added to the block table above, so the lookup by name finds it
                ' inside this transaction.
                Dim btrId = bt(btr.Name)
                ' The reference is created at the origin. Its final position comes only from the
                ' drag.
                Dim br As New BlockReference(centarIzometrija, btrId)
                ' Reset before dragging so that only a value of 1 left after Drag leads to the
                ' reference being added.
                identifikator = 0
                br.Rotation = dbRot
                ' insertBlock is handed br itself, so whatever position the drag leaves on br is
                ' what gets flattened and stored below.
                Dim ins As New insertBlock(br)
                ' The reference is not yet in any space. It exists only for the drag preview.
                doc.Editor.Drag(ins)

                ' For any other value the transaction is disposed without Commit. A block
                ' definition created in this call is then discarded together with the reference.
                If identifikator = 1 Then
                    ' The RegAppTable is opened for read and upgraded only when ISSObjekt is
                    ' missing, so repeated placements never add a second record.
                    Dim rat As RegAppTable = CType(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                    ' XData can only be attached once its application name is registered in this
                    ' drawing's RegAppTable.
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        t.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    Dim dimStr As String = strdn
                    ' For size DN 50 with material As, the XData records DN 56. All other
                    ' combinations store strdn unchanged.
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dimStr = "DN 56"
                    End If
                    ' Equals the leftward distance from osam2Para to lokalPoint. With kf1 = 1 that
                    ' is 6.875 + 0.625 = 7.5. xD2 is always 0.
                    Dim xD1 As Double = 4.4 * dvaCet * kf1 + 0.4 * dvaCet
                    Dim xD2 As Double = 0
                    ' There are 16 entries, and their positions are the layout read back from the
                    ' placed symbol. Entry 1 holds offsets, 7 to 10 hold size, type, material and
                    ' profile, and 12 holds the block name prefix. The same order must be kept in
                    ' the reuse branch below.
                    Dim regAppObjWHT(15) As TypedValue
                    ' DxfCode.ExtendedDataRegAppName is group code 1001 and
                    ' ExtendedDataAsciiString is 1000, the same codes Sifon writes as plain
                    ' numbers.
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0) 'app name
                    ' ToString follows the current culture, so the decimal separator inside this
                    ' "x;y" pair depends on system settings.
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xD1.ToString + ";" + xD2.ToString), 1)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dimStr), 7)
                    ' Tip_kan, Mat_kan and Pro_kan are read only once the user accepts the
                    ' placement. They must hold the intended values by then.
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    ' Entries 11 and 12, "S" and "ISSOsif1_", are where this record differs from
                    ' the one Sifon stores ("SS" and "ISSOsif_"). The other slots keep the same
                    ' meaning in both.
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif1_"), 12)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    ' The ResultBuffer is built from the whole array, so all sixteen slots must be
                    ' filled. An unset slot would be an empty TypedValue.
                    Dim rbWHT As New ResultBuffer(regAppObjWHT)
                    br.XData = rbWHT
                    ' Flattens the dragged position onto Z = 0.
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                    ' SetDatabaseDefaults is called before the layer is assigned. In the reverse
                    ' order it would replace strLejer with the drawing's current layer.
                    br.SetDatabaseDefaults(db)
                    ' strLejer is read at this moment and is separate from imeLejera, which only
                    ' enters the block name.
                    br.Layer = strLejer
                    Dim msBtr As BlockTableRecord
                    ' Model space is opened for write only after the user has accepted the
                    ' placement.
                    msBtr = CType(t.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ' Only this branch sets model space's Origin. The reuse branch appends its
                    ' reference without touching it.
                    msBtr.Origin = centarIzometrija
                    msBtr.AppendEntity(br)
                    t.AddNewlyCreatedDBObject(br, True)
                    rat.Dispose()
                    ' A single Commit stores the new definition, the ISSObjekt record if one was
                    ' added, and the reference.
                    t.Commit()
                    t.Dispose()
                    ' Exit Sub leaves through End Using, so nothing after the outer If runs once a
                    ' first placement is accepted.
                    Exit Sub
                Else
                    ' br was never appended to a space, so the transaction does not own it and it
                    ' has to be disposed here.
                    br.Dispose()
                End If
            Else
                ' This is the same name the first branch builds. The definition found is whatever
                ' the first successful call for this imeLejera and decDNveci drew, with the kf1 in
                ' force at that time.
                Dim blockNameDnIndex = "ISSOsif1_REAL" & imeLejera & decDNveci.ToString
                Dim id = bt(blockNameDnIndex)
                Dim br As New BlockReference(centarIzometrija, id)
                ' The same reset as in the first branch, so only the drag below decides whether
                ' the existing block is placed.
                identifikator = 0
                br.Rotation = dbRot
                Dim ins As New insertBlock(br)
                ' As in the first branch, the Drag result is not examined. Only identifikator
                ' decides what happens next.
                doc.Editor.Drag(ins)
                If identifikator = 1 Then
                    Dim rat As RegAppTable = CType(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        t.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    ' Same DN 56 substitution as in the first branch. The block name still uses
                    ' decDNveci.
                    Dim dimStr As String = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dimStr = "DN 56"
                    End If
                    ' xD1 follows the kf1 in force now, while the reused geometry keeps the kf1
                    ' from when the definition was built.
                    Dim xD1 As Double = 4.4 * dvaCet * kf1 + 0.4 * dvaCet
                    Dim xD2 As Double = 0
                    ' This layout has to stay slot for slot identical to the array in the first
                    ' branch.
                    Dim regAppObjWHT(15) As TypedValue
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0) 'app name
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xD1.ToString + ";" + xD2.ToString), 1)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dimStr), 7)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif1_"), 12)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    regAppObjWHT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rbWHT As New ResultBuffer(regAppObjWHT)
                    br.XData = rbWHT
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                    br.SetDatabaseDefaults(db)
                    br.Layer = strLejer
                    Dim btr As BlockTableRecord
                    ' Model space is opened for write only after the placement has been accepted,
                    ' as in the first branch.
                    btr = CType(t.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    btr.AppendEntity(br)
                    t.AddNewlyCreatedDBObject(br, True)
                    rat.Dispose()
                    ' This commit adds only the reference and, if it was missing, the ISSObjekt
                    ' record. The existing definition is left unchanged.
                    t.Commit()
                    t.Dispose()

                Else
                    ' The reference was never appended and nothing is committed, so after this the
                    ' drawing is exactly as it was before the call.
                    br.Dispose()
                End If
            End If

        End Using

    End Sub


End Module
