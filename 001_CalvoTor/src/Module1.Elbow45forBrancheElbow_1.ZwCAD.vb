' Inserts a reference to a 45-degree fitting block into model space of the active drawing, and
' first builds the block definition from line segments when no block with the computed name exists
' yet. The insertion point, the layer, kf2, sirinaDN and the material and type strings come from
' module-level state such as centralna_tocka, rotacija, udaljenost6, strLejer and Mat_kan, so
' those must be set before the call. Both branches then attach the same sixteen-entry extended
' data record, built partly from the slash-separated string returned by
' ISSdllv17.racunanje_REVelbow45_S. Both also rotate the reference by dbRot plus π/4. All work
' happens in one transaction, which is committed at the end of each branch.
Imports System
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime

Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Colors
Partial Public Module Module1

    ''' <summary>
    ''' decRad scales every distance of the drawn geometry, imeLejera and the part of strdn after
    ''' its third character form the block name, and dbRot is the base rotation in radians.
    ''' </summary>
    Sub Elbow45forBrancheElbow_1(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)

        ' oPoint2 is the world origin, which is the default base point of a new block definition,
        ' so the geometry is drawn around it and references are placed by that point.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim oPoint2 As Point3d = New Point3d(0, 0, 0)

        Dim pointBlok As Point3d
        Dim profilName As String

        ' The reference is placed away from centralna_tocka at distance udaljenost6, along
        ' rotacija plus π/2 (1.57079633). Its Z is later forced to 0.
        pointBlok = PolarPoint(centralna_tocka, rotacija + 1.57079633, udaljenost6)

        ' profilName drops the first three characters of strdn: "DN 110" has length 6, so
        ' Mid(strdn, 4, 3) gives "110". A strdn shorter than three characters makes the length
        ' negative, and Mid then raises an ArgumentException.
        profilName = Mid(strdn, 4, Len(strdn) - 3)

        ' Each branch commits inside this transaction; leaving the Using without Commit, for
        ' example on an exception, discards every object added here.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' The block name depends only on imeLejera and profilName, not on decRad or kf2, so
            ' once a definition exists, later calls with the same names reuse its geometry even if
            ' those sizes differ.
            If bt.Has("ISSOe451_REAL" & imeLejera & "_" & profilName) = False Then
                ' The block table was opened for read and must be upgraded before a new record can
                ' be added.
                bt.UpgradeOpen()
                Dim blkDef As New BlockTableRecord
                blkDef.Name = "ISSOe451_REAL" & imeLejera & "_" & profilName
                ' References to this definition cannot be exploded.
                blkDef.Explodable = False
                bt.Add(blkDef)
                tr.AddNewlyCreatedDBObject(blkDef, True)

                Dim acLine As Line
                Dim ptTop, ptBottom As Point3d
                Dim pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8, pt9, pt10, pt11, pt12 As Point3d
                Dim pt13, pt14, pt15, pt16, pt17, pt18, pt19, pt20, pt21, pt22, pt23, pt24 As Point3d

                ' Geometry is sized from decRad: with decRad = 100, ptTop and ptBottom are 160
                ' units from the origin at angles π/2 and 3π/2, and pt1 and pt2 are a further
                ' 66.27 units away at angles π and 0.
                ptTop = PolarPoint(oPoint2, 1.57079633, 1.6 * decRad)
                ptBottom = PolarPoint(oPoint2, 4.71238898, 1.6 * decRad)
                pt1 = PolarPoint(ptTop, 3.14159265, 0.6627 * decRad)
                pt2 = PolarPoint(ptBottom, 0, 0.6627 * decRad)

                ' The first leg runs from pt1 at angle π with length 2·decRad·kf2. Lines built
                ' without a ColorIndex keep the database default colour from SetDatabaseDefaults.
                pt3 = PolarPoint(pt1, 3.14159265, 2 * decRad * kf2)
                acLine = New Line(pt1, pt3)
                acLine.SetDatabaseDefaults(db)
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                ' pt4 lies 3.2·decRad from pt3 at angle 3π/2, the same distance that separates
                ' ptTop and ptBottom.
                pt4 = PolarPoint(pt3, 4.71238898, 3.2 * decRad)
                acLine = New Line(pt2, pt4)
                acLine.SetDatabaseDefaults(db)
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                ' pt5–pt9 and pt10–pt14 build mirrored outlines beyond pt4 and pt3. Each goes
                ' 0.7·decRad outward, 0.4·decRad·kf2 along angle π, 0.3·decRad back, 2·decRad·kf2
                ' along π again, then 0.5657·decRad on a diagonal (3π/4 or 5π/4).
                pt5 = PolarPoint(pt4, 4.71238898, 0.7 * decRad)
                pt6 = PolarPoint(pt5, 3.14159265, 0.4 * decRad * kf2)
                pt7 = PolarPoint(pt6, 1.57079633, 0.3 * decRad)
                pt8 = PolarPoint(pt7, 3.14159265, 2 * decRad * kf2)
                pt9 = PolarPoint(pt8, 2.35619449, 0.5657 * decRad)

                pt10 = PolarPoint(pt3, 1.57079633, 0.7 * decRad)
                pt11 = PolarPoint(pt10, 3.14159265, 0.4 * decRad * kf2)
                pt12 = PolarPoint(pt11, 4.71238898, 0.3 * decRad)
                pt13 = PolarPoint(pt12, 3.14159265, 2 * decRad * kf2)
                pt14 = PolarPoint(pt13, 3.92699082, 0.5657 * decRad)

                acLine = New Line(pt5, pt10)
                acLine.SetDatabaseDefaults(db)
                ' SetDatabaseDefaults runs first so that the explicit ColorIndex 50 set afterwards
                ' is not overwritten by the current colour; every edge of the pt5–pt14 outline
                ' gets this colour.
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt5, pt6)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt10, pt11)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt11, pt6)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt7, pt8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt12, pt13)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt8, pt13)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt13, pt14)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt8, pt9)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt9, pt14)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                ' The second leg starts again at pt1 but at angle π/4 (0.78539816), so it sits
                ' 3π/4 from the first leg. pt16 lies 3.2·decRad from pt15 at 7π/4, perpendicular
                ' to this leg.
                pt15 = PolarPoint(pt1, 0.78539816, 2 * decRad * kf2)
                acLine = New Line(pt1, pt15)
                acLine.SetDatabaseDefaults(db)
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                pt16 = PolarPoint(pt15, 5.49778714, 3.2 * decRad)
                acLine = New Line(pt2, pt16)
                acLine.SetDatabaseDefaults(db)
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                ' pt17–pt20 and pt21–pt24 outline the end of the second leg in the same way
                ' pt5–pt14 do for the first, but along π/4, with side offsets at angles 0, π/2,
                ' 7π/4 and 3π/4.
                pt17 = PolarPoint(pt16, 0, 0.5657 * decRad)
                pt18 = PolarPoint(pt17, 0.78539816, 2 * decRad * kf2)
                pt19 = PolarPoint(pt18, 5.49778714, 0.3 * decRad)
                pt20 = PolarPoint(pt19, 0.78539816, 0.4 * decRad * kf2)

                pt21 = PolarPoint(pt15, 1.57079633, 0.5657 * decRad)
                pt22 = PolarPoint(pt21, 0.78539816, 2 * decRad * kf2)
                pt23 = PolarPoint(pt22, 2.35619449, 0.3 * decRad)
                pt24 = PolarPoint(pt23, 0.78539816, 0.4 * decRad * kf2)

                acLine = New Line(pt16, pt15)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt16, pt17)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt15, pt21)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt17, pt21)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt17, pt18)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt21, pt22)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt19, pt23)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt19, pt20)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt23, pt24)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(pt20, pt24)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blkDef.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                Dim blkSym As ObjectId
                ' The id is looked up by name from the block table, which now contains the record
                ' added above.
                blkSym = bt(blkDef.Name)

                ' Because the definition was drawn around the origin, that origin lands on
                ' pointBlok.
                Dim acBlkRef As BlockReference = New BlockReference(pointBlok, blkSym)
                Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                ' XData can only be assigned when its application name is registered in the
                ' RegAppTable. ISSObjekt is therefore added once per drawing, and the table is
                ' upgraded to write only when the name is missing.
                If rat.Has("ISSObjekt") = False Then
                    rat.UpgradeOpen()
                    Dim ratr As New RegAppTableRecord
                    ratr.Name = "ISSObjekt"
                    rat.Add(ratr)
                    tr.AddNewlyCreatedDBObject(ratr, True)
                End If

                Dim REALprofilName As String
                REALprofilName = strdn
                ' REALprofilName is the size written into the XData. For materials SML and As a
                ' few nominal sizes are replaced: strdn "DN 110" with Mat_kan "SML" gives "DN
                ' 100", while the block name keeps "110". Any other combination keeps strdn
                ' unchanged.
                If strdn = "DN 75" And Mat_kan = "SML" Then REALprofilName = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then REALprofilName = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then REALprofilName = "DN 150"

                If strdn = "DN 50" And Mat_kan = "As" Then REALprofilName = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then REALprofilName = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then REALprofilName = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then REALprofilName = "DN 150"

                ' The returned string is slash-separated, and its first seven fields become XData
                ' entries 0 to 6.
                Dim procedure As String = ISSdllv17.racunanje_REVelbow45_S(decRad, kf2, sirinaDN)

                ' The decimal separator in procedure is made to match the one in kf2's string
                ' form, read from its second character. For kf2 = 1.25 written as "1.25", that
                ' character is "." and all commas become dots. A kf2 of 12.5, or a whole number
                ' such as 1, matches neither test and leaves procedure unchanged.
                If Mid(kf2.ToString, 2, 1) = "." Then
                    procedure = procedure.Replace(",", ".")
                End If
                If Mid(kf2.ToString, 2, 1) = "," Then
                    procedure = procedure.Replace(".", ",")
                End If

                Dim procedure_split As String()

                ' Only indices 0 to 6 are read, so procedure must contain at least six slashes or
                ' an IndexOutOfRangeException is raised; extra fields are ignored.
                procedure_split = procedure.Split("/")
                ' TypedValue(15) declares sixteen elements, indices 0 to 15.
                Dim values As TypedValue() = New TypedValue(15) {}
                ' Entry 0 is the application name. Assigning XData fails unless procedure_split(0)
                ' names an application registered in the RegAppTable, and only ISSObjekt is
                ' ensured above.
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), procedure_split(0)), 0)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(1)), 1)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(2)), 2)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(3)), 3)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(4)), 4)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(5)), 5)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(6)), 6)
                ' Entries 7 to 15 are the adjusted size, the module's Tip_kan, Mat_kan and Pro_kan
                ' values, and fixed strings. They are identified only by their position in the
                ' record.
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), REALprofilName), 7)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Tip_kan), 8)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Mat_kan), 9)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Pro_kan), 10)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "L45"), 11)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "ISSOe451_"), 12)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 14)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 15)

                Dim rb1 As New ResultBuffer(values)
                acBlkRef.XData = rb1
                ' The Z coordinate is forced to 0 so the reference lies in the XY plane, whatever
                ' Z pointBlok inherited from centralna_tocka.
                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                ' SetDatabaseDefaults comes before the Layer assignment so that strLejer is not
                ' replaced by the current layer.
                acBlkRef.SetDatabaseDefaults(db)

                ' strLejer is a module-level value, not imeLejera, and must name a layer that
                ' already exists in the drawing, or the assignment throws.
                acBlkRef.Layer = strLejer

                Dim acBlkTblRec As BlockTableRecord

                ' Model space is opened for write because the reference is appended to it. Its
                ' Origin is also set to the world origin here, which the Else branch does not do.
                acBlkTblRec = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                acBlkTblRec.Origin = oPoint2
                acBlkTblRec.AppendEntity(acBlkRef)

                ' The reference is rotated about its Position by dbRot plus π/4 (0.78539816).
                acBlkRef.Rotation = dbRot + 0.78539816
                ' The transaction takes ownership of the new reference so Commit makes it
                ' permanent.
                tr.AddNewlyCreatedDBObject(acBlkRef, True)
                rat.Dispose()

                ' Commit saves the new block definition, its lines, the regapp record and the
                ' reference together.
                tr.Commit()
                tr.Dispose()
            Else
                ' The definition already exists, so only a new reference is inserted. The steps
                ' below repeat those of the If branch, so a change to the XData layout, layer or
                ' rotation must be made in both places.
                Dim nameBlock As String = "ISSOe451_REAL" & imeLejera & "_" & profilName
                Dim blkSym As ObjectId

                blkSym = bt(nameBlock)

                ' Insert the block into model space

                Dim acBlkRef As BlockReference = New BlockReference(pointBlok, blkSym)
                Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                If rat.Has("ISSObjekt") = False Then
                    rat.UpgradeOpen()
                    Dim ratr As New RegAppTableRecord
                    ratr.Name = "ISSObjekt"
                    rat.Add(ratr)
                    tr.AddNewlyCreatedDBObject(ratr, True)
                End If

                Dim REALprofilName As String
                REALprofilName = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then REALprofilName = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then REALprofilName = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then REALprofilName = "DN 150"

                If strdn = "DN 50" And Mat_kan = "As" Then REALprofilName = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then REALprofilName = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then REALprofilName = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then REALprofilName = "DN 150"

                Dim procedure As String = ISSdllv17.racunanje_REVelbow45_S(decRad, kf2, sirinaDN)

                ' Same separator matching as in the If branch: the second character of kf2's
                ' string form decides the direction of the replacement.
                If Mid(kf2.ToString, 2, 1) = "." Then
                    procedure = procedure.Replace(",", ".")
                End If
                If Mid(kf2.ToString, 2, 1) = "," Then
                    procedure = procedure.Replace(".", ",")
                End If

                Dim procedure_split As String()

                procedure_split = procedure.Split("/")
                Dim values As TypedValue() = New TypedValue(15) {}
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), procedure_split(0)), 0)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(1)), 1)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(2)), 2)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(3)), 3)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(4)), 4)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(5)), 5)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), procedure_split(6)), 6)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), REALprofilName), 7)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Tip_kan), 8)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Mat_kan), 9)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Pro_kan), 10)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "L45"), 11)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "ISSOe451_"), 12)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 14)
                values.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 15)


                Dim rb1 As New ResultBuffer(values)
                ' The XData layout here must stay identical to the If branch so that references
                ' from either path carry the same record.
                acBlkRef.XData = rb1
                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                acBlkRef.SetDatabaseDefaults(db)

                acBlkRef.Layer = strLejer

                Dim acBlkTblRec As BlockTableRecord

                acBlkTblRec = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                acBlkTblRec.AppendEntity(acBlkRef)

                ' Same rotation rule, dbRot plus π/4, as for newly defined blocks.
                acBlkRef.Rotation = dbRot + 0.78539816
                tr.AddNewlyCreatedDBObject(acBlkRef, True)
                rat.Dispose()

                ' Here Commit adds only the reference and, if it was missing, the ISSObjekt regapp
                ' record.
                tr.Commit()
                tr.Dispose()
            End If
        End Using
    End Sub

End Module
