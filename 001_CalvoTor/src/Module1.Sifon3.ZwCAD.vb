' Draws a fixed symbol of lines and one circle into a named block definition, created only when
' that name is absent, then lets the user drag a rotated reference of it into place and stores the
' reference in model space with ISSObjekt extended data. Both branches of the block-table check
' run the same placement steps; the first also builds the geometry. Sizes come from the local
' factors prec and mp and the shared factor kf1. The XData reads the shared fields Mat_kan,
' Tip_kan and Pro_kan, the layer comes from strLejer, and the shared flag identifikator must equal
' 1 after the drag for anything to be kept.
Imports System.Math
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports System
Imports Newtonsoft.Json
Imports Application = ZwSoft.ZwCAD.ApplicationServices.Application

Partial Module Module1

    ''' <summary>
    ''' strdn goes into XData slot 7, imeLejera and decDNveci form the block name, and dbRot sets
    ''' the reference rotation before the drag starts.
    ''' </summary>
    Public Sub Sifon3(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double,
                             ByVal strTocka As String, ByVal imeLejera As String)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' prec and mp are both 1.5625, so every length below is a multiple of it; for example 4 *
        ' prec is 6.25 and 3 * mp is 4.6875.
        Dim prec As Double = 1.5625
        Dim mp As Double = 1.5625
        Dim pZero As Point3d = New Point3d(0, 0, 0)

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' The name depends only on imeLejera and decDNveci, so a later call with the same pair
            ' reuses the geometry drawn with whatever kf1 was current when the block was first
            ' created.
            If Not blkTbl.Has("ISSOsif3_REAL" & imeLejera & decDNveci.ToString) Then
                ' The table was opened for read, so it must be upgraded before a record can be
                ' added.
                blkTbl.UpgradeOpen()
                Dim blkTblRec As New BlockTableRecord()
                blkTblRec.Name = "ISSOsif3_REAL" & imeLejera & decDNveci.ToString
                blkTblRec.Explodable = False
                blkTbl.Add(blkTblRec)
                ' Registering the record with the transaction ties it to the commit; if the drag
                ' below is cancelled, the transaction is never committed and the new definition is
                ' discarded with it.
                tr.AddNewlyCreatedDBObject(blkTblRec, True)

                Dim pt0 As Point3d
                Dim Point0 As Point3d = pZero
                ' The angle arguments approximate multiples of pi (4.71238898 for 3pi/2,
                ' 3.14159265 for pi, 1.57079633 for pi/2). Point01 is reused: first 6.25 from the
                ' origin at 3pi/2, then reassigned from Point1A.
                Dim Point01 As Point3d = PolarPoint(Point0, 4.71238898, 4 * prec)
                ' This distance is the same expression used later for decDX; with kf1 = 1 it is
                ' 6.875 + 0.625 = 7.5.
                Dim Point1A As Point3d = PolarPoint(Point01, 4.71238898, 4.4 * prec * kf1 + 0.4 * prec)
                Point01 = PolarPoint(Point1A, 3.14159265, 2.3 * mp)
                ' pt0 sits 2.3 * mp from Point1A and Point1 sits 4.6 * mp from pt0, so the two
                ' endpoints of Line1 lie symmetrically about Point1A.
                pt0 = Point01
                Dim Point1 As Point3d = PolarPoint(pt0, 0, 4.6 * mp)
                ' Points 2 to 5 are built from pt0 and points 6 to 10 from Point1 with mirrored
                ' angles (pi/4 against 3pi/4), so the two halves are reflections of each other;
                ' the vertical runs scale with kf1.
                Dim Point2 As Point3d = PolarPoint(pt0, 1.57079633, 0.4 * mp * kf1)
                Dim Point2A As Point3d = PolarPoint(Point2, 0, 0.3 * mp)
                Dim Point3 As Point3d = PolarPoint(Point2A, 1.57079633, 2 * mp * kf1)
                Dim Point4 As Point3d = PolarPoint(Point3, 0.78539816, 0.5657 * mp)
                Dim Point5 As Point3d = PolarPoint(Point4, 1.57079633, 2 * mp * kf1)
                Dim Point6 As Point3d = PolarPoint(Point1, 1.57079633, 0.4 * mp * kf1)
                Dim Point7 As Point3d = PolarPoint(Point6, 3.14159265, 0.3 * mp)
                Dim Point8 As Point3d = PolarPoint(Point7, 1.57079633, 2 * mp * kf1)
                Dim Point9 As Point3d = PolarPoint(Point8, 2.35619449, 0.5657 * mp)
                Dim Point10 As Point3d = PolarPoint(Point9, 1.57079633, 2 * mp * kf1)
                ' Each entity follows the same order: SetDatabaseDefaults first so the explicit
                ' ColorIndex is not overwritten, then AppendEntity, then AddNewlyCreatedDBObject
                ' so the transaction owns it.
                Dim Line1 As Line = New Line(pt0, Point1)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                blkTblRec.AppendEntity(Line1)
                tr.AddNewlyCreatedDBObject(Line1, True)
                Dim Line2 As Line = New Line(pt0, Point2)
                Line2.SetDatabaseDefaults(db)
                Line2.ColorIndex = 50
                blkTblRec.AppendEntity(Line2)
                tr.AddNewlyCreatedDBObject(Line2, True)
                Dim Line3 As Line = New Line(Point1, Point6)
                Line3.SetDatabaseDefaults(db)
                Line3.ColorIndex = 50
                blkTblRec.AppendEntity(Line3)
                tr.AddNewlyCreatedDBObject(Line3, True)
                Dim Line4 As Line = New Line(Point2, Point6)
                Line4.SetDatabaseDefaults(db)
                Line4.ColorIndex = 50
                blkTblRec.AppendEntity(Line4)
                tr.AddNewlyCreatedDBObject(Line4, True)
                Dim Line5 As Line = New Line(Point2A, Point3)
                Line5.SetDatabaseDefaults(db)
                Line5.ColorIndex = 50
                blkTblRec.AppendEntity(Line5)
                tr.AddNewlyCreatedDBObject(Line5, True)
                Dim Line6 As Line = New Line(Point7, Point8)
                Line6.SetDatabaseDefaults(db)
                Line6.ColorIndex = 50
                blkTblRec.AppendEntity(Line6)
                tr.AddNewlyCreatedDBObject(Line6, True)
                Dim Line7 As Line = New Line(Point3, Point4)
                Line7.SetDatabaseDefaults(db)
                Line7.ColorIndex = 50
                blkTblRec.AppendEntity(Line7)
                tr.AddNewlyCreatedDBObject(Line7, True)
                Dim Line8 As Line = New Line(Point8, Point9)
                Line8.SetDatabaseDefaults(db)
                Line8.ColorIndex = 50
                blkTblRec.AppendEntity(Line8)
                tr.AddNewlyCreatedDBObject(Line8, True)
                Dim Line9 As Line = New Line(Point3, Point8)
                Line9.SetDatabaseDefaults(db)
                Line9.ColorIndex = 50
                blkTblRec.AppendEntity(Line9)
                tr.AddNewlyCreatedDBObject(Line9, True)
                Dim Line10 As Line = New Line(Point4, Point9)
                Line10.SetDatabaseDefaults(db)
                Line10.ColorIndex = 50
                blkTblRec.AppendEntity(Line10)
                tr.AddNewlyCreatedDBObject(Line10, True)
                ' Line11 and Line12 get no ColorIndex, so they keep the colour given by
                ' SetDatabaseDefaults instead of index 50.
                Dim Line11 As Line = New Line(Point4, Point5)
                Line11.SetDatabaseDefaults(db)
                blkTblRec.AppendEntity(Line11)
                tr.AddNewlyCreatedDBObject(Line11, True)
                Dim Line12 As Line = New Line(Point9, Point10)
                Line12.SetDatabaseDefaults(db)
                blkTblRec.AppendEntity(Line12)
                tr.AddNewlyCreatedDBObject(Line12, True)
                ' The circle is centred on the block origin, which is also the insertion base
                ' point because the reference below is created at pZero.
                Dim Circle1 As Circle = New Circle
                Circle1.SetDatabaseDefaults(db)
                Circle1.Center = pZero
                Circle1.Radius = 3 * mp
                Circle1.ColorIndex = 50
                blkTblRec.AppendEntity(Circle1)
                tr.AddNewlyCreatedDBObject(Circle1, True)
                ' Offsets of 4 * prec = 6.25 from the origin give the corners Point01_2, Point1_1,
                ' Point1_3 and Point1_4 of a square of side 12.5 centred on the origin, enclosing
                ' the circle of radius 4.6875.
                Dim Point01_1 As Point3d = PolarPoint(Point0, 3.14159265, 4 * prec)
                Dim Point01_2 As Point3d = PolarPoint(Point01_1, 1.57079633, 4 * prec)
                Dim Point1_1 As Point3d = PolarPoint(Point01_1, 4.71238898, 4 * prec)
                Dim Point1_2 As Point3d = PolarPoint(Point0, 0, 4 * prec)
                Dim Point1_3 As Point3d = PolarPoint(Point1_2, 1.57079633, 4 * prec)
                Dim Point1_4 As Point3d = PolarPoint(Point1_2, 4.71238898, 4 * prec)
                ' Point2_1 and Point3_1 lie 1.6 * prec = 2.5 either side of Point01_1 on the
                ' square's left edge; they are the attachment points for Line2_13 and Line2_14.
                Dim Point2_1 As Point3d = PolarPoint(Point01_1, 1.57079633, 1.6 * prec)
                Dim Point3_1 As Point3d = PolarPoint(Point01_1, 4.71238898, 1.6 * prec)
                Dim Line1_1 As Line = New Line(Point01_2, Point1_1)
                Line1_1.SetDatabaseDefaults(db)
                Line1_1.ColorIndex = 50
                blkTblRec.AppendEntity(Line1_1)
                tr.AddNewlyCreatedDBObject(Line1_1, True)
                Dim Line1_2 As Line = New Line(Point1_3, Point1_4)
                Line1_2.SetDatabaseDefaults(db)
                Line1_2.ColorIndex = 50
                blkTblRec.AppendEntity(Line1_2)
                tr.AddNewlyCreatedDBObject(Line1_2, True)
                Dim Line1_3 As Line = New Line(Point1_1, Point1_4)
                Line1_3.SetDatabaseDefaults(db)
                Line1_3.ColorIndex = 50
                blkTblRec.AppendEntity(Line1_3)
                tr.AddNewlyCreatedDBObject(Line1_3, True)
                Dim Line1_4 As Line = New Line(Point01_2, Point1_3)
                Line1_4.SetDatabaseDefaults(db)
                Line1_4.ColorIndex = 50
                blkTblRec.AppendEntity(Line1_4)
                tr.AddNewlyCreatedDBObject(Line1_4, True)
                ' Point4_1 is offset from the square's left edge by the same distance used for
                ' decDX, so the second group is positioned by the same kf1-dependent length.
                Dim Point4_1 As Point3d = PolarPoint(Point01_1, 3.14159265, 4.4 * prec * kf1 + 0.4 * prec)
                ' Point4_2 and Point4_3 are 1.6 * prec on either side of Point4_1, giving a
                ' vertical bar of length 3.2 * prec = 5 for Line2_1.
                Dim Point4_2 As Point3d = PolarPoint(Point4_1, 4.71238898, 1.6 * prec)
                Dim Point4_3 As Point3d = PolarPoint(Point4_2, 1.57079633, 3.2 * prec)
                Dim Line2_1 As Line = New Line(Point4_2, Point4_3)
                Line2_1.SetDatabaseDefaults(db)
                Line2_1.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_1)
                tr.AddNewlyCreatedDBObject(Line2_1, True)
                ' From the bar ends, a diagonal at 7pi/4 and one at pi/4 start two horizontal runs
                ' of length 2 * prec * kf1, then short 0.3 * prec steps and 0.4 * prec * kf1 runs,
                ' drawing a mirrored outline above and below.
                Dim Point4_4 As Point3d = PolarPoint(Point4_2, 5.49778714, 0.5657 * prec)
                Dim Line2_3 As Line = New Line(Point4_2, Point4_4)
                Line2_3.SetDatabaseDefaults(db)
                Line2_3.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_3)
                tr.AddNewlyCreatedDBObject(Line2_3, True)
                Dim Point4_6 As Point3d = PolarPoint(Point4_4, 0, 2 * prec * kf1)
                Dim Line2_4 As Line = New Line(Point4_4, Point4_6)
                Line2_4.SetDatabaseDefaults(db)
                Line2_4.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_4)
                tr.AddNewlyCreatedDBObject(Line2_4, True)
                Dim Point4_7 As Point3d = PolarPoint(Point4_6, 4.71238898, 0.3 * prec)
                Dim Line2_5 As Line = New Line(Point4_6, Point4_7)
                Line2_5.SetDatabaseDefaults(db)
                Line2_5.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_5)
                tr.AddNewlyCreatedDBObject(Line2_5, True)
                Dim Point4_8 As Point3d = PolarPoint(Point4_7, 0, 0.4 * prec * kf1)
                Dim Line2_6 As Line = New Line(Point4_7, Point4_8)
                Line2_6.SetDatabaseDefaults(db)
                Line2_6.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_6)
                tr.AddNewlyCreatedDBObject(Line2_6, True)
                Dim Point4_9 As Point3d = PolarPoint(Point4_3, 0.78539816, 0.5657 * prec)
                Dim Line2_7 As Line = New Line(Point4_3, Point4_9)
                Line2_7.SetDatabaseDefaults(db)
                Line2_7.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_7)
                tr.AddNewlyCreatedDBObject(Line2_7, True)
                Dim Point4_10 As Point3d = PolarPoint(Point4_9, 0, 2 * prec * kf1)
                Dim Line2_8 As Line = New Line(Point4_9, Point4_10)
                Line2_8.SetDatabaseDefaults(db)
                Line2_8.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_8)
                tr.AddNewlyCreatedDBObject(Line2_8, True)
                Dim Point4_11 As Point3d = PolarPoint(Point4_10, 1.57079633, 0.3 * prec)
                Dim Line2_9 As Line = New Line(Point4_10, Point4_11)
                Line2_9.SetDatabaseDefaults(db)
                Line2_9.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_9)
                tr.AddNewlyCreatedDBObject(Line2_9, True)
                Dim Point4_12 As Point3d = PolarPoint(Point4_11, 0, 0.4 * prec * kf1)
                Dim Line2_10 As Line = New Line(Point4_11, Point4_12)
                Line2_10.SetDatabaseDefaults(db)
                Line2_10.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_10)
                tr.AddNewlyCreatedDBObject(Line2_10, True)
                Dim Line2_11 As Line = New Line(Point4_7, Point4_11)
                Line2_11.SetDatabaseDefaults(db)
                Line2_11.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_11)
                tr.AddNewlyCreatedDBObject(Line2_11, True)
                Dim Line2_2 As Line = New Line(Point4_4, Point4_9)
                Line2_2.SetDatabaseDefaults(db)
                Line2_2.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_2)
                tr.AddNewlyCreatedDBObject(Line2_2, True)
                Dim Line2_12 As Line = New Line(Point4_8, Point4_12)
                Line2_12.SetDatabaseDefaults(db)
                Line2_12.ColorIndex = 50
                blkTblRec.AppendEntity(Line2_12)
                tr.AddNewlyCreatedDBObject(Line2_12, True)
                ' Point4_13 and Point4_14 step 0.7 * prec back inward from the outer ends
                ' Point4_12 and Point4_8, and Line2_13 and Line2_14 join them to the square's edge
                ' points; like Line11 and Line12 they keep the default colour.
                Dim Point4_13 As Point3d = PolarPoint(Point4_12, 4.71238898, 0.7 * prec)
                Dim Point4_14 As Point3d = PolarPoint(Point4_8, 1.57079633, 0.7 * prec)
                Dim Line2_13 As Line = New Line(Point4_13, Point2_1)
                Line2_13.SetDatabaseDefaults(db)
                blkTblRec.AppendEntity(Line2_13)
                tr.AddNewlyCreatedDBObject(Line2_13, True)
                Dim Line2_14 As Line = New Line(Point4_14, Point3_1)
                Line2_14.SetDatabaseDefaults(db)
                blkTblRec.AppendEntity(Line2_14)
                tr.AddNewlyCreatedDBObject(Line2_14, True)

                ' The block id is looked up by name after the record is added, so both branches
                ' obtain the id the same way.
                Dim blockId As ObjectId = blkTbl(blkTblRec.Name)
                Dim blockref As BlockReference = New BlockReference(pZero, blockId)
                ' identifikator is cleared before the drag so that a value of 1 left over from an
                ' earlier call cannot be taken as acceptance of this one.
                identifikator = 0
                blockref.Rotation = dbRot

                Dim ei As Editor = doc.Editor
                Dim ji As New insertBlock(blockref)
                ' The drag lets the user move the reference interactively; the position it ends
                ' with becomes the insertion point used below.
                ei.Drag(ji)

                ' Any value other than 1 counts as a cancel: the reference, which was never added
                ' to the database, is disposed, and leaving the Using block without Commit aborts
                ' the transaction, including any block definition created above.
                If identifikator <> 1 Then
                    blockref.Dispose()
                    Exit Sub
                End If

                ' The application name must exist in the RegAppTable before XData naming it can be
                ' attached, so it is added on first use.
                Dim ta As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                If ta.Has("ISSObjekt") = False Then
                    ta.UpgradeOpen()
                    Dim ra As New RegAppTableRecord
                    ra.Name = "ISSObjekt"
                    ta.Add(ra)
                    tr.AddNewlyCreatedDBObject(ra, True)
                End If
                Dim strDNIzlaz As String = strdn
                ' Only the exact pair "DN 50" with material "As" is written out as "DN 56"; every
                ' other value of strdn is stored unchanged.
                If strdn = "DN 50" And Mat_kan = "As" Then
                    strDNIzlaz = "DN 56"
                End If
                ' With kf1 = 1 this gives 7.5, stored as "7.5;0"; ToString uses the current
                ' culture, so on a culture with a comma separator the slot reads "7,5;0".
                Dim decDX As Double = 4.4 * prec * kf1 + 0.4 * prec
                Dim decDY As Double = 0
                ' The array has 16 slots, indices 0 to 15, and all of them are filled below.
                Dim adsDataDeksripcije(15) As TypedValue
                ' Code 1001 names the registered application and must come first; every later
                ' entry uses code 1000, a plain string.
                adsDataDeksripcije.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                adsDataDeksripcije.SetValue(New TypedValue(1000, decDX.ToString & ";" & decDY.ToString), 1)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 2)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 3)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 4)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 5)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 6)
                ' Slots 7 to 10 carry the per-call data: the adjusted size string and the shared
                ' Tip_kan, Mat_kan and Pro_kan values read at the moment of insertion.
                adsDataDeksripcije.SetValue(New TypedValue(1000, strDNIzlaz), 7)
                adsDataDeksripcije.SetValue(New TypedValue(1000, Tip_kan), 8)
                adsDataDeksripcije.SetValue(New TypedValue(1000, Mat_kan), 9)
                adsDataDeksripcije.SetValue(New TypedValue(1000, Pro_kan), 10)

                ' Slots 11 to 15 are constant tags identical for every reference placed by this
                ' method.
                adsDataDeksripcije.SetValue(New TypedValue(1000, "S"), 11)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "ISSOsif3_"), 12)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0"), 13)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                Dim resbDeksripcije As New ResultBuffer(adsDataDeksripcije)
                blockref.XData = resbDeksripcije
                ' The Z coordinate is forced to 0 so the reference lies in the XY plane whatever
                ' elevation the drag produced.
                blockref.Position = New Point3d(blockref.Position.X, blockref.Position.Y, 0)

                ' SetDatabaseDefaults would reset the layer to the current one, so it must run
                ' before strLejer is assigned.
                blockref.SetDatabaseDefaults(db)
                blockref.Layer = strLejer
                ' The reference always goes into model space, regardless of which space is active
                ' in the editor.
                Dim currentSpace As BlockTableRecord = tr.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Model space origin is set to the world origin before the reference is appended.
                currentSpace.Origin = pZero
                currentSpace.AppendEntity(blockref)
                tr.AddNewlyCreatedDBObject(blockref, True)
                ta.Dispose()
                ' Commit makes the block definition (if new), the application name and the
                ' reference permanent together.
                tr.Commit()
                tr.Dispose()
            Else
                ' Here the definition already exists, so its stored geometry is reused and only a
                ' new reference is placed.
                Dim blockId As ObjectId = blkTbl("ISSOsif3_REAL" & imeLejera & decDNveci.ToString)
                Dim blockref As BlockReference = New BlockReference(pZero, blockId)
                identifikator = 0
                blockref.Rotation = dbRot
                Dim ei As Editor = doc.Editor
                Dim ji As New insertBlock(blockref)
                ei.Drag(ji)
                ' On cancel nothing has been added to the database yet, so disposing the reference
                ' and leaving without Commit leaves the drawing unchanged.
                If identifikator <> 1 Then
                    blockref.Dispose()
                    Exit Sub
                End If

                ' Same application-name registration as in the first branch, needed before the
                ' XData is assigned.
                Dim ta As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                If ta.Has("ISSObjekt") = False Then
                    ta.UpgradeOpen()
                    Dim ra As New RegAppTableRecord
                    ra.Name = "ISSObjekt"
                    ta.Add(ra)
                    tr.AddNewlyCreatedDBObject(ra, True)
                End If
                Dim strDNIzlaz As String = strdn
                If strdn = "DN 50" And Mat_kan = "As" Then
                    strDNIzlaz = "DN 56"
                End If


                ' The offset is recomputed from the current kf1, even though the reused geometry
                ' was drawn with the kf1 of its first creation.
                Dim decDX As Double = 4.4 * prec * kf1 + 0.4 * prec
                Dim decDY As Double = 0
                Dim adsDataDeksripcije(15) As TypedValue
                adsDataDeksripcije.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                adsDataDeksripcije.SetValue(New TypedValue(1000, decDX.ToString & ";" & decDY.ToString), 1)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 2)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 3)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 4)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 5)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0;0"), 6)
                adsDataDeksripcije.SetValue(New TypedValue(1000, strDNIzlaz), 7)
                adsDataDeksripcije.SetValue(New TypedValue(1000, Tip_kan), 8)
                adsDataDeksripcije.SetValue(New TypedValue(1000, Mat_kan), 9)
                adsDataDeksripcije.SetValue(New TypedValue(1000, Pro_kan), 10)

                adsDataDeksripcije.SetValue(New TypedValue(1000, "S"), 11)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "ISSOsif3_"), 12)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "0"), 13)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                adsDataDeksripcije.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                Dim resbDeksripcije As New ResultBuffer(adsDataDeksripcije)
                blockref.XData = resbDeksripcije
                blockref.Position = New Point3d(blockref.Position.X, blockref.Position.Y, 0)
                ' As in the first branch, defaults are applied before the layer so strLejer is
                ' kept.
                blockref.SetDatabaseDefaults(db)
                blockref.Layer = strLejer
                Dim currentSpace As BlockTableRecord = tr.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                currentSpace.AppendEntity(blockref)
                tr.AddNewlyCreatedDBObject(blockref, True)
                ta.Dispose()
                ' Committing here stores the application name, if it was new, and the placed
                ' reference.
                tr.Commit()
                tr.Dispose()
            End If

        End Using
    End Sub

End Module
