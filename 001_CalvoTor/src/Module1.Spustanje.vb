' Inserts a fitting symbol into model space. It builds a block definition, or reuses one already
' in the drawing, named from imeLejera and the DN number. The user places one reference of it by
' dragging, and if the placement is accepted the reference gets "ISSObjekt" XData and is
' committed. Geometry and stored lengths come from the module-level values decRazlika, kf and
' sirinaDN, and the pipe attributes from Tip_kan, Mat_kan and Pro_kan, so these must be set before
' the call. The shared flag identifikator is cleared before Editor.Drag and checked afterwards,
' and only 1 keeps the result.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Module1

#Region "ISS Bubble Bidirect"
    ''' <summary>
    ''' Builds or reuses the block, lets the user drag one reference into place with starting
    ''' rotation dbRot, and saves it only if identifikator is 1 afterwards. Everything happens in
    ''' one transaction, so any other outcome saves nothing.
    ''' </summary>
    Public Sub Spustanje(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Keeps strdn from its fourth character on, for example "DN 110" gives "110". strdn needs
        ' at least three characters, because a negative length makes Mid throw.
        Dim strDNBlok As String = Mid(strdn, 4, Len(strdn) - 3)
        Dim Tacka As New Point3d(0, 0, 0)

        'Kreiranje Bloka ISSOrc1
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' The block table is opened read-only and only upgraded when a new definition has to
            ' be added.
            Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' The name depends only on imeLejera and the DN number, not on decRazlika, kf or
            ' sirinaDN. An existing definition is reused as drawn even if those values have
            ' changed since it was built.
            If bt.Has("ISSOrc1_REAL" & imeLejera & "_" & strDNBlok) = False Then
                bt.UpgradeOpen()
                Dim newBtr As New BlockTableRecord()
                newBtr.Name = "ISSOrc1_REAL" & imeLejera & "_" & strDNBlok

                ' Each point is derived from an earlier point, or from the origin Tacka, through
                ' PolarPoint. The second argument is an angle in radians near π/2, π, 3π/2, 3π/4
                ' or 5π/4.
                Dim brojilo1, brojilo2, brojilo3, brojilo4, brojilo5, brojilo6, brojilo7, brojilo8, brojilo9, brojilo10, brojilo11, brojilo12, brojilo13 As Point3d
                ' This distance equals duzina, the first length written to the XData below.
                ' Changing one without the other makes the stored length disagree with the
                ' drawing.
                brojilo1 = PolarPoint(Tacka, 0, 4.4 * decRazlika * kf + 2.3 * sirinaDN)
                brojilo2 = PolarPoint(brojilo1, 4.71238898, 2.3 * sirinaDN)
                brojilo3 = PolarPoint(brojilo2, 1.57079633, 4.6 * sirinaDN)
                Dim circleLine As Line = New Line(brojilo2, brojilo3)
                circleLine.SetDatabaseDefaults(db)
                circleLine.ColorIndex = 50
                newBtr.AppendEntity(circleLine)
                brojilo4 = PolarPoint(brojilo2, 3.14159265, 0.4 * decRazlika * kf)
                Dim circleLine1 As Line = New Line(brojilo2, brojilo4)
                circleLine1.SetDatabaseDefaults(db)
                circleLine1.ColorIndex = 50
                newBtr.AppendEntity(circleLine1)
                brojilo5 = PolarPoint(brojilo4, 1.57079633, 0.3 * sirinaDN)
                Dim circleLine2 As Line = New Line(brojilo4, brojilo5)
                circleLine2.SetDatabaseDefaults(db)
                circleLine2.ColorIndex = 50
                newBtr.AppendEntity(circleLine2)
                brojilo6 = PolarPoint(brojilo5, 3.14159265, 2 * decRazlika * kf)
                Dim circleLine3 As Line = New Line(brojilo5, brojilo6)
                circleLine3.SetDatabaseDefaults(db)
                circleLine3.ColorIndex = 50
                newBtr.AppendEntity(circleLine3)
                brojilo7 = PolarPoint(brojilo6, 2.35619449, 0.5657 * sirinaDN)
                Dim circleLine4 As Line = New Line(brojilo6, brojilo7)
                circleLine4.SetDatabaseDefaults(db)
                circleLine4.ColorIndex = 50
                newBtr.AppendEntity(circleLine4)
                brojilo8 = PolarPoint(brojilo3, 3.14159265, 0.4 * decRazlika * kf)
                Dim circleLine5 As Line = New Line(brojilo3, brojilo8)
                circleLine5.SetDatabaseDefaults(db)
                circleLine5.ColorIndex = 50
                newBtr.AppendEntity(circleLine5)
                brojilo9 = PolarPoint(brojilo8, 4.71238898, 0.3 * sirinaDN)
                Dim circleLine6 As Line = New Line(brojilo8, brojilo4)
                circleLine6.SetDatabaseDefaults(db)
                circleLine6.ColorIndex = 50
                newBtr.AppendEntity(circleLine6)
                brojilo10 = PolarPoint(brojilo9, 3.14159265, 2 * decRazlika * kf)
                Dim circleLine8 As Line = New Line(brojilo9, brojilo10)
                circleLine8.SetDatabaseDefaults(db)
                circleLine8.ColorIndex = 50
                newBtr.AppendEntity(circleLine8)
                brojilo11 = PolarPoint(brojilo10, 3.92699082, 0.5657 * sirinaDN)
                Dim circleLine9 As Line = New Line(brojilo10, brojilo11)
                circleLine9.SetDatabaseDefaults(db)
                circleLine9.ColorIndex = 50
                newBtr.AppendEntity(circleLine9)
                Dim circleLine10 As Line = New Line(brojilo6, brojilo10)
                circleLine10.SetDatabaseDefaults(db)
                circleLine10.ColorIndex = 50
                newBtr.AppendEntity(circleLine10)
                Dim circleLine11 As Line = New Line(brojilo7, brojilo11)
                circleLine11.SetDatabaseDefaults(db)
                circleLine11.ColorIndex = 50
                newBtr.AppendEntity(circleLine11)
                ' brojilo12 and brojilo13 use 1.6 * sirinaDN, the same figure as circle1's radius.
                ' These two lines and circle1 take no ColorIndex, so they keep the database
                ' default colour.
                brojilo12 = PolarPoint(Tacka, 4.71238898, 1.6 * sirinaDN)
                Dim circleLine12 As Line = New Line(brojilo7, brojilo12)
                circleLine12.SetDatabaseDefaults(db)
                newBtr.AppendEntity(circleLine12)
                brojilo13 = PolarPoint(Tacka, 1.57079633, 1.6 * sirinaDN)
                Dim circleLine13 As Line = New Line(brojilo11, brojilo13)
                circleLine13.SetDatabaseDefaults(db)
                newBtr.AppendEntity(circleLine13)
                ' Arc angles are in radians and run counterclockwise, here from about π/2 to 3π/2.
                Dim circle1 As Arc = New Arc(Tacka, 1.6 * sirinaDN, 1.57079633, 4.71238898)
                circle1.SetDatabaseDefaults(db)
                newBtr.AppendEntity(circle1)
                ' Runs from about 44° to 316°, so a gap of about 88° is left around angle zero.
                Dim circle2 As Arc = New Arc(Tacka, 2.3 * sirinaDN, 0.767944871, 5.51524044)
                circle2.SetDatabaseDefaults(db)
                circle2.ColorIndex = 50
                newBtr.AppendEntity(circle2)
                ' References to this definition cannot be exploded.
                newBtr.Explodable = False

                bt.Add(newBtr)
                ' The new record must be registered with the transaction, or it would not be saved
                ' on commit.
                tr.AddNewlyCreatedDBObject(newBtr, True)

                Dim btrId As ObjectId = bt.Item(newBtr.Name)

                ' The reference starts at the origin. The drag decides its final position.
                Dim br As BlockReference = New BlockReference(Tacka, btrId)
                ' Cleared so that a 1 left over from an earlier call is not read as acceptance of
                ' this drag.
                identifikator = 0
                br.Rotation = dbRot
                Dim ib As insertBlock = New insertBlock(br)
                doc.Editor.Drag(ib)

                If identifikator = 1 Then
                    ' The application name must be in the RegApp table before XData that uses it
                    ' can be attached to an entity.
                    Dim rat As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    ' Only the SML and As materials change the DN label. For example, "DN 110"
                    ' with "As" is stored as "DN 100", and any other combination keeps strdn.
                    Dim strdnKon As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then strdnKon = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strdnKon = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strdnKon = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then strdnKon = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strdnKon = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strdnKon = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strdnKon = "DN 150"

                    ' Example: with decRazlika * kf = 10 and sirinaDN = 1, duzina = 44 + 2.3 =
                    ' 46.3 and duzina3 = 24 + 0.4 = 24.4. Entry 1 becomes "46.3;24.4", written
                    ' with the current culture's decimal separator.
                    Dim duzina As Double = 4.4 * decRazlika * kf + 2.3 * sirinaDN
                    Dim duzina3 As Double = 2.4 * decRazlika * kf + 0.4 * sirinaDN
                    ' The array holds 16 values, indexes 0 to 15. Code 1001 opens the application
                    ' group, and each 1000 value is a string.
                    Dim acTypValAr(15) As TypedValue
                    acTypValAr.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    acTypValAr.SetValue(New TypedValue(1000, duzina.ToString & ";" & duzina3.ToString), 1)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 2)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 3)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 4)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 5)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 6)
                    acTypValAr.SetValue(New TypedValue(1000, strdnKon), 7)
                    acTypValAr.SetValue(New TypedValue(1000, Tip_kan), 8)
                    acTypValAr.SetValue(New TypedValue(1000, Mat_kan), 9)
                    acTypValAr.SetValue(New TypedValue(1000, Pro_kan), 10)
                    acTypValAr.SetValue(New TypedValue(1000, "L90"), 11)
                    acTypValAr.SetValue(New TypedValue(1000, "ISSOrc1_"), 12)
                    acTypValAr.SetValue(New TypedValue(1000, "0"), 13)
                    acTypValAr.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    acTypValAr.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim resBuf As New ResultBuffer(acTypValAr)
                    br.XData = resBuf
                    ' Flattens the reference onto Z = 0, whatever elevation the drag left.
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' Only this branch sets model space's Origin before appending the reference.
                    btr.Origin = Tacka
                    btr.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)

                    rat.Dispose()
                    ' Committing here saves both the new definition and the reference together.
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                Else
                    ' Without a commit, the transaction is rolled back when the Using block ends.
                    ' The definition built above is discarded along with the reference.
                    br.Dispose()
                End If
            Else
                ' The definition already exists, so it is reused without redrawing. Only placement
                ' and XData follow.
                Dim blockName As String = "ISSOrc1_REAL" & imeLejera & "_" & strDNBlok
                Dim btrObjId As ObjectId = bt(blockName)
                Dim br As BlockReference = New BlockReference(Tacka, btrObjId)
                identifikator = 0
                br.Rotation = dbRot
                Dim ib As insertBlock = New insertBlock(br)
                doc.Editor.Drag(ib)

                If identifikator = 1 Then
                    Dim rat As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    Dim strdnKon As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then strdnKon = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strdnKon = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strdnKon = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then strdnKon = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strdnKon = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strdnKon = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strdnKon = "DN 150"

                    ' Same XData layout as the first branch. Any change to the entries or the DN
                    ' mapping has to be made in both branches.
                    Dim duzina As Double = 4.4 * decRazlika * kf + 2.3 * sirinaDN
                    Dim duzina3 As Double = 2.4 * decRazlika * kf + 0.4 * sirinaDN
                    Dim acTypValAr(15) As TypedValue
                    acTypValAr.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    acTypValAr.SetValue(New TypedValue(1000, duzina.ToString & ";" & duzina3.ToString), 1)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 2)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 3)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 4)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 5)
                    acTypValAr.SetValue(New TypedValue(1000, "0;0"), 6)
                    acTypValAr.SetValue(New TypedValue(1000, strdnKon), 7)
                    acTypValAr.SetValue(New TypedValue(1000, Tip_kan), 8)
                    acTypValAr.SetValue(New TypedValue(1000, Mat_kan), 9)
                    acTypValAr.SetValue(New TypedValue(1000, Pro_kan), 10)
                    acTypValAr.SetValue(New TypedValue(1000, "L90"), 11)
                    acTypValAr.SetValue(New TypedValue(1000, "ISSOrc1_"), 12)
                    acTypValAr.SetValue(New TypedValue(1000, "0"), 13)
                    acTypValAr.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    acTypValAr.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim resBuf As New ResultBuffer(acTypValAr)
                    br.XData = resBuf
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)

                    rat.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' A declined drag leaves nothing in the drawing, because the transaction ends
                    ' uncommitted.
                    br.Dispose()
                End If
            End If
        End Using
    End Sub
#End Region

End Module
