' Builds a block definition of lines and a circle the first time its name is needed, lets the user
' place a reference to it interactively, and, if the placement is accepted, tags that reference
' with extended data and adds it to model space. Every point comes from chained PolarPoint calls,
' each measured from an earlier point and scaled by the local unit G and the module value kf1. The
' definition name joins a fixed prefix, imeLejera and decDNveci, so each combination is drawn once
' and reused afterwards. Both branches then run the same steps: reset identifikator, drag the
' insertBlock jig, and commit only when identifikator is 1; otherwise the transaction ends without
' a commit.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Module Module1
    ''' <summary>
    ''' dbRot becomes the reference's Rotation, which AutoCAD reads in radians. strdn is written
    ''' into the extended data, with one substitution for material "As".
    ''' </summary>
    Public Sub Sifon1(ByVal strdn As String, decDNveci As Integer, decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, imeLejera As String)
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database

        ' G = 6.25 / 4 = 1.5625 drawing units and scales every offset below, so a step of 4 * G is
        ' 6.25 units. V has the same value and sizes only the circle.
        Dim G As Double = 6.25 / 4
        Dim V As Double = 6.25 / 4

        ' The origin is the block's base point and the reference's initial insertion point. The
        ' jig moves the reference away from it during the drag.
        Dim ptStart As Autodesk.AutoCAD.Geometry.Point3d = New Point3d(0, 0, 0)

        ' Everything created here, including the new block definition, is kept only if Commit is
        ' reached. Disposing the transaction without a commit rolls all of it back.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' The name test keeps an existing definition with the same prefix, layer name and
            ' diameter from being redrawn. Adding a second record with that name would fail.
            If Not acBlkTbl.Has("ISSOsif1_REAL" + imeLejera + decDNveci.ToString) Then
                ' The block table was opened for read. It must be upgraded before the new record
                ' can be added at acBlkTbl.Add.
                acBlkTbl.UpgradeOpen()
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = New BlockTableRecord()
                acBlkTblRec.Name = "ISSOsif1_REAL" + imeLejera + decDNveci.ToString


                Dim acLine1 As Line
                Dim acPointDown1 As Point3d
                Dim acPointDown2 As Point3d
                Dim acPointDownA As Point3d
                Dim acPointDownB As Point3d

                Dim acPointUp1 As Point3d
                Dim acPointUp2 As Point3d
                Dim acPointUp3 As Point3d
                Dim acPointUp4 As Point3d

                Dim acPointUp5 As Point3d
                Dim acPointUp6 As Point3d
                Dim acPointUp6_1 As Point3d

                Dim acCircle As Circle

                Dim ptSquareLeft As Point3d
                Dim ptSquareTopLeft As Point3d
                Dim ptSquareBottomLeft As Point3d
                Dim ptRight As Point3d
                Dim ptRight2 As Point3d


                Dim acPointDown1_1 As Point3d
                Dim acPointDown1_2 As Point3d

                Dim acPointDownAlong2_1 As Point3d
                Dim acPointDownAlong2_2 As Point3d

                Dim acPointUp2_1 As Point3d
                Dim acPointUp2_2 As Point3d
                Dim acPointUp2_3 As Point3d
                Dim acPointUp2_4 As Point3d
                Dim acPointUp2_5 As Point3d

                Dim acPointDown2_1 As Point3d
                Dim acPointDown2_2 As Point3d
                Dim acPointDown2_3 As Point3d
                Dim acPointDown2_4 As Point3d

                Dim acPointSkBijela_1 As Point3d
                Dim acPointSkBijela_2 As Point3d

                'DEFINIRANJE PRVE USPOREDNICE GORE
                acPointUp1 = PolarPoint(ptStart, 0, 4.4 * G * kf1 + 4.4 * G)
                ' acPointUp2 is 2.3 * G below acPointUp1, and acPointUp3 is 4.6 * G above
                ' acPointUp2. The vertical line between them is therefore centred on the X axis,
                ' from -2.3 * G to +2.3 * G.
                acPointUp2 = PolarPoint(acPointUp1, 4.71238898, 2.3 * G)
                acPointUp3 = PolarPoint(acPointUp2, 1.57079633, 4.6 * G)

                ' One Line variable is reused for every segment. Each new Line object is appended
                ' before the variable is reassigned, so no segment is lost.
                acLine1 = New Line(acPointUp2, acPointUp3)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                'DEFINIRANJE DRUGE - DONJE USPOREDNICE
                acPointDown1 = PolarPoint(acPointUp2, 3.14159265, 0.4 * G * kf1)
                acLine1 = New Line(acPointUp2, acPointDown1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' acPointDown2 sits at y = -2 * G, which is 0.3 * G above the bottom of the outer
                ' vertical.
                acPointDown2 = PolarPoint(acPointDown1, 1.57079633, 0.3 * G)
                acLine1 = New Line(acPointDown1, acPointDown2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acPointDownA = PolarPoint(acPointDown2, 3.14159265, 2 * G * kf1)
                acLine1 = New Line(acPointDown2, acPointDownA)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' 2.35619449 is 3pi/4 (up-left). At 45 degrees a step of 0.5657 * G moves about
                ' 0.4 * G along each axis, so acPointDownB ends at y = -1.6 * G.
                acPointDownB = PolarPoint(acPointDownA, 2.35619449, 0.5657 * G)
                acLine1 = New Line(acPointDownA, acPointDownB)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' acPointUp4 is the top counterpart of acPointDown1, 0.4 * G * kf1 left of the
                ' outer vertical at y = +2.3 * G.
                acPointUp4 = PolarPoint(acPointUp3, 3.14159265, 0.4 * G * kf1)
                acLine1 = New Line(acPointUp3, acPointUp4)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' No segment is drawn from acPointUp4 to acPointUp5. The line from acPointUp4 to
                ' acPointDown1 below already covers that stretch.
                acPointUp5 = PolarPoint(acPointUp4, 4.71238898, 0.3 * G)

                'crta se linija koja spaja ove prve dvije usporednice
                acLine1 = New Line(acPointUp4, acPointDown1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' acPointUp6 mirrors acPointDownA across the X axis at y = +2 * G, so the line
                ' from acPointDownA to acPointUp6 is vertical.
                acPointUp6 = PolarPoint(acPointUp5, 3.14159265, 2 * G * kf1)
                acLine1 = New Line(acPointUp5, acPointUp6)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' 3.92699082 is 5pi/4 (down-left). It brings acPointUp6_1 to y = +1.6 * G, level
                ' with acPointDownB's mirror image.
                acPointUp6_1 = PolarPoint(acPointUp6, 3.92699082, 0.5657 * G)
                acLine1 = New Line(acPointUp6, acPointUp6_1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acLine1 = New Line(acPointDownA, acPointUp6)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acLine1 = New Line(acPointDownB, acPointUp6_1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                'kraci produzeci
                acPointDownAlong2_1 = PolarPoint(acPointDownB, 3.14159265, 2 * G * kf1)
                acLine1 = New Line(acPointDownB, acPointDownAlong2_1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine1)

                acPointDownAlong2_2 = PolarPoint(acPointUp6_1, 3.14159265, 2 * G * kf1)
                acLine1 = New Line(acPointUp6_1, acPointDownAlong2_2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine1)

                ' The circle is centred on the base point with radius 3 * V = 4.6875 units. It
                ' lies inside the 8 * G square built next.
                acCircle = New Circle()
                acCircle.SetDatabaseDefaults(acCurDb)
                acCircle.Center = ptStart
                acCircle.Radius = 3 * V
                acCircle.ColorIndex = 50
                acBlkTblRec.AppendEntity(acCircle)


                ' ptSquareLeft lies 4 * G to the left of the origin. ptSquareTopLeft and
                ' ptSquareBottomLeft are 4 * G above and below ptSquareLeft.
                ptSquareLeft = PolarPoint(ptStart, 3.14159265, 4 * G)
                ptSquareTopLeft = PolarPoint(ptSquareLeft, 1.57079633, 4 * G)
                ptSquareBottomLeft = PolarPoint(ptSquareLeft, 4.71238898, 4 * G)

                ' acPointUp1 is reused here for a new point, 4 * G right of the origin. Its
                ' earlier value was only needed to start the right-hand group.
                acPointUp1 = PolarPoint(ptStart, 0, 4 * G)
                acPointDown1_1 = PolarPoint(acPointUp1, 1.57079633, 4 * G)
                acPointDown1_2 = PolarPoint(acPointUp1, 4.71238898, 4 * G)

                ' ptRight and ptRight2 lie on the left edge of the square at y = +1.6 * G and -1.6
                ' * G. They are the end points of the two default-colour lines at the bottom of
                ' the definition.
                ptRight = PolarPoint(ptSquareLeft, 1.57079633, 1.6 * G)
                ptRight2 = PolarPoint(ptSquareLeft, 4.71238898, 1.6 * G)

                ' The left edge, the right edge and the two horizontal lines below close an 8 * G
                ' by 8 * G square centred on the origin.
                acLine1 = New Line(ptSquareTopLeft, ptSquareBottomLeft)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                'ovo je za plocu!!!
                acLine1 = New Line(acPointDown1_1, acPointDown1_2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acLine1 = New Line(ptSquareBottomLeft, acPointDown1_2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acLine1 = New Line(ptSquareTopLeft, acPointDown1_1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)


                'DEFINIRANJE TRECE - DONJE USPOREDNICE
                acPointDown1_1 = PolarPoint(ptSquareLeft, 3.14159265, 4.4 * G * kf1 + 0.4 * G)
                ' acPointDown1_2 drops 1.6 * G below that start, and acPointUp2_1 rises 3.2 * G
                ' from there. The vertical line between them spans -1.6 * G to +1.6 * G.
                acPointDown1_2 = PolarPoint(acPointDown1_1, 4.71238898, 1.6 * G)

                acPointUp2_1 = PolarPoint(acPointDown1_2, 1.57079633, 3.2 * G)

                'crta se druga linija koja spaja druge dvije usporednice
                acLine1 = New Line(acPointDown1_2, acPointUp2_1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' 5.49778714 is 7pi/4 (down-right), and 0.78539816 below is pi/4 (up-right). Each
                ' moves about 0.4 * G in X and Y, reaching y = -2 * G and +2 * G.
                acPointDown2_1 = PolarPoint(acPointDown1_2, 5.49778714, 0.5657 * G)
                acLine1 = New Line(acPointDown1_2, acPointDown2_1)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' The left group then steps right by 2 * G * kf1 and 0.4 * G * kf1, and out by 0.3
                ' * G, up to y = plus or minus 2.3 * G. Its innermost vertical lands at x = -4 * G
                ' - 2 * G * kf1.
                acPointDown2_2 = PolarPoint(acPointDown2_1, 0, 2 * G * kf1)
                acLine1 = New Line(acPointDown2_1, acPointDown2_2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acPointDown2_3 = PolarPoint(acPointDown2_2, 4.71238898, 0.3 * G)
                acLine1 = New Line(acPointDown2_2, acPointDown2_3)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acPointDown2_4 = PolarPoint(acPointDown2_3, 0, 0.4 * G * kf1)
                acLine1 = New Line(acPointDown2_3, acPointDown2_4)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acPointUp2_2 = PolarPoint(acPointUp2_1, 0.78539816, 0.5657 * G)
                acLine1 = New Line(acPointUp2_1, acPointUp2_2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acPointUp2_3 = PolarPoint(acPointUp2_2, 0, 2 * G * kf1)
                acLine1 = New Line(acPointUp2_2, acPointUp2_3)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acPointUp2_4 = PolarPoint(acPointUp2_3, 1.57079633, 0.3 * G)
                acLine1 = New Line(acPointUp2_3, acPointUp2_4)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acPointUp2_5 = PolarPoint(acPointUp2_4, 0, 0.4 * G * kf1)
                acLine1 = New Line(acPointUp2_4, acPointUp2_5)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                ' Each pair of end points here shares an X coordinate, so these three segments are
                ' vertical lines joining the upper and lower chains at three depths.
                acLine1 = New Line(acPointDown2_3, acPointUp2_4)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acLine1 = New Line(acPointDown2_1, acPointUp2_2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)

                acLine1 = New Line(acPointDown2_4, acPointUp2_5)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)


                'linije bijele sredjivanje za pada
                acPointSkBijela_1 = PolarPoint(acPointUp2_5, 4.71238898, 0.7 * G)
                acPointSkBijela_2 = PolarPoint(acPointDown2_4, 1.57079633, 0.7 * G)

                ' These two lines, like the pair on the right, keep the database default colour.
                acLine1 = New Line(acPointSkBijela_1, ptRight)
                acLine1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine1)

                acLine1 = New Line(acPointSkBijela_2, ptRight2)
                acLine1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine1)

                ' With Explodable set to False, references to this definition cannot be exploded
                ' into their separate lines.
                acBlkTblRec.Explodable = False
                ' The record must belong to the block table and be registered with the transaction
                ' before its ObjectId can be looked up by name on the next line.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                '**************kraj ovog dijela
                Dim acObjID As ObjectId = acBlkTbl(acBlkTblRec.Name)
                Dim acBlkRef As BlockReference = New BlockReference(ptStart, acObjID)
                ' identifikator is reset before the drag. This keeps a value left by an earlier
                ' call from passing the check after Drag returns.
                identifikator = 0
                acBlkRef.Rotation = dbRot

                Dim acInsertBlock As New insertBlock(acBlkRef)
                'Zatim odbacujemo referencu na blok u Drag metodi. Posto je jig potrebno nadjacati, moze se kreirajte klasu koja ce nasljedjivati klasu EntityJig.

                acDoc.Editor.Drag(acInsertBlock)

                ' The reference is kept only when identifikator is 1 after the drag. For any other
                ' value it is disposed, and the uncommitted transaction also rolls back the
                ' definition created above.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    ' Extended data may only use an application name that is registered in the
                    ' RegAppTable. This registers "ISSObjekt" once per drawing before the XData is
                    ' set.
                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim dblDuzinaOsif1Ishodiste As Double
                    Dim dblOffsetOsif1Ishodiste As Double

                    Dim strdnSifon As String = strdn
                    ' For material "As", size "DN 50" is stored as "DN 56". Every other size and
                    ' material keeps strdn unchanged.
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strdnSifon = "DN 56"
                    End If

                    ' This is the same distance that separates the left-hand group from the
                    ' square's left edge. With kf1 = 1 and G = 1.5625 it is 6.875 + 0.625 = 7.5.
                    dblDuzinaOsif1Ishodiste = 4.4 * G * kf1 + 0.4 * G
                    dblOffsetOsif1Ishodiste = 0

                    ' The array holds 16 entries, indexes 0 to 15. Index 0 must be the application
                    ' name, and the remaining 15 are string values read back by position.
                    Dim xdTypedValues(15) As TypedValue
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' Double.ToString uses the current culture, so the decimal separator in
                    ' "length;offset" follows the machine's regional settings.
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblDuzinaOsif1Ishodiste.ToString + ";" + dblOffsetOsif1Ishodiste.ToString), 1)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdnSifon), 7)
                    ' Indexes 8 to 10 copy the module values Tip_kan, Mat_kan and Pro_kan at the
                    ' moment of placement.
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)

                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif1_"), 12)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)

                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)


                    ' Assigning XData replaces any extended data the reference had under the same
                    ' application name.
                    Dim xdBuffer As ResultBuffer = New ResultBuffer(xdTypedValues)
                    acBlkRef.XData = xdBuffer
                    ' Only Z is reset to 0. The X and Y picked during the drag are kept.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)


                    ' Model space is opened for write so the reference can be appended.
                    ' AddNewlyCreatedDBObject then hands the reference to the transaction.
                    Dim acBlkTblRecImport As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBlkTblRecImport.Origin = ptStart
                    acBlkTblRecImport.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()
                    ' Commit is what keeps the new definition, the registered application and the
                    ' placed reference. acTrans.Dispose inside the Using block runs before End
                    ' Using disposes it again.
                    acTrans.Commit()
                    acTrans.Dispose()

                Else
                    ' Disposing the uncommitted reference discards it. Without a commit, the new
                    ' block definition is also rolled back when the Using block ends.
                    acBlkRef.Dispose()
                End If

            Else
                Dim strImeBloka As String

                ' The name is rebuilt exactly as in the creation branch. Any difference here would
                ' miss the stored definition and throw on the lookup.
                strImeBloka = "ISSOsif1_REAL" + imeLejera + decDNveci.ToString

                Dim acObjID As ObjectId = acBlkTbl(strImeBloka)

                Dim acBlkRef As BlockReference = New BlockReference(ptStart, acObjID)
                ' This branch repeats the placement steps of the creation branch. The only
                ' difference is that it does not set the model space Origin.
                identifikator = 0
                acBlkRef.Rotation = dbRot

                Dim acInsertBlock As New insertBlock(acBlkRef)
                'Zatim odbacujemo referencu na blok u Drag metodi. Posto je jig potrebno nadjacati, moze se kreirajte klasu koja ce nasljedjivati klasu EntityJig.

                acDoc.Editor.Drag(acInsertBlock)

                ' As above, only identifikator = 1 after the drag adds the reference and commits.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim dblDuzinaOsif1Ishodiste As Double
                    Dim dblOffsetOsif1Ishodiste As Double

                    Dim strdnSifon As String = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strdnSifon = "DN 56"
                    End If

                    ' With the same G and kf1, the stored length equals the one written by the
                    ' creation branch. A reused definition therefore gets the same data as a
                    ' freshly built one.
                    dblDuzinaOsif1Ishodiste = 4.4 * G * kf1 + 0.4 * G
                    dblOffsetOsif1Ishodiste = 0


                    Dim xdTypedValues(15) As TypedValue
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblDuzinaOsif1Ishodiste.ToString + ";" + dblOffsetOsif1Ishodiste.ToString), 1)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdnSifon), 7)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)

                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif1_"), 12)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)

                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)


                    Dim xdBuffer As ResultBuffer = New ResultBuffer(xdTypedValues)
                    acBlkRef.XData = xdBuffer
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                    ' The reference is appended to model space. Committing below also keeps any
                    ' "ISSObjekt" registration made in this call.
                    Dim acBlkTblRecImport As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBlkTblRecImport.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    acRegAppTbl.Dispose()
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' The existing definition is not touched here. Only the dragged reference is
                    ' dropped, and nothing is committed.
                    acBlkRef.Dispose()
                End If


            End If

        End Using
    End Sub

End Module
