' Builds a 45-degree elbow as a named block definition made of line segments scaled by decRad and
' kf2, then inserts a reference to it in model space with extended data attached. The first call
' for a given name draws the block and inserts it in one transaction. Later calls find the name in
' the block table and only insert a new reference, so the geometry is fixed by whichever call drew
' it first. The insertion point, layer, scale factor and pipe fields come from values not declared
' in this method, so they must be set before the call.
Imports System
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports Microsoft
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports System.Security
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading.Thread
Partial Public Module Module1

    ''' <summary>
    ''' strdn is expected in the form "DN &lt;size&gt;", decRad scales every length of the drawing,
    ''' dbRot is the wanted rotation in radians, and imeLejera becomes part of the block name.
    ''' </summary>
    Public Sub Elbow45forBrancheElbow(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        Dim pt As Point3d = New Point3d(0, 0, 0)
        ' The insertion point is 3π/2 radians from rotacija, at distance udaljenost6 from
        ' centralna_tocka. It depends only on those outside values and not on the parameters.
        Dim ptLejer As Point3d = PolarPoint(centralna_tocka, rotacija + (4.71238898), udaljenost6)

        ' Takes the text from the fourth character on, so "DN 110" (length 6) gives Mid(strdn, 4,
        ' 3) = "110". The block name therefore carries the size without the "DN " prefix.
        Dim strImeBloka As String = Mid(strdn, 4, Len(strdn) - 3)

        Using trans As Transaction = db.TransactionManager.StartTransaction()

            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' The block is drawn only when no definition with this name exists. kf2 is not part of
            ' the name, so a definition built earlier is reused even if kf2 has changed since.
            If bt.Has("MELREMEXOe45_REAL" + imeLejera + "_" + strImeBloka) = False Then

                'Pocinje stvaranje Bloka    

                bt.UpgradeOpen()

                Dim btr As BlockTableRecord = New BlockTableRecord()
                btr.Name = "MELREMEXOe45_REAL" + imeLejera + "_" + strImeBloka
                ' Marking the block as not explodable keeps each inserted elbow as one object
                ' carrying its extended data.
                btr.Explodable = False

                bt.Add(btr)
                trans.AddNewlyCreatedDBObject(btr, True)

                ' T1 and T2 sit 1.6·decRad above and below the block origin, so the pipe body is
                ' 3.2·decRad wide.
                Dim ptT1 As Point3d = PolarPoint(pt, 1.57079633, 1.6 * decRad)
                Dim ptT2 As Point3d = PolarPoint(pt, 4.71238898, 1.6 * decRad)

                ' 0.6627 equals 1.6·tan(22.5°). This places R1 at (0.6627r, 1.6r) and R2 at
                ' (-0.6627r, -1.6r), where the edges of the straight leg meet the edges of the
                ' 45-degree leg on the bisecting miter.
                Dim ptR1 As Point3d = PolarPoint(ptT1, 0, 0.6627 * decRad)
                Dim ptR2 As Point3d = PolarPoint(ptT2, 3.141592653, 0.6627 * decRad)

                ' The straight leg runs to the left of the miter for 2·decRad·kf2. With r = 1 and
                ' kf2 = 1, R3 is at (-2.6627, -1.6).
                Dim ptR3 As Point3d = PolarPoint(ptR2, 3.14159265, 2 * decRad * kf2)

                ' This edge and Line2 keep the colour given by SetDatabaseDefaults. All the
                ' end-detail lines later get colour index 50.
                Dim Line1 As Line = New Line(ptR2, ptR3)
                Line1.SetDatabaseDefaults(db)
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                ' R5 is directly above R3 at y = +1.6r, so Line2 from R1 to R5 is the upper edge
                ' of the straight leg. It is longer than the lower edge by 2·0.6627r.
                Dim ptR5 As Point3d = PolarPoint(ptR3, 1.57079633, 3.2 * decRad)


                Dim Line2 As Line = New Line(ptR1, ptR5)
                Line2.SetDatabaseDefaults(db)
                btr.AppendEntity(Line2)
                trans.AddNewlyCreatedDBObject(Line2, True)

                ' R6 to R10 outline the end detail below the leg. With r = 1 and kf2 = 1, R6 =
                ' (-2.6627, -2.3), R7 = (-3.0627, -2.3), R8 = (-3.0627, -2.0), R9 = (-5.0627,
                ' -2.0).
                Dim ptR6 As Point3d = PolarPoint(ptR3, 4.71238898, 0.7 * decRad)

                Dim ptR7 As Point3d = PolarPoint(ptR6, 3.14159265, 0.4 * decRad * kf2)

                Dim ptR8 As Point3d = PolarPoint(ptR7, 1.57079633, 0.3 * decRad)

                Dim ptR9 As Point3d = PolarPoint(ptR8, 3.14159265, 2 * decRad * kf2)

                ' 0.5657 is about 0.4·√2, so moving at 3π/4 shifts R10 by (-0.4r, +0.4r) to y =
                ' -1.6r. R11 to R15 mirror this above the leg, which puts R15 at y = +1.6r, so the
                ' line from R10 to R15 is vertical.
                Dim ptR10 As Point3d = PolarPoint(ptR9, 2.35619449, 0.5657 * decRad)


                Dim ptR11 As Point3d = PolarPoint(ptR5, 1.57079633, 0.7 * decRad)

                Dim ptR12 As Point3d = PolarPoint(ptR11, 3.14159265, 0.4 * decRad * kf2)

                Dim ptR13 As Point3d = PolarPoint(ptR12, 4.71238898, 0.3 * decRad)

                Dim ptR14 As Point3d = PolarPoint(ptR13, 3.14159265, 2 * decRad * kf2)

                Dim ptR15 As Point3d = PolarPoint(ptR14, 3.92699082, 0.5657 * decRad)

                ' Line1 is reused as a new Line for every segment. Each one must be appended and
                ' added to the transaction before the variable is reassigned.
                Line1 = New Line(ptR6, ptR11)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)
                Line1 = New Line(ptR6, ptR7)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptR11, ptR12)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)
                ' The colour is set after the append here. That still applies, because the object
                ' is open for write in the same transaction.
                Line1 = New Line(ptR12, ptR7)
                Line1.SetDatabaseDefaults(db)
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)
                Line1.ColorIndex = 50

                Line1 = New Line(ptR8, ptR9)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptR13, ptR14)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)
                Line1 = New Line(ptR9, ptR14)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)
                Line1 = New Line(ptR14, ptR15)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptR9, ptR10)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptR10, ptR15)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                ' Ovdje kraj pocetnog dijela

                Dim ptJ1 As Point3d = PolarPoint(ptR2, 5.49778714, 2 * decRad * kf2)

                Dim Line3 As Line = New Line(ptR2, ptJ1)
                Line3.SetDatabaseDefaults(db)
                btr.AppendEntity(Line3)
                trans.AddNewlyCreatedDBObject(Line3, True)

                ' J2 lies 3.2·decRad from J1 at π/4, perpendicular to the leg, so J1 to J2 spans
                ' the leg's full width.
                Dim ptJ2 As Point3d = PolarPoint(ptJ1, 0.78539816, 3.2 * decRad)

                ' R1 to J2 is parallel to R2 to J1. It is longer by 2·0.6627·decRad for the same
                ' reason as the upper edge of the straight leg.
                Dim Line4 As Line = New Line(ptR1, ptJ2)
                Line4.SetDatabaseDefaults(db)
                btr.AppendEntity(Line4)
                trans.AddNewlyCreatedDBObject(Line4, True)

                ' J3 to J10 build an end detail on the diagonal leg that corresponds to the R6 to
                ' R15 detail on the straight leg.
                Dim ptJ3 As Point3d = PolarPoint(ptJ1, 4.71238898, 0.5657 * decRad)

                Dim ptJ4 As Point3d = PolarPoint(ptJ3, 5.49778714, 2 * decRad * kf2)

                Dim ptJ5 As Point3d = PolarPoint(ptJ4, 3.92699082, 0.3 * decRad)

                Dim ptJ6 As Point3d = PolarPoint(ptJ5, 5.49778714, 0.4 * decRad * kf2)

                Dim ptJ7 As Point3d = PolarPoint(ptJ2, 0, 0.5657 * decRad)

                Dim ptJ8 As Point3d = PolarPoint(ptJ7, 5.49778714, 2 * decRad * kf2)

                Dim ptJ9 As Point3d = PolarPoint(ptJ8, 0.78539816, 0.3 * decRad)

                Dim ptJ10 As Point3d = PolarPoint(ptJ9, 5.49778714, 0.4 * decRad * kf2)

                Line1 = New Line(ptJ1, ptJ2)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ1, ptJ3)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ2, ptJ7)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ3, ptJ7)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ3, ptJ4)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ7, ptJ8)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ5, ptJ9)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ5, ptJ6)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ9, ptJ10)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(ptJ6, ptJ10)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btr.AppendEntity(Line1)
                trans.AddNewlyCreatedDBObject(Line1, True)

                ' Looks up the new definition by name in the block table, to get the id the
                ' reference needs.
                Dim objID As ObjectId = bt(btr.Name)

                Dim acBlkRef As BlockReference = New BlockReference(ptLejer, objID)

                ' Extended data can only be stored under an application name registered in this
                ' table, so the name is added when it is missing.
                Dim rat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                If rat.Has("MELREMEXObjekt") = False Then

                    rat.UpgradeOpen()
                    Dim ratr As RegAppTableRecord = New RegAppTableRecord()
                    ratr.Name = "MELREMEXObjekt"
                    rat.Add(ratr)
                    trans.AddNewlyCreatedDBObject(ratr, True)
                End If

                Dim TempDN As String

                ' Only the SML and As materials rename a size. For example, "DN 110" with Mat_kan
                ' "SML" is stored as "DN 100", while any other pairing keeps strdn unchanged.
                TempDN = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then TempDN = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then TempDN = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then TempDN = "DN 150"

                If strdn = "DN 50" And Mat_kan = "As" Then TempDN = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then TempDN = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then TempDN = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then TempDN = "DN 150"

                ' The returned text must have at least seven slash-separated parts, because
                ' astr(0) to astr(6) are read below. Otherwise indexing throws before the
                ' transaction commits.
                Dim MasaTemp As String = ISSdllv17.racunanje_elbow45_S(decRad, kf2, sirinaDN)

                ' The second character of kf2's text is taken as the decimal separator in use,
                ' e.g. "1.5" gives ".", and the computed values are made to use the same one. When
                ' kf2 has no separator in that place, for example "2" or "12.5", MasaTemp is left
                ' as returned.
                If Mid(kf2.ToString, 2, 1) = "." Then MasaTemp = MasaTemp.Replace(",", ".")
                If Mid(kf2.ToString, 2, 1) = "," Then MasaTemp = MasaTemp.Replace(".", ",")

                Dim astr() As String = MasaTemp.Split("/"c)

                ' Sixteen items are filled, indexes 0 to 15. Item 0 must be an application name
                ' registered in the table. The rest are, in order, the six computed values, the
                ' size, the type, the material, Pro_kan and fixed marker strings.
                Dim resbuf As TypedValue() = New TypedValue(15) {}

                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), astr(0)), 0)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(1)), 1)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(2)), 2)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(3)), 3)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(4)), 4)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(5)), 5)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(6)), 6)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), TempDN), 7)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Tip_kan), 8)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Mat_kan), 9)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Pro_kan), 10)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "L45"), 11)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "MELREMEXOe45_"), 12)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "MelremexObjekt"), 14)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "MelremexObjekt"), 15)

                Dim rb As ResultBuffer = New ResultBuffer(resbuf)
                acBlkRef.XData = rb

                ' Forces the insertion point onto Z = 0 while keeping its X and Y.
                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                acBlkRef.SetDatabaseDefaults(db)
                ' The layer is assigned after SetDatabaseDefaults. Assigning it earlier would be
                ' overwritten by the database's current layer.
                acBlkRef.Layer = strLejer


                Dim btrZadnji As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' Sets model space's origin to (0, 0, 0) before the reference is appended.
                btrZadnji.Origin = pt

                btrZadnji.AppendEntity(acBlkRef)

                ' The block is drawn with its second leg at 7π/4, and the reference is turned by
                ' dbRot minus π/4.
                acBlkRef.Rotation = dbRot - 0.78539816

                trans.AddNewlyCreatedDBObject(acBlkRef, True)

                rat.Dispose()

                ' Commits the definition, the registration and the reference together, so an
                ' exception before this point leaves none of them in the drawing.
                trans.Commit()
            Else
                ' Same name as built in the drawing branch. Here the existing definition is only
                ' referenced, and no geometry is drawn.
                Dim strI As String = "MELREMEXOe45_REAL" + imeLejera + "_" + strImeBloka

                Dim IdObj As ObjectId = bt(strI)

                ' From here on, the steps for the application name, the size renaming, the
                ' extended data, the layer and the rotation repeat those of the drawing branch. A
                ' change to one branch must be made to both.
                Dim acBlkRef As BlockReference = New BlockReference(ptLejer, IdObj)

                Dim rat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                If rat.Has("MELREMEXObjekt") = False Then

                    rat.UpgradeOpen()
                    Dim ratr As RegAppTableRecord = New RegAppTableRecord()
                    ratr.Name = "MELREMEXObjekt"
                    rat.Add(ratr)
                    trans.AddNewlyCreatedDBObject(ratr, True)
                End If

                Dim TempDN As String

                TempDN = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then TempDN = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then TempDN = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then TempDN = "DN 150"

                If strdn = "DN 50" And Mat_kan = "As" Then TempDN = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then TempDN = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then TempDN = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then TempDN = "DN 150"

                Dim MasaTemp As String = ISSdllv17.racunanje_elbow45_S(decRad, kf2, sirinaDN)

                If Mid(kf2.ToString, 2, 1) = "." Then MasaTemp = MasaTemp.Replace(",", ".")
                If Mid(kf2.ToString, 2, 1) = "," Then MasaTemp = MasaTemp.Replace(".", ",")

                Dim astr() As String = MasaTemp.Split("/"c)

                Dim resbuf As TypedValue() = New TypedValue(15) {}

                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), astr(0)), 0)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(1)), 1)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(2)), 2)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(3)), 3)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(4)), 4)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(5)), 5)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), astr(6)), 6)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), TempDN), 7)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Tip_kan), 8)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Mat_kan), 9)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Pro_kan), 10)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "L45"), 11)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "MELREMEXOe45_"), 12)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "MelremexObjekt"), 14)
                resbuf.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "MelremexObjekt"), 15)

                Dim rb As ResultBuffer = New ResultBuffer(resbuf)
                acBlkRef.XData = rb

                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                acBlkRef.SetDatabaseDefaults(db)
                ' As in the drawing branch, the layer must come after SetDatabaseDefaults or the
                ' current layer replaces it.
                acBlkRef.Layer = strLejer

                Dim acCurSpaceBlkTblRec As BlockTableRecord
                acCurSpaceBlkTblRec = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                acCurSpaceBlkTblRec.AppendEntity(acBlkRef)

                acBlkRef.Rotation = dbRot - 0.78539816

                trans.AddNewlyCreatedDBObject(acBlkRef, True)

                rat.Dispose()

                ' Commits the new reference and any application-name registration made in this
                ' branch.
                trans.Commit()
            End If

        End Using

    End Sub

End Module
