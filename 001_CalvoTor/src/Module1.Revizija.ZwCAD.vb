' Builds and places a revision symbol block in the active ZwCAD drawing. Revizija names a block
' definition from imeLejera and the text after the first three characters of strdn, creates that
' definition from one circle and a set of lines if the drawing lacks it, then hands a block
' reference to the insertBlock jig through Editor.Drag. Only when the shared identifikator flag
' reads 1 after the drag does it attach ISSObjekt extended data, put the reference on layer
' strLejer in model space and commit; otherwise the transaction ends uncommitted. Sizes come from
' the arguments and the module-level values sirinaDN and kf, and the XData also reads Tip_kan,
' Mat_kan and Pro_kan.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime

Partial Public Module Module1
    Public Sub Revizija(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim Db As Database = Doc.Database
        Dim Pnt0 As New Point3d(0, 0, 0)
        ' Mid(strdn, 4, Len(strdn) - 3) keeps everything after the third character, so "DN 110"
        ' gives DN = "110"; a three-character strdn gives an empty DN, and a shorter one makes the
        ' length negative, so Mid throws.
        Dim DN As String = Mid(strdn, 4, Len(strdn) - 3)
        ' All work runs in one transaction and only the accepting paths call Commit, so when the
        ' drag is not accepted the Using block disposes the transaction uncommitted and every
        ' change made in it, including a block definition created below, is rolled back.
        Using tr As Transaction = Db.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            ' The definition name depends only on imeLejera and DN, so once it exists it is reused
            ' as drawn even if decRad, sirinaDN or kf differ on later calls; e.g. imeLejera "X"
            ' with strdn "DN 110" looks up "ISSOrev_REALX_110".
            If BlkTbl.Has("ISSOrev_REAL" & imeLejera & "_" & DN) = False Then
                ' The table was opened for read and must be upgraded to write before Add.
                BlkTbl.UpgradeOpen()
                ' Explodable = False stops users from exploding references to this definition.
                Dim BlkTblRec As New BlockTableRecord With {
                    .Name = "ISSOrev_REAL" & imeLejera & "_" & DN,
                    .Explodable = False
                }
                BlkTbl.Add(BlkTblRec)
                tr.AddNewlyCreatedDBObject(BlkTblRec, True)
                Dim krug As New Circle()
                krug.SetDatabaseDefaults(Db)
                krug.Center = Pnt0
                ' The radius 2.3 * sirinaDN also fixes Pnt24 to Pnt27 further down, where the
                ' connector lines meet the circle.
                krug.Radius = 2.3 * sirinaDN
                krug.ColorIndex = 50
                BlkTblRec.AppendEntity(krug)
                ' Pnt1 is placed at D = 4.4*decRad*kf + 2.3*sirinaDN + 0.4*decRad from the origin;
                ' with decRad = 1, kf = 1 and sirinaDN = 1 that is 4.4 + 2.3 + 0.4, about 7.1.
                ' Pnt0_2 below uses the same D with angle 0 instead of 3.14159265, so the two
                ' halves of the symbol sit at equal distances from the circle centre.
                Dim Pnt1 As Point3d = PolarPoint(Pnt0, 3.14159265, (4.4 * decRad * kf) + (2.3 * sirinaDN) + (0.4 * decRad))
                ' Linija joins Pnt2 and Pnt3, offset from Pnt1 by 1.6 and then 3.2 times sirinaDN;
                ' the left half then chains Pnt4 to Pnt7 off Pnt2 and Pnt8 to Pnt11 off Pnt3.
                Dim Pnt2 As Point3d = PolarPoint(Pnt1, 4.71238898, (1.6 * sirinaDN))
                Dim Pnt3 As Point3d = PolarPoint(Pnt2, 1.57079633, (3.2 * sirinaDN))
                Dim Linija As New Line(Pnt2, Pnt3)
                Linija.SetDatabaseDefaults(Db)
                Linija.ColorIndex = 50
                BlkTblRec.AppendEntity(Linija)
                Dim Pnt4 As Point3d = PolarPoint(Pnt2, 5.49778714, 0.5657 * sirinaDN)
                Dim Li_O_P_K As New Line(Pnt2, Pnt4)
                Li_O_P_K.SetDatabaseDefaults(Db)
                Li_O_P_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_P_K)
                ' Steps along the symbol scale with decRad * kf (2 and 0.4 times it), while the
                ' short cross steps scale with sirinaDN (0.5657 and 0.3 times it).
                Dim Pnt5 As Point3d = PolarPoint(Pnt4, 0, 2 * decRad * kf)
                Dim Li_O_P_Z_K As New Line(Pnt4, Pnt5)
                Li_O_P_Z_K.SetDatabaseDefaults(Db)
                Li_O_P_Z_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_P_Z_K)
                Dim Pnt6 As Point3d = PolarPoint(Pnt5, 4.71238898, 0.3 * sirinaDN)
                Dim Li_O_P_Z_Z_K As New Line(Pnt5, Pnt6)
                Li_O_P_Z_Z_K.SetDatabaseDefaults(Db)
                Li_O_P_Z_Z_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_P_Z_Z_K)
                Dim Pnt7 As Point3d = PolarPoint(Pnt6, 0, 0.4 * decRad * kf)
                Dim Li_D_O_P_K As New Line(Pnt6, Pnt7)
                Li_D_O_P_K.SetDatabaseDefaults(Db)
                Li_D_O_P_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_O_P_K)
                Dim Pnt8 As Point3d = PolarPoint(Pnt3, 0.78539816, 0.5657 * sirinaDN)
                Dim Li_O_C_K As New Line(Pnt3, Pnt8)
                Li_O_C_K.SetDatabaseDefaults(Db)
                Li_O_C_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_C_K)
                Dim Pnt9 As Point3d = PolarPoint(Pnt8, 0, 2 * decRad * kf)
                Dim Li_O_C_Z_K As New Line(Pnt8, Pnt9)
                Li_O_C_Z_K.SetDatabaseDefaults(Db)
                Li_O_C_Z_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_C_Z_K)
                Dim Pnt10 As Point3d = PolarPoint(Pnt9, 1.57079633, 0.3 * sirinaDN)
                Dim Li_O_C_Z_Z_K As New Line(Pnt9, Pnt10)
                Li_O_C_Z_Z_K.SetDatabaseDefaults(Db)
                Li_O_C_Z_Z_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_C_Z_Z_K)
                Dim Pnt11 As Point3d = PolarPoint(Pnt10, 0, 0.4 * decRad * kf)
                Dim Li_D_O_C_K As New Line(Pnt10, Pnt11)
                Li_D_O_C_K.SetDatabaseDefaults(Db)
                Li_D_O_C_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_O_C_K)
                ' Li_D_P_O_K, Li_P_O_K and Li_D_D_O_K join matching points of the two chains (Pnt6
                ' to Pnt10, Pnt4 to Pnt8, Pnt7 to Pnt11), closing the left outline.
                Dim Li_D_P_O_K As New Line(Pnt6, Pnt10)
                Li_D_P_O_K.SetDatabaseDefaults(Db)
                Li_D_P_O_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_P_O_K)
                Dim Li_P_O_K As New Line(Pnt4, Pnt8)
                Li_P_O_K.SetDatabaseDefaults(Db)
                Li_P_O_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_P_O_K)
                Dim Li_D_D_O_K As New Line(Pnt7, Pnt11)
                Li_D_D_O_K.SetDatabaseDefaults(Db)
                Li_D_D_O_K.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_D_O_K)
                ' Pnt12 and Pnt13 are not drawn as points; they are the outer ends of connectors
                ' Linija_3 and Linija_4, offset 0.7 * sirinaDN from Pnt11 and Pnt7.
                Dim Pnt12 As Point3d = PolarPoint(Pnt11, 4.71238898, 0.7 * sirinaDN)
                Dim Pnt13 As Point3d = PolarPoint(Pnt7, 1.57079633, 0.7 * sirinaDN)
                ' The right half starts from Pnt0_2 at the same distance D as Pnt1; its bar
                ' Linija_2 is built from offsets of 2.3 and 4.6 times sirinaDN instead of 1.6 and
                ' 3.2.
                Dim Pnt0_2 As Point3d = PolarPoint(Pnt0, 0, (4.4 * decRad * kf) + (2.3 * sirinaDN) + (0.4 * decRad))
                Dim Pnt14 As Point3d = PolarPoint(Pnt0_2, 4.71238898, 2.3 * sirinaDN)
                Dim Pnt15 As Point3d = PolarPoint(Pnt14, 1.57079633, 4.6 * sirinaDN)
                Dim Linija_2 As New Line(Pnt14, Pnt15)
                Linija_2.SetDatabaseDefaults(Db)
                Linija_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Linija_2)
                Dim Pnt16 As Point3d = PolarPoint(Pnt14, 3.14159265, 0.4 * decRad * kf)
                Dim Li_O_P_K_2 As New Line(Pnt14, Pnt16)
                Li_O_P_K_2.SetDatabaseDefaults(Db)
                Li_O_P_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_P_K_2)
                Dim Pnt17 As Point3d = PolarPoint(Pnt16, 1.57079633, 0.3 * sirinaDN)
                Dim Li_O_P_Z_K_2 As New Line(Pnt16, Pnt17)
                Li_O_P_Z_K_2.SetDatabaseDefaults(Db)
                Li_O_P_Z_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_P_Z_K_2)
                Dim Pnt18 As Point3d = PolarPoint(Pnt17, 3.14159265, 2 * decRad * kf)
                Dim Li_O_P_Z_Z_K_2 As New Line(Pnt17, Pnt18)
                Li_O_P_Z_Z_K_2.SetDatabaseDefaults(Db)
                Li_O_P_Z_Z_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_P_Z_Z_K_2)
                Dim Pnt19 As Point3d = PolarPoint(Pnt18, 2.35619449, 0.5657 * sirinaDN)
                Dim Li_D_O_P_K_2 As New Line(Pnt18, Pnt19)
                Li_D_O_P_K_2.SetDatabaseDefaults(Db)
                Li_D_O_P_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_O_P_K_2)
                Dim Pnt20 As Point3d = PolarPoint(Pnt15, 3.14159265, 0.4 * decRad * kf)
                Dim Li_O_C_K_2 As New Line(Pnt15, Pnt20)
                Li_O_C_K_2.SetDatabaseDefaults(Db)
                Li_O_C_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_C_K_2)
                Dim Pnt21 As Point3d = PolarPoint(Pnt20, 4.71238898, 0.3 * sirinaDN)
                Dim Li_O_C_Z_K_2 As New Line(Pnt20, Pnt16)
                Li_O_C_Z_K_2.SetDatabaseDefaults(Db)
                Li_O_C_Z_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_C_Z_K_2)
                Dim Pnt22 As Point3d = PolarPoint(Pnt21, 3.14159265, 2 * decRad * kf)
                Dim Li_O_C_Z_Z_K_2 As New Line(Pnt21, Pnt22)
                Li_O_C_Z_Z_K_2.SetDatabaseDefaults(Db)
                Li_O_C_Z_Z_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_O_C_Z_Z_K_2)
                Dim Pnt23 As Point3d = PolarPoint(Pnt22, 3.92699082, 0.5657 * sirinaDN)
                Dim Li_D_O_C_K_2 As New Line(Pnt22, Pnt23)
                Li_D_O_C_K_2.SetDatabaseDefaults(Db)
                Li_D_O_C_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_O_C_K_2)
                Dim Li_D_P_O_K_2 As New Line(Pnt18, Pnt22)
                Li_D_P_O_K_2.SetDatabaseDefaults(Db)
                Li_D_P_O_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_P_O_K_2)
                Dim Li_D_D_O_K_2 As New Line(Pnt19, Pnt23)
                Li_D_D_O_K_2.SetDatabaseDefaults(Db)
                Li_D_D_O_K_2.ColorIndex = 50
                BlkTblRec.AppendEntity(Li_D_D_O_K_2)
                ' Pnt24 to Pnt27 lie at radius 2.3 * sirinaDN from the origin, on the circle, at
                ' four fixed angles; the connectors join Pnt26 to Pnt12, Pnt27 to Pnt13, Pnt24 to
                ' Pnt23 and Pnt25 to Pnt19.
                Dim Pnt24 As Point3d = PolarPoint(Pnt0, 0.767944871, 2.3 * sirinaDN)
                Dim Pnt25 As Point3d = PolarPoint(Pnt0, 5.51524044, 2.3 * sirinaDN)
                Dim Pnt26 As Point3d = PolarPoint(Pnt0, 2.37364778, 2.3 * sirinaDN)
                Dim Pnt27 As Point3d = PolarPoint(Pnt0, 3.90953752, 2.3 * sirinaDN)
                ' The four connectors get no ColorIndex, so they keep the colour
                ' SetDatabaseDefaults gives them rather than colour 50.
                Dim Linija_3 As New Line(Pnt12, Pnt26)
                Linija_3.SetDatabaseDefaults(Db)
                BlkTblRec.AppendEntity(Linija_3)
                Dim Linija_4 As New Line(Pnt13, Pnt27)
                Linija_4.SetDatabaseDefaults(Db)
                BlkTblRec.AppendEntity(Linija_4)
                Dim Linija_5 As New Line(Pnt24, Pnt23)
                Linija_5.SetDatabaseDefaults(Db)
                BlkTblRec.AppendEntity(Linija_5)
                Dim Linija_6 As New Line(Pnt25, Pnt19)
                Linija_6.SetDatabaseDefaults(Db)
                BlkTblRec.AppendEntity(Linija_6)
                ' Every entity appended to BlkTblRec above is listed here so the transaction takes
                ' ownership of it; a new entity must be added both to BlkTblRec and to this array.
                For Each novi As Entity In New Entity() {krug, Linija, Li_O_P_K, Li_O_P_Z_K, Li_O_P_Z_Z_K, Li_D_O_P_K,
                        Li_O_C_K, Li_O_C_Z_K, Li_O_C_Z_Z_K, Li_D_O_C_K, Li_D_P_O_K, Li_P_O_K, Li_D_D_O_K,
                        Linija_2, Li_O_P_K_2, Li_O_P_Z_K_2, Li_O_P_Z_Z_K_2, Li_D_O_P_K_2, Li_O_C_K_2,
                        Li_O_C_Z_K_2, Li_O_C_Z_Z_K_2, Li_D_O_C_K_2, Li_D_P_O_K_2, Li_D_D_O_K_2,
                        Linija_3, Linija_4, Linija_5, Linija_6}
                    tr.AddNewlyCreatedDBObject(novi, True)
                Next
                ' The name lookup finds the definition just added, since BlkTbl.Add already put it
                ' in the table.
                Dim objId As ObjectId = BlkTbl.Item(BlkTblRec.Name)
                Dim blk As New BlockReference(Pnt0, objId)
                ' identifikator is shared module state: it is cleared to 0 before the drag and
                ' read back afterwards instead of the Drag return value, so only a value of 1 left
                ' after the drag keeps the reference.
                identifikator = 0
                ' Rotation is set before the drag, so the reference handed to insertBlock already
                ' carries dbRot.
                blk.Rotation = dbRot
                Dim ent As New insertBlock(blk)
                Doc.Editor.Drag(ent)
                ' On any value other than 1 the Else branch disposes blk, and because nothing is
                ' committed the new definition is discarded too, so a later call builds it again.
                If identifikator = 1 Then
                    ' XData under the name ISSObjekt needs that application registered in the
                    ' RegAppTable first, so it is added here on first use.
                    Dim RegTbl As RegAppTable = tr.GetObject(Db.RegAppTableId, OpenMode.ForRead)
                    Dim strTipKan As String
                    If RegTbl.Has("ISSObjekt") = False Then
                        RegTbl.UpgradeOpen()
                        Dim ab_rega As New RegAppTableRecord()
                        ab_rega.Name = "ISSObjekt"
                        RegTbl.Add(ab_rega)
                        tr.AddNewlyCreatedDBObject(ab_rega, True)
                    End If
                    ' strTipKan starts as strdn and is replaced only for the listed sizes with
                    ' Mat_kan "SML" or "As"; e.g. "DN 110" with "SML" gives "DN 100", while "DN
                    ' 110" with any other material stays "DN 110".
                    strTipKan = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then strTipKan = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strTipKan = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strTipKan = "DN 150"
                    If strdn = "DN 50" And Mat_kan = "As" Then strTipKan = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strTipKan = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strTipKan = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strTipKan = "DN 150"
                    ' With decRad = 1, kf = 1 and sirinaDN = 1, xVal = 4.4 + 2.3 + 0.4, about 7.1,
                    ' and yVal = 2.4 + 0.4, about 2.8; both go into items 1 and 4 as "x;y" text,
                    ' and ToString follows the current culture, so the decimal separator depends
                    ' on the machine's settings.
                    Dim xVal As Double = (4.4 * decRad * kf) + (2.3 * sirinaDN) + (0.4 * sirinaDN)
                    Dim yVal As Double = (((2.4 * decRad) * kf) + (0.4 * sirinaDN))
                    ' batype(15) declares 16 slots, indices 0 to 15, and every slot is filled:
                    ' item 0 names the application and items 1 to 15 are unlabelled strings
                    ' identified only by their index, so their order must stay fixed.
                    Dim batype(15) As TypedValue
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xVal.ToString & ";" & yVal.ToString), 1)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xVal.ToString & ";" & yVal.ToString), 4)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strTipKan), 7)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOrev_"), 12)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rebageBA As New ResultBuffer(batype)
                    blk.XData = rebageBA
                    ' Z is forced to 0 so the stored reference lies in the XY plane whatever Z the
                    ' drag left.
                    blk.Position = New Point3d(blk.Position.X, blk.Position.Y, 0)
                    ' SetDatabaseDefaults resets layer and other properties to the drawing's
                    ' current values, so Layer has to be set after it for strLejer to stick.
                    blk.SetDatabaseDefaults(Db)
                    blk.Layer = strLejer
                    ' Model space is opened for write so AppendEntity is allowed, and blk is
                    ' appended before AddNewlyCreatedDBObject registers it with the transaction.
                    Dim btrCrte As BlockTableRecord = tr.GetObject(BlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btrCrte.Origin = Pnt0
                    btrCrte.AppendEntity(blk)
                    tr.AddNewlyCreatedDBObject(blk, True)
                    RegTbl.Dispose()
                    ' Commit makes the new definition, the registered application and the placed
                    ' reference permanent together.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' blk was never added to the database, so it is disposed here.
                    blk.Dispose()
                End If
            Else
                ' The definition already exists: same drag, XData and model-space steps as above,
                ' with no geometry rebuilt.
                Dim str = "ISSOrev_REAL" & imeLejera & "_" & DN
                Dim objId As ObjectId = BlkTbl.Item(str)
                Dim blk As New BlockReference(Pnt0, objId)
                identifikator = 0
                blk.Rotation = dbRot
                Dim ent As New insertBlock(blk)
                Doc.Editor.Drag(ent)
                If identifikator = 1 Then
                    Dim btrCrte As BlockTableRecord
                    Dim rebageBA As ResultBuffer
                    Dim batype(15) As TypedValue
                    Dim strTipKan As String
                    Dim RegTbl As RegAppTable = tr.GetObject(Db.RegAppTableId, OpenMode.ForRead)
                    If RegTbl.Has("ISSObjekt") = False Then
                        RegTbl.UpgradeOpen()
                        Dim ab_rega As New RegAppTableRecord()
                        ab_rega.Name = "ISSObjekt"
                        RegTbl.Add(ab_rega)
                        tr.AddNewlyCreatedDBObject(ab_rega, True)
                    End If
                    ' Same size substitution and XData layout as the new-definition path; a change
                    ' to one has to be made to both to keep the stored data alike.
                    strTipKan = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then strTipKan = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strTipKan = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strTipKan = "DN 150"
                    If strdn = "DN 50" And Mat_kan = "As" Then strTipKan = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strTipKan = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strTipKan = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strTipKan = "DN 150"
                    Dim xVal As Double = (4.4 * decRad * kf) + (2.3 * sirinaDN) + (0.4 * sirinaDN)
                    Dim yVal As Double = (((2.4 * decRad) * kf) + (0.4 * sirinaDN))
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xVal.ToString & ";" & yVal.ToString), 1)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xVal.ToString & ";" & yVal.ToString), 4)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strTipKan), 7)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOrev_"), 12)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    batype.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    rebageBA = New ResultBuffer(batype)
                    blk.XData = rebageBA
                    blk.Position = New Point3d(blk.Position.X, blk.Position.Y, 0)
                    blk.SetDatabaseDefaults(Db)
                    blk.Layer = strLejer
                    ' Unlike the other path, model space Origin is left as it is here.
                    btrCrte = tr.GetObject(BlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btrCrte.AppendEntity(blk)
                    tr.AddNewlyCreatedDBObject(blk, True)
                    RegTbl.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' This path changed nothing in the database before the drag, so disposing the
                    ' unused reference is all that remains before the transaction ends
                    ' uncommitted.
                    blk.Dispose()
                End If
            End If
        End Using
    End Sub
End Module
