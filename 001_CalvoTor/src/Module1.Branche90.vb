' Builds a line-drawn 90-degree fitting as a named block definition, lets the user place one
' reference of it by dragging, and stores the placed reference in model space with XData attached.
' The definition is created only when its name (a fixed prefix, the layer-name argument and the
' digits of strdn) is not yet in the block table; otherwise the existing one is reused. Both paths
' then run the same steps: reset identifikator, drag, and, only if identifikator reads 1
' afterwards, register the application name, fill sixteen XData slots, append the reference and
' commit. Any other outcome leaves the transaction uncommitted, so nothing from the call is kept.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' strdn must hold two parts separated by "/", such as "110/75"; decDNveci and decDNmanji set
    ''' the scale of the drawing, and dbRot is applied as the reference's rotation in radians before
    ''' the drag.
    ''' </summary>
    Sub Branche90(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim izrazData() As String
        ' If strdn has no "/", izrazData has one element and reading izrazData(1) on the next line
        ' throws, so callers must pass the two-part form.
        izrazData = strdn.Split("/")
        ' The two parts are joined without the slash, so "110/75" gives "11075", and the block
        ' name becomes the prefix plus the layer name plus "11075".
        Dim razvila As String = izrazData(0) & izrazData(1)

        ' VB's "/" divides Integers into a Double without truncation, so 160 gives fb1 = 5.0 and
        ' 110 gives fb2 = 3.4375; every length below is a multiple of these factors.
        Dim fb1 As Double = decDNveci / 32
        Dim fb2 As Double = decDNmanji / 32

        ' All geometry is built around this origin, which also becomes the block's base point, so
        ' the dragged reference moves the whole fitting by this point.
        Dim centarTocka As Point3d = New Point3d(0, 0, 0)

        Using tr As Transaction = db.TransactionManager.StartTransaction

            'otvaranje tabele blokova
            Dim bt As BlockTable
            ' The table is opened for read and upgraded only on the path that creates a new
            ' definition.
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            Dim pt2 As Point3d
            Dim pt3 As Point3d
            Dim pt4 As Point3d
            Dim pt5 As Point3d
            Dim pt6 As Point3d
            Dim pt7 As Point3d
            Dim pt8 As Point3d
            Dim pt9 As Point3d
            Dim pt10 As Point3d
            Dim pt12 As Point3d
            Dim pt13 As Point3d
            Dim pt14 As Point3d
            Dim pt15 As Point3d
            Dim pt16 As Point3d
            Dim pt17 As Point3d
            Dim pt18 As Point3d
            Dim pt19 As Point3d
            Dim pt20 As Point3d
            Dim pt21 As Point3d
            Dim pt22 As Point3d
            Dim pt23 As Point3d
            Dim pt24 As Point3d
            Dim pt25 As Point3d
            Dim pt26 As Point3d
            Dim pt27 As Point3d
            Dim pt28 As Point3d
            Dim pt29 As Point3d
            Dim pt30 As Point3d
            Dim pt31 As Point3d
            Dim pt32 As Point3d
            Dim pt33 As Point3d
            Dim pt34 As Point3d
            Dim pt35 As Point3d
            Dim pt36 As Point3d
            Dim pt37 As Point3d
            Dim pt38 As Point3d
            Dim pt39 As Point3d
            Dim pt40 As Point3d
            Dim lin As Line
            Dim blkname As String

            '''''''''''''''''''
            '**** ZAVRTANJE****
            '''''''''''''''''''


            '***kreiranje geometrije bloka --  bez razlike u koord na zavrsnoj prirubnici***'
            If Not bt.Has("MELREMEXOb90_REAL" + imeLejera + razvila) Then

                'otvaranje tabele blokova za upis
                bt.UpgradeOpen()

                'kreiranje novog data bloka
                btr = New BlockTableRecord()

                'dodeljivanje imena bloka
                btr.Name = "MELREMEXOb90_REAL" + imeLejera + razvila

                'GEOMETRIJA BLOKA POLAZNOG DN***

                pt2 = PolarPoint(centarTocka, Math.PI * 3 / 2, 1.6 * fb1)
                ' pt2 lies 1.6*fb1 from the origin and pt3 a further 4.4*fb2*kf2 + 0.4*fb2 along
                ' the same angle, so the origin-to-pt3 distance is the same sum that kor5 stores
                ' in the XData later.
                pt3 = PolarPoint(pt2, Math.PI * 3 / 2, 4.4 * fb2 * kf2 + 0.4 * fb2)
                ' pt4 is 2.3*fb2 from pt3 at angle PI and pt5 is 4.6*fb2 from pt4 at angle 0,
                ' which makes pt3 the midpoint of the pt4–pt5 edge; with fb2 = 3.4375 each half is
                ' 7.90625.
                pt4 = PolarPoint(pt3, Math.PI, 2.3 * fb2)
                pt5 = PolarPoint(pt4, 0, 4.6 * fb2)
                ' pt6, pt7, pt8, pt9 and pt10 form a chain, each point taken from the previous
                ' one, so changing one length shifts every later point of that side.
                pt6 = PolarPoint(pt4, Math.PI / 2, 0.4 * fb2 * kf2)
                pt7 = PolarPoint(pt6, 0, 0.3 * fb2)
                pt8 = PolarPoint(pt7, Math.PI / 2, 2 * fb2 * kf2)
                ' A length of 0.5657 at a 45-degree angle moves about 0.4 along each axis, because
                ' 0.4 times the square root of two is about 0.5657; this keeps the diagonal's run
                ' matching the 0.4-multiples used elsewhere.
                pt9 = PolarPoint(pt8, Math.PI / 4, 0.5657 * fb2)
                pt10 = PolarPoint(pt9, Math.PI / 2, 2 * fb2 * kf2)
                ' pt12 to pt16 mirror pt6 to pt10, starting from pt5 and using angle PI and 3*PI/4
                ' where the first chain uses 0 and PI/4.
                pt12 = PolarPoint(pt5, Math.PI / 2, 0.4 * fb2 * kf2)
                pt13 = PolarPoint(pt12, Math.PI, 0.3 * fb2)
                pt14 = PolarPoint(pt13, Math.PI / 2, 2 * fb2 * kf2)
                pt15 = PolarPoint(pt14, 3 * Math.PI / 4, 0.5657 * fb2)
                pt16 = PolarPoint(pt15, Math.PI / 2, 2 * fb2 * kf2)


                'geometrija kolena---------------
                lin = New Line(pt4, pt5)

                'usvajanje postavki trenutno podesenih
                lin.SetDatabaseDefaults(db)

                'promena internih postavki
                lin.ColorIndex = 50

                'dodavanje linije u blok
                btr.AppendEntity(lin)

                ' Every line follows the same order: create it, take the database defaults, then
                ' override the color with index 50, then append it to the definition. Setting the
                ' color before SetDatabaseDefaults would let the defaults overwrite it.
                lin = New Line(pt4, pt6)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)


                lin = New Line(pt5, pt12)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt6, pt12)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt7, pt8)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)


                lin = New Line(pt13, pt14)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt8, pt9)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt14, pt15)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt8, pt14)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt9, pt15)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' This line and the next skip the ColorIndex override, so they keep the color from
                ' SetDatabaseDefaults.
                lin = New Line(pt9, pt10)
                lin.SetDatabaseDefaults(db)
                btr.AppendEntity(lin)

                lin = New Line(pt15, pt16)
                lin.SetDatabaseDefaults(db)
                btr.AppendEntity(lin)


                '************************************************************************
                '********************Geometrija razvijene cevi***************************
                '************************************************************************

                'koordinate iz prikaza u omotnoj ravni
                pt17 = PolarPoint(centarTocka, Math.PI, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * fb1)
                ' pt17 is placed at angle PI using kDNmanji, kDNveci, kfb1 and kf1, and pt30 below
                ' uses the same distance at angle 0, so the two side parts sit mirrored about the
                ' origin.
                pt18 = PolarPoint(pt17, Math.PI * 3 / 2, 1.6 * fb1)

                ' pt18 is 1.6*fb1 from pt17 and pt19 is 3.2*fb1 back from pt18, so pt17 is the
                ' midpoint of the pt18–pt19 line.
                pt19 = PolarPoint(pt18, Math.PI / 2, 3.2 * fb1)
                lin = New Line(pt18, pt19)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' From pt18 the outline runs diagonally (0.4*fb1 in each axis), then 2*fb1*kf1,
                ' then 0.3*fb1, then 0.4*fb1*kf1 to pt23; along angle 0 that adds up to
                ' 2.4*fb1*kf1 + 0.4*fb1, the same sum stored as kor2.
                pt20 = PolarPoint(pt18, Math.PI * 7 / 4, 0.5657 * fb1)
                lin = New Line(pt18, pt20)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt21 = PolarPoint(pt20, 0, 2 * fb1 * kf1)
                lin = New Line(pt20, pt21)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt22 = PolarPoint(pt21, Math.PI * 3 / 2, 0.3 * fb1)
                lin = New Line(pt21, pt22)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt23 = PolarPoint(pt22, 0, 0.4 * fb1 * kf1)
                lin = New Line(pt22, pt23)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' pt24 to pt27 repeat the pt20 to pt23 steps from pt19, using angle PI/4 and PI/2
                ' in place of 7*PI/4 and 3*PI/2.
                pt24 = PolarPoint(pt19, Math.PI / 4, 0.5657 * fb1)
                lin = New Line(pt19, pt24)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt25 = PolarPoint(pt24, 0, 2 * fb1 * kf1)
                lin = New Line(pt24, pt25)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt26 = PolarPoint(pt25, Math.PI / 2, 0.3 * fb1)
                lin = New Line(pt25, pt26)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt27 = PolarPoint(pt26, 0, 0.4 * fb1 * kf1)
                lin = New Line(pt26, pt27)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' These three lines join matching points of the two halves into closed outlines.
                lin = New Line(pt22, pt26)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt20, pt24)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                lin = New Line(pt23, pt27)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' pt28 and pt29 are not drawn on their own; they serve only as endpoints of the
                ' connector lines added near the end of the definition.
                pt28 = PolarPoint(pt27, 3 * Math.PI / 2, 0.7 * fb1)
                pt29 = PolarPoint(pt23, Math.PI / 2, 0.7 * fb1)

                'geometrija kolena---------------
                'koordinate iz prikaza u omotnoj ravni
                pt30 = PolarPoint(centarTocka, 0, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * fb1)
                ' pt31 is 2.3*fb1 from pt30 and pt32 is 4.6*fb1 back from pt31, so pt30 is the
                ' midpoint of the pt31–pt32 edge, as pt3 is for pt4–pt5.
                pt31 = PolarPoint(pt30, Math.PI * 3 / 2, 2.3 * fb1)

                pt32 = PolarPoint(pt31, Math.PI / 2, 4.6 * fb1)
                lin = New Line(pt31, pt32)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' This side is built with angle PI where the opposite side uses 0, so it extends
                ' back toward the origin from pt31.
                pt33 = PolarPoint(pt31, Math.PI, 0.4 * fb1 * kf1)
                lin = New Line(pt31, pt33)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt34 = PolarPoint(pt33, Math.PI / 2, 0.3 * fb1)
                lin = New Line(pt33, pt34)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt35 = PolarPoint(pt34, Math.PI, 2 * fb1 * kf1)
                lin = New Line(pt34, pt35)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' pt36 and pt40 (taken from pt39 further down) end the 45-degree segments and
                ' serve as endpoints for the connector lines below.
                pt36 = PolarPoint(pt35, 3 * Math.PI / 4, 0.5657 * fb1)
                lin = New Line(pt35, pt36)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt37 = PolarPoint(pt32, Math.PI, 0.4 * fb1 * kf1)
                lin = New Line(pt32, pt37)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' pt38 is taken from pt37 only so that pt39 and pt40 can be derived from it.
                pt38 = PolarPoint(pt37, Math.PI * 3 / 2, 0.3 * fb1)
                lin = New Line(pt37, pt33)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt39 = PolarPoint(pt38, Math.PI, 2 * fb1 * kf1)
                lin = New Line(pt38, pt39)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                pt40 = PolarPoint(pt39, 5 * Math.PI / 4, 0.5657 * fb1)
                lin = New Line(pt39, pt40)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                ' These two lines close the pt35–pt39 and pt36–pt40 ends of this part.
                lin = New Line(pt35, pt39)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)
                lin = New Line(pt36, pt40)
                lin.SetDatabaseDefaults(db)
                lin.ColorIndex = 50
                btr.AppendEntity(lin)

                '*****ZA FLANSE********************
                lin = New Line(pt29, pt10)
                lin.SetDatabaseDefaults(db)
                btr.AppendEntity(lin)
                ' The connector lines join pt29–pt10, pt16–pt36 and pt28–pt40, linking the three
                ' parts, and keep the default color.
                lin = New Line(pt16, pt36)
                lin.SetDatabaseDefaults(db)
                btr.AppendEntity(lin)
                lin = New Line(pt28, pt40)
                lin.SetDatabaseDefaults(db)
                btr.AppendEntity(lin)

                ' With Explodable set to False, references of this definition cannot be exploded,
                ' so the XData on the reference stays with a single object.
                btr.Explodable = False

                'dodavanje bloka
                bt.Add(btr)
                ' The new record must be registered with the transaction after Add; otherwise it
                ' is not committed with the transaction or cleaned up if the transaction aborts.
                tr.AddNewlyCreatedDBObject(btr, True)


                ' !!DODAVANJE BLOKA
                Dim idBtr As ObjectId
                ' The name is looked up in the table again to get the ObjectId that the reference
                ' needs.
                idBtr = bt(btr.Name)
                ' The reference starts at the origin and takes its final position from the drag.
                Dim br As BlockReference = New BlockReference(centarTocka, idBtr)

                ' identifikator is a module-level flag, reset here so that a value left by an
                ' earlier call cannot count as a confirmed placement.
                identifikator = 0

                br.Rotation = dbRot

                ' The drag runs while the transaction is open, and the reference is not yet in the
                ' database.
                Dim jig As New insertBlock(br)
                doc.Editor.Drag(jig)

                ' Only a value of 1 after the drag keeps the reference; any other value disposes
                ' it and ends the Using without a commit. On this path that also rolls back the
                ' new block definition.
                If identifikator = 1 Then

                    ' An XData application name must exist in the registered-application table
                    ' before XData using it is assigned, so it is created here when absent.
                    Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If (rat.Has("ISSObjekt") = False) Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim ISSDN As String
                    ' ISSDN starts as strdn and is replaced only for listed pairs of strdn and
                    ' Mat_kan; for example, "110/75" with "SML" becomes "100/80". Unlisted
                    ' combinations pass through unchanged.
                    ISSDN = strdn
                    'promena DN za Mat_kan
                    If strdn = "75/75" And Mat_kan = "SML" Then ISSDN = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then ISSDN = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then ISSDN = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then ISSDN = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then ISSDN = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then ISSDN = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then ISSDN = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then ISSDN = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then ISSDN = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then ISSDN = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then ISSDN = "200/150"

                    ' No strdn value appears twice for the same Mat_kan, so at most one of these
                    ' assignments takes effect.
                    If strdn = "50/50" And Mat_kan = "As" Then ISSDN = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then ISSDN = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then ISSDN = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then ISSDN = "150/150"

                    If strdn = "50/32" And Mat_kan = "As" Then ISSDN = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then ISSDN = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then ISSDN = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then ISSDN = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then ISSDN = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then ISSDN = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then ISSDN = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then ISSDN = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then ISSDN = "200/150"


                    'nove koord

                    Dim kor1 As Double = 1.6 * fb2 + (4.4 - kfb1) * fb1 * kf1 + 0.4 * fb1
                    ' kor2 is the pt18-to-pt23 run traced above (2.4*fb1*kf1 + 0.4*fb1); with fb1
                    ' = 5 and kf1 = 1 it is 14.
                    Dim kor2 As Double = 2.4 * fb1 * kf1 + 0.4 * fb1

                    ' kor3 and kor4 use the same formulas as kor1 and kor2, so XData slots 1 and 4
                    ' hold equal strings.
                    Dim kor3 As Double = 1.6 * fb2 + (4.4 - kfb1) * fb1 * kf1 + 0.4 * fb1
                    Dim kor4 As Double = 2.4 * fb1 * kf1 + 0.4 * fb1

                    ' kor5 is the origin-to-pt3 distance; kor6 is the offset from pt4 to pt9 along
                    ' PI/2 (0.4*fb2*kf2, then 2*fb2*kf2, then 0.4*fb2 from the diagonal).
                    Dim kor5 As Double = 1.6 * fb1 + 4.4 * fb2 * kf2 + 0.4 * fb2
                    Dim kor6 As Double = 2.4 * fb2 * kf2 + 0.4 * fb2

                    ' The array bound 15 gives sixteen slots, 0 to 15, and every slot is filled
                    ' below.
                    Dim acDataValues(15) As TypedValue
                    ' Code 1001 carries the application name and must come first; each later 1000
                    ' entry is a string.
                    acDataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    ' Each pair is written as "x;y" with Double.ToString, which follows the
                    ' current culture, so the decimal separator in the stored text depends on
                    ' system settings.
                    acDataValues.SetValue(New TypedValue(1000, kor1.ToString + ";" + kor2.ToString), 1)
                    acDataValues.SetValue(New TypedValue(1000, kor5.ToString + ";" + kor6.ToString), 2)
                    acDataValues.SetValue(New TypedValue(1000, "0;0"), 3)
                    acDataValues.SetValue(New TypedValue(1000, kor3.ToString + ";" + kor4.ToString), 4)
                    acDataValues.SetValue(New TypedValue(1000, "0;0"), 5)
                    acDataValues.SetValue(New TypedValue(1000, "0;0"), 6)
                    ' Slot 7 stores the mapped size with a "DN " prefix, for example "DN 100/80".
                    acDataValues.SetValue(New TypedValue(1000, "DN" + " " + ISSDN), 7)
                    acDataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    acDataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    acDataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    acDataValues.SetValue(New TypedValue(1000, "R90"), 11)
                    acDataValues.SetValue(New TypedValue(1000, "ISSOb90_"), 12)
                    acDataValues.SetValue(New TypedValue(1000, "0"), 13)
                    acDataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    acDataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)


                    Dim Rb As New ResultBuffer(acDataValues)

                    ' The XData is assigned before the reference is appended to model space.
                    br.XData = Rb

                    ' Only Z is reset; X and Y keep the position chosen during the drag.
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)

                    Dim acBlkTblRec As BlockTableRecord
                    ' Model space is opened for write here because the reference is appended to
                    ' it.
                    acBlkTblRec = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' This branch also sets the model-space record's Origin to the origin point
                    ' before appending.
                    acBlkTblRec.Origin = centarTocka
                    acBlkTblRec.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)

                    'sledeca tri statementa poslednje dodato rad oktobra 2017
                    rat.Dispose()

                    ' *** Commit transaction
                    tr.Commit()
                    tr.Dispose()
                    ' The method returns right after the commit, skipping the rest of the Using
                    ' block.
                    Exit Sub

                Else
                    ' A reference that was never appended to a database is not owned by the
                    ' transaction, so it is disposed here.
                    br.Dispose()
                End If

            Else
                ' !!DODAVANJE BLOKA ako blok vec postoji u crtez
                blkname = "MELREMEXOb90_REAL" + imeLejera + razvila
                ' The existing definition is reused as-is, so geometry changes in this method do
                ' not affect names already present in a drawing.
                Dim idBtr As ObjectId
                idBtr = bt(blkname)
                Dim br As BlockReference = New BlockReference(centarTocka, idBtr)

                ' The steps from here on repeat the creation path's placement, mapping and XData
                ' steps; a change to one path needs the same change in the other.
                identifikator = 0

                br.Rotation = dbRot

                Dim jig As New insertBlock(br)
                doc.Editor.Drag(jig)

                ' As in the creation path, only identifikator = 1 leads to storing the reference.
                If identifikator = 1 Then

                    Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If (rat.Has("ISSObjekt") = False) Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim ISSDN As String
                    ISSDN = strdn
                    'promena DN za Mat_kan
                    If strdn = "75/75" And Mat_kan = "SML" Then ISSDN = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then ISSDN = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then ISSDN = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then ISSDN = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then ISSDN = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then ISSDN = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then ISSDN = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then ISSDN = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then ISSDN = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then ISSDN = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then ISSDN = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then ISSDN = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then ISSDN = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then ISSDN = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then ISSDN = "150/150"

                    If strdn = "50/32" And Mat_kan = "As" Then ISSDN = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then ISSDN = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then ISSDN = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then ISSDN = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then ISSDN = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then ISSDN = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then ISSDN = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then ISSDN = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then ISSDN = "200/150"

                    'nove koord

                    Dim kor1 As Double = 1.6 * fb2 + (4.4 - kfb1) * fb1 * kf1 + 0.4 * fb1
                    Dim kor2 As Double = 2.4 * fb1 * kf1 + 0.4 * fb1

                    Dim kor3 As Double = 1.6 * fb2 + (4.4 - kfb1) * fb1 * kf1 + 0.4 * fb1
                    Dim kor4 As Double = 2.4 * fb1 * kf1 + 0.4 * fb1

                    Dim kor5 As Double = 1.6 * fb1 + 4.4 * fb2 * kf2 + 0.4 * fb2
                    Dim kor6 As Double = 2.4 * fb2 * kf2 + 0.4 * fb2

                    Dim acDataValues(15) As TypedValue
                    acDataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    acDataValues.SetValue(New TypedValue(1000, kor1.ToString + ";" + kor2.ToString), 1)
                    acDataValues.SetValue(New TypedValue(1000, kor5.ToString + ";" + kor6.ToString), 2)
                    acDataValues.SetValue(New TypedValue(1000, "0;0"), 3)
                    acDataValues.SetValue(New TypedValue(1000, kor3.ToString + ";" + kor4.ToString), 4)
                    acDataValues.SetValue(New TypedValue(1000, "0;0"), 5)
                    acDataValues.SetValue(New TypedValue(1000, "0;0"), 6)
                    acDataValues.SetValue(New TypedValue(1000, "DN" + " " + ISSDN), 7)
                    acDataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    acDataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    acDataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    acDataValues.SetValue(New TypedValue(1000, "R90"), 11)
                    acDataValues.SetValue(New TypedValue(1000, "ISSOb90_"), 12)
                    acDataValues.SetValue(New TypedValue(1000, "0"), 13)
                    acDataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    acDataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)


                    Dim Rb As New ResultBuffer(acDataValues)

                    br.XData = Rb

                    ' X and Y from the drag are kept and Z is set to zero before the append.
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Unlike the creation path, this path does not set the model-space record's
                    ' Origin before appending.
                    acBlkTblRec.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)

                    'sledeca tri statementa poslednje dodato rad oktobra 2017
                    rat.Dispose()

                    ' *** Commit transaction
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub


                Else
                    ' Without a commit, the Using block ends the transaction when it exits.
                    br.Dispose()
                End If

            End If


        End Using

    End Sub

End Module
