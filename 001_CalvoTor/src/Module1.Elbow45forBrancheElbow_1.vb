' Builds and inserts a 45-degree elbow drawing into the active AutoCAD drawing. The block
' definition is created only the first time a given name is needed. That definition holds two
' parallel pipe walls meeting at a mitre and, drawn in colour 50, a reinforcement outline on each
' leg. Every call then inserts a reference into model space, turns it by dbRot plus 45 degrees and
' attaches a 16-value XData record. Part of that record comes from
' ISSdllv17.racunanje_REVelbow45_S, and the rest comes from shared module values such as Mat_kan,
' Tip_kan, Pro_kan, kf2 and sirinaDN. The caller must have set those module values, along with
' centralna_tocka, rotacija and udaljenost6, before calling.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Module1


    ''' <summary>
    ''' decRad scales every cross-section distance and kf2 also scales lengths along each leg. strdn
    ''' is expected to start with a three-character prefix such as "DN ". imeLejera becomes part of
    ''' the block name, so each imeLejera and size pair gets its own definition.
    ''' </summary>
    Public Sub Elbow45forBrancheElbow_1(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)

        Dim acCurDb2 As Database
        ' Everything below works in the database of whichever document is active when the call is
        ' made.
        acCurDb2 = Core.Application.DocumentManager.MdiActiveDocument.Database

        Dim poi_baza As New Point3d(0, 0, 0)

        ' The insertion point lies udaljenost6 away from centralna_tocka, a quarter turn
        ' (1.57079633 ≈ π/2) past rotacija.
        Dim tacka5 As Point3d = PolarPoint(centralna_tocka, rotacija + 1.57079633, udaljenost6)
        Dim naziv As String
        ' Drops the first three characters, so "DN 110" (length 6) gives Mid(…, 4, 3) = "110",
        ' which is used in the block name.
        naziv = Mid(strdn, 4, Len(strdn) - 3)

        ' Both branches commit inside this transaction, so the new definition, the application
        ' name and the reference are saved together.
        Using acTrans As Transaction = acCurDb2.TransactionManager.StartTransaction

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb2.BlockTableId, OpenMode.ForRead)

            ' If the definition already exists, the Else branch reuses it and only a new reference
            ' is inserted. Geometry is drawn only on the first request for a name.
            If Not acBlkTbl.Has("ISSOe451_REAL" & imeLejera & "_" & naziv) Then
                Dim acBlkTblRec As BlockTableRecord
                ' The table was opened ForRead. It must be upgraded to write before the Add call
                ' further down.
                acBlkTbl.UpgradeOpen()
                acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = "ISSOe451_REAL" & imeLejera & "_" & naziv

                ' Block geometry is built in local coordinates around poi_baza. The angle
                ' arguments are multiples of π/4 (1.5708 ≈ π/2, 3.1416 ≈ π, 4.7124 ≈ 3π/2). cent1
                ' and cent2 sit 1.6·decRad above and below the origin.
                Dim cent1 As Point3d = PolarPoint(poi_baza, 1.57079633, 1.6 * CDbl(decRad))
                Dim cent2 As Point3d = PolarPoint(poi_baza, 4.71238898, 1.6 * CDbl(decRad))
                ' 0.6627 ≈ 1.6 × tan 22.5°. This places cent3 and cent4 on a line through the
                ' origin at 112.5°, which bisects the 180° and 45° leg directions. Both walls of
                ' each leg start on this mitre line.
                Dim cent3 As Point3d = PolarPoint(cent1, 3.14159265, 0.6627 * CDbl(decRad))
                Dim cent4 As Point3d = PolarPoint(cent2, 0, 0.6627 * CDbl(decRad))
                ' The upper wall of the straight leg runs leftward from cent3 for 2·decRad·kf2.
                ' For decRad = 1 and kf2 = 1, it runs from (-0.6627, 1.6) to (-2.6627, 1.6).
                Dim cent5 As Point3d = PolarPoint(cent3, 3.14159265, 2 * decRad * kf2)

                Dim acLine4 As Line

                acLine4 = New Line(cent3, cent5)
                acLine4.SetDatabaseDefaults(acCurDb2)

                acBlkTblRec.AppendEntity(acLine4)
                ' cent6 lies 3.2·decRad below cent5, so the lower wall ends level with the upper
                ' one. It starts at cent4, so it is longer by 2 × 0.6627·decRad.
                Dim cent6 As Point3d = PolarPoint(cent5, 4.71238898, 3.2 * CDbl(decRad))
                acLine4 = New Line(cent4, cent6)
                acLine4.SetDatabaseDefaults(acCurDb2)

                acBlkTblRec.AppendEntity(acLine4)
                ' Starting 0.7·decRad outside each wall end, this chain traces a stepped outline.
                ' It steps 0.4·decRad·kf2 back, steps 0.3·decRad inward, then runs 2·decRad·kf2
                ' along the axis.
                Dim cent15 As Point3d = PolarPoint(cent6, 4.71238898, 0.7 * CDbl(decRad))
                Dim cent16 As Point3d = PolarPoint(cent15, 3.14159265, 0.4 * CDbl(decRad) * kf2)
                Dim cent7 As Point3d = PolarPoint(cent16, 1.57079633, 0.3 * CDbl(decRad))
                Dim cent8 As Point3d = PolarPoint(cent7, 3.14159265, 2 * decRad * kf2)
                ' 0.5657 ≈ 0.4·√2, so this 135° step moves 0.4·decRad on each axis. With the
                ' matching 225° step from cent18, it forms the bevelled end that the cent9–cent19
                ' line closes.
                Dim cent9 As Point3d = PolarPoint(cent8, 2.35619449, 0.5657 * CDbl(decRad))
                'draw the renforcement plate
                Dim cent25 As Point3d = PolarPoint(cent5, 1.57079633, 0.7 * CDbl(decRad))
                Dim cent26 As Point3d = PolarPoint(cent25, 3.14159265, 0.4 * CDbl(decRad) * kf2)
                Dim cent17 As Point3d = PolarPoint(cent26, 4.71238898, 0.3 * CDbl(decRad))
                Dim cent18 As Point3d = PolarPoint(cent17, 3.14159265, 2 * decRad * kf2)
                Dim cent19 As Point3d = PolarPoint(cent18, 3.92699082, 0.5657 * CDbl(decRad))

                ' Every outline line sets ColorIndex 50 after SetDatabaseDefaults. The defaults
                ' would otherwise reset the colour to the database default, as the plain wall
                ' lines keep.
                acLine4 = New Line(cent15, cent25)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent15, cent16)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent25, cent26)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent26, cent16)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)

                acLine4 = New Line(cent7, cent8)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent17, cent18)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent8, cent18)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent18, cent19)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent8, cent9)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent9, cent19)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)


                ' The second leg starts from the same mitre corners and runs at π/4 (0.78539816),
                ' which gives the 45-degree turn between the two legs.
                Dim cent10 As Point3d = PolarPoint(cent3, 0.78539816, 2 * decRad * kf2)

                acLine4 = New Line(cent3, cent10)
                acLine4.SetDatabaseDefaults(acCurDb2)

                acBlkTblRec.AppendEntity(acLine4)

                ' 5.49778714 ≈ 7π/4 is perpendicular to the π/4 leg. Stepping 3.2·decRad this way
                ' keeps the diagonal walls the same distance apart as the straight ones (2 ×
                ' 1.6·decRad).
                Dim cent11 As Point3d = PolarPoint(cent10, 5.49778714, 3.2 * CDbl(decRad))
                acLine4 = New Line(cent4, cent11)
                acLine4.SetDatabaseDefaults(acCurDb2)

                acBlkTblRec.AppendEntity(acLine4)

                ' This mirrors the straight leg's outline, rotated onto the diagonal leg. The
                ' 0.5657·decRad steps along 0 and π/2 again make 0.4·decRad offsets in both the
                ' axial and cross directions of a 45° leg.
                Dim cent14 As Point3d = PolarPoint(cent11, 0, 0.5657 * CDbl(decRad))
                Dim cent20 As Point3d = PolarPoint(cent14, 0.78539816, 2 * decRad * kf2)
                Dim cent21 As Point3d = PolarPoint(cent20, 5.49778714, 0.3 * CDbl(decRad))
                Dim cent22 As Point3d = PolarPoint(cent21, 0.78539816, 0.4 * CDbl(decRad) * kf2)
                Dim cent23 As Point3d = PolarPoint(cent10, 1.57079633, 0.5657 * CDbl(decRad))
                Dim cent24 As Point3d = PolarPoint(cent23, 0.78539816, 2 * decRad * kf2)
                Dim cent27 As Point3d = PolarPoint(cent24, 2.35619449, 0.3 * CDbl(decRad))
                Dim cent28 As Point3d = PolarPoint(cent27, 0.78539816, 0.4 * CDbl(decRad) * kf2)

                acLine4 = New Line(cent11, cent10)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent11, cent14)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent10, cent23)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent14, cent23)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent14, cent20)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent23, cent24)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent21, cent27)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent21, cent22)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent27, cent28)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)
                acLine4 = New Line(cent22, cent28)
                acLine4.SetDatabaseDefaults(acCurDb2)
                acLine4.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine4)

                ' The definition is added to the table before AddNewlyCreatedDBObject, so the
                ' transaction tracks it as a new object. Setting Explodable to False stops users
                ' exploding references into loose lines.
                acBlkTblRec.Explodable = False
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' The ObjectId comes from the table by name, which works only because the Add call
                ' above already ran.
                Dim obj_id_B As ObjectId = acBlkTbl(acBlkTblRec.Name)
                Dim acBlkRef2 As BlockReference = New BlockReference(tacka5, obj_id_B)

                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(acCurDb2.RegAppTableId, OpenMode.ForRead)

                ' An application name must exist in the RegAppTable before XData can use it.
                ' ISSObjekt is registered here on first use.
                If Not acRegAppTbl.Has("ISSObjekt") Then
                    Dim acRegAppTblRec As RegAppTableRecord
                    acRegAppTbl.UpgradeOpen()
                    acRegAppTblRec = New RegAppTableRecord

                    acRegAppTblRec.Name = "ISSObjekt"

                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If

                Dim dn_veza As String
                dn_veza = strdn
                ' Maps the nominal size to the connection size recorded in XData. For Mat_kan
                ' "SML", "DN 110" becomes "DN 100". For "As", "DN 50" becomes "DN 56". Any other
                ' combination keeps strdn unchanged.
                If strdn = "DN 75" And Mat_kan = "SML" Then dn_veza = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then dn_veza = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then dn_veza = "DN 150"
                If strdn = "DN 50" And Mat_kan = "As" Then dn_veza = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then dn_veza = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then dn_veza = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then dn_veza = "DN 150"
                Dim strTemp As String
                ' The returned text is split on "/" below and parts 0 to 6 are read. A result with
                ' fewer than seven parts makes the indexing throw before anything is committed.
                strTemp = ISSdllv17.racunanje_REVelbow45_S(CDbl(decRad), kf2, sirinaDN)
                ' Matches the decimal separator in strTemp to the one kf2 prints with. For kf2 =
                ' 1.5 shown as "1.5", commas become dots. A kf2 with a two-digit whole part (12.5)
                ' or no fraction (1) has no separator as its second character, so strTemp is left
                ' as it is.
                If Mid(kf2.ToString, 2, 1) = "." Then strTemp = strTemp.Replace(",", ".")
                If Mid(kf2.ToString, 2, 1) = "," Then strTemp = strTemp.Replace(".", ",")

                Dim delovi_strT() As String
                delovi_strT = strTemp.Split("/"c)
                ' Declared with upper bound 15, giving 16 slots. All of them, indices 0 to 15, are
                ' filled below.
                Dim tipovi(15) As TypedValue
                ' XData must begin with an application-name entry. Here that name is the first
                ' slash-separated part returned by the calculation.
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, delovi_strT(0)), 0)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(1)), 1)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(2)), 2)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(3)), 3)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(4)), 4)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(5)), 5)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(6)), 6)
                ' Slots 7 to 15 hold the connection size, the module's type, material and profile
                ' values, the literal tags "L45", "ISSOe451_" and "0", and "IssObjekt" twice.
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dn_veza), 7)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L45"), 11)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe451_"), 12)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)


                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                Dim rb As New ResultBuffer(tipovi)
                acBlkRef2.XData = rb
                ' Forces Z to 0, so the reference lies on the XY plane whatever Z tacka5 carried.
                acBlkRef2.Position = New Point3d(acBlkRef2.Position.X, acBlkRef2.Position.Y, 0)
                ' Model space is opened for write because the reference is appended to it.
                Dim acBlkTblRec1 As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Only this branch resets the model space Origin to (0,0,0). The Else branch
                ' leaves it unchanged.
                acBlkTblRec1.Origin = poi_baza
                acBlkTblRec1.AppendEntity(acBlkRef2)


                ' Adds π/4 (0.78539816) to dbRot, so a dbRot of 0 inserts the elbow turned 45
                ' degrees.
                acBlkRef2.Rotation = dbRot + 0.78539816
                ' AppendEntity must come before this call, so the reference already has an owner
                ' when the transaction registers it.
                acTrans.AddNewlyCreatedDBObject(acBlkRef2, True)

                acRegAppTbl.Dispose()
                ' The commit persists the definition, the application name and the reference
                ' together.
                acTrans.Commit()
                acTrans.Dispose()
            Else

                ' The definition already exists, so no geometry is drawn. Only a reference to the
                ' stored block is created, at the same tacka5 point.
                Dim acBlkRef2 As BlockReference
                Dim strimeblk As String
                Dim obj_id_B As ObjectId
                strimeblk = "ISSOe451_REAL" & imeLejera & "_" & naziv
                obj_id_B = acBlkTbl(strimeblk)
                acBlkRef2 = New BlockReference(tacka5, obj_id_B)


                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(acCurDb2.RegAppTableId, OpenMode.ForRead)


                ' The check is repeated here because the block can already exist while the
                ' application name is still missing.
                If Not acRegAppTbl.Has("ISSObjekt") Then
                    Dim acRegAppTblRec As RegAppTableRecord
                    acRegAppTbl.UpgradeOpen()
                    acRegAppTblRec = New RegAppTableRecord

                    acRegAppTblRec.Name = "ISSObjekt"
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If

                ' This mapping duplicates the one in the first branch, so both copies must change
                ' together or the same size will be tagged differently.
                Dim dn_veza As String
                dn_veza = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then dn_veza = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then dn_veza = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then dn_veza = "DN 150"
                If strdn = "DN 50" And Mat_kan = "As" Then dn_veza = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then dn_veza = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then dn_veza = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then dn_veza = "DN 150"
                Dim strTemp As String
                ' This uses the same calculation and separator handling as the first branch, so
                ' both branches store identical XData for identical inputs.
                strTemp = ISSdllv17.racunanje_REVelbow45_S(CDbl(decRad), kf2, sirinaDN)
                If Mid(kf2.ToString, 2, 1) = "." Then strTemp = strTemp.Replace(",", ".")
                If Mid(kf2.ToString, 2, 1) = "," Then strTemp = strTemp.Replace(".", ",")

                Dim delovi_strT() As String
                delovi_strT = strTemp.Split("/"c)
                Dim tipovi(15) As TypedValue
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, delovi_strT(0)), 0)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(1)), 1)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(2)), 2)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(3)), 3)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(4)), 4)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(5)), 5)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, delovi_strT(6)), 6)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dn_veza), 7)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L45"), 11)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe451_"), 12)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)

                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                tipovi.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                Dim rb As New ResultBuffer(tipovi)
                acBlkRef2.XData = rb
                acBlkRef2.Position = New Point3d(acBlkRef2.Position.X, acBlkRef2.Position.Y, 0)

                Dim acBlkTblRec1 As BlockTableRecord
                acBlkTblRec1 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' The reference is appended to model space without touching its Origin, unlike the
                ' first branch.
                acBlkTblRec1.AppendEntity(acBlkRef2)


                ' This is the same 45-degree offset as in the first branch, so reused and newly
                ' built elbows line up the same way.
                acBlkRef2.Rotation = dbRot + 0.78539816
                acTrans.AddNewlyCreatedDBObject(acBlkRef2, True)

                acRegAppTbl.Dispose()
                ' Committing here makes the new reference and any new application name permanent.
                acTrans.Commit()
                acTrans.Dispose()
            End If

        End Using

    End Sub

End Module
