' Inserts a block reference into the active drawing's model space. Before that, it builds the
' block definition from a circle and line work when no block of the derived name exists yet.
' Revizija derives that name from imeLejera and the part of strdn after its third character. It
' sizes the geometry from decRad, kf and sirinaDN, then hands a rotated reference to the
' insertBlock jig through Editor.Drag. Only when identifikator equals 1 after the drag does it
' register the ISSObjekt application, attach sixteen XData entries and commit; otherwise the
' transaction ends uncommitted and nothing is kept, not even a new definition.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Partial Public Module Module1
    ''' <summary>
    ''' Called with strdn shaped like "DN 110"; decRad sizes the geometry and dbRot sets the
    ''' reference's rotation, while the module-level kf, sirinaDN, Mat_kan, Tip_kan and Pro_kan are
    ''' only read here, and identifikator is both reset and read here.
    ''' </summary>
    Public Sub Revizija(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = Doc.Database
        'Get a point at which to create the new entity
        Dim tocka As New Point3d(0, 0, 0)
        ' Keeps everything from the fourth character on, so "DN 110" (length 6) gives Mid(strdn,
        ' 4, 3) = "110"; with imeLejera "X" the block name becomes MELREMEXOrev_REALX_110, so each
        ' DN and imeLejera pair gets its own definition.
        Dim strRevizija As String = Mid(strdn, 4, Len(strdn) - 3)
        'Start the transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            ' Geometry is built only when the name is missing; an existing definition is reused as
            ' it stands, so edits to the drawing code below reach only names not yet defined in
            ' the drawing.
            If acBlkTbl.Has("MELREMEXOrev_REAL" & imeLejera & "_" & strRevizija) = False Then
                ' The table was opened for read and must be upgraded to write before the Add at
                ' the end of this branch.
                acBlkTbl.UpgradeOpen()

                ' Define the new block
                Dim acBlkTblRec As New BlockTableRecord
                acBlkTblRec.Name = "MELREMEXOrev_REAL" & imeLejera & "_" & strRevizija

                Dim acKrug As Circle = New Circle
                acKrug.SetDatabaseDefaults(db)
                ' The definition's base point is tocka, (0,0,0), so the circle sits on the
                ' insertion point and the reference's rotation turns everything about it.
                acKrug.Center = tocka
                ' Every size below scales with sirinaDN or with decRad * kf; with sirinaDN = 1 the
                ' radius is 2.3, and the circle points tk25 to tk28 later use the same 2.3 *
                ' sirinaDN distance so the four leader lines end on this circle.
                acKrug.Radius = 2.3 * sirinaDN
                acKrug.ColorIndex = 50
                acBlkTblRec.AppendEntity(acKrug)

                Dim tk2, tk3, tk4, tk5, tk6, tk7, tk8, tk9, tk10, tk11, tk12, tk13, tk15, tk16, tk17, tk18, tk19, tk20, tk21, tk22, tk23, tk24, tk25, tk26, tk27, tk28 As Point3d
                Dim acLin As Line

                ' PolarPoint is called as base point, angle value, distance, and the angle values
                ' used here are π multiples (3.14159265 is π, 4.71238898 is 3π/2, 1.57079633 is
                ' π/2). With sirinaDN = 1, decRad = 10 and kf = 1 the first step goes 4.4*10 + 2.3
                ' + 0.4*10 = 50.3 along π, then 1.6 along 3π/2, and tk3 lies 3.2 from tk2 along
                ' π/2.
                tk2 = PolarPoint(PolarPoint(tocka, 3.14159265, 4.4 * decRad * kf + 2.3 * sirinaDN + 0.4 * decRad), 4.71238898, 1.6 * sirinaDN)
                tk3 = PolarPoint(tk2, 1.57079633, 3.2 * sirinaDN)

                acLin = New Line(tk2, tk3)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)
                ' tk4 (from tk2) and tk8 (from tk3) start the two mirrored halves of the left
                ' outline; each continues with a 2 * decRad * kf run, a 0.3 * sirinaDN step and a
                ' 0.4 * decRad * kf run, the step going along 3π/2 on the tk4 side and π/2 on the
                ' tk8 side.
                tk4 = PolarPoint(tk2, 5.49778714, 0.5657 * sirinaDN)
                acLin = New Line(tk2, tk4)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk5 = PolarPoint(tk4, 0, 2 * decRad * kf)
                acLin = New Line(tk4, tk5)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk6 = PolarPoint(tk5, 4.71238898, 0.3 * sirinaDN)
                acLin = New Line(tk5, tk6)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk7 = PolarPoint(tk6, 0, 0.4 * decRad * kf)
                acLin = New Line(tk6, tk7)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk8 = PolarPoint(tk3, 0.78539816, 0.5657 * sirinaDN)
                acLin = New Line(tk3, tk8)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk9 = PolarPoint(tk8, 0, 2 * decRad * kf)
                acLin = New Line(tk8, tk9)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk10 = PolarPoint(tk9, 1.57079633, 0.3 * sirinaDN)
                acLin = New Line(tk9, tk10)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk11 = PolarPoint(tk10, 0, 0.4 * decRad * kf)
                acLin = New Line(tk10, tk11)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' These three lines join the two mirrored halves at tk6–tk10, tk4–tk8 and
                ' tk7–tk11, closing the left outline.
                acLin = New Line(tk6, tk10)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)
                'Drugo 2'
                acLin = New Line(tk4, tk8)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(tk7, tk11)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)
                'strelice ispred 2'
                tk12 = PolarPoint(tk11, 4.71238898, 0.7 * sirinaDN)
                tk13 = PolarPoint(tk7, 1.57079633, 0.7 * sirinaDN)

                'Drugi zvonasti oblik
                tk15 = PolarPoint(PolarPoint(tocka, 0, 4.4 * decRad * kf + 2.3 * sirinaDN + 0.4 * decRad), 4.71238898, 2.3 * sirinaDN)
                tk16 = PolarPoint(tk15, 1.57079633, 4.6 * sirinaDN)

                acLin = New Line(tk15, tk16)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)
                tk17 = PolarPoint(tk15, 3.14159265, 0.4 * decRad * kf)
                acLin = New Line(tk15, tk17)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk18 = PolarPoint(tk17, 1.57079633, 0.3 * sirinaDN)
                acLin = New Line(tk17, tk18)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk19 = PolarPoint(tk18, 3.14159265, 2 * decRad * kf)
                acLin = New Line(tk18, tk19)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk20 = PolarPoint(tk19, 2.35619449, 0.5657 * sirinaDN)
                acLin = New Line(tk19, tk20)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk21 = PolarPoint(tk16, 3.14159265, 0.4 * decRad * kf)
                acLin = New Line(tk16, tk21)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk22 = PolarPoint(tk21, 4.71238898, 0.3 * sirinaDN)
                ' This segment joins tk21 back to tk17; tk22 is derived from tk21 only to start
                ' the run drawn next.
                acLin = New Line(tk21, tk17)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                tk23 = PolarPoint(tk22, 3.14159265, 2 * decRad * kf)
                acLin = New Line(tk22, tk23)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)
                'Drugo 1'
                tk24 = PolarPoint(tk23, 3.92699082, 0.5657 * sirinaDN)
                acLin = New Line(tk23, tk24)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' tk19–tk23 and tk20–tk24 close the right outline, as the closing lines did on the
                ' left.
                acLin = New Line(tk19, tk23)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(tk20, tk24)
                acLin.SetDatabaseDefaults(db)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' Four points on the circle itself, each 2.3 * sirinaDN from tocka; the leader
                ' lines pair tk27 with tk12, tk28 with tk13, tk25 with tk24 and tk26 with tk20.
                tk25 = PolarPoint(tocka, 0.767944871, 2.3 * sirinaDN)
                tk26 = PolarPoint(tocka, 5.51524044, 2.3 * sirinaDN)
                tk27 = PolarPoint(tocka, 2.37364778, 2.3 * sirinaDN)
                tk28 = PolarPoint(tocka, 3.90953752, 2.3 * sirinaDN)

                'add the block line
                acLin = New Line(tk12, tk27)
                acLin.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(tk13, tk28)
                acLin.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(tk25, tk24)
                acLin.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(tk26, tk20)
                acLin.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(acLin)
                ' With Explodable False the inserted reference cannot be exploded into its lines.
                acBlkTblRec.Explodable = False
                ' Both Add and AddNewlyCreatedDBObject happen before acBlkTbl(name) below is asked
                ' for the new record's ObjectId.
                acBlkTbl.Add(acBlkTblRec)
                tr.AddNewlyCreatedDBObject(acBlkTblRec, True)
                'Insert the visible block
                Dim acBlkId As ObjectId = acBlkTbl(acBlkTblRec.Name)
                Dim acBlkRef As New BlockReference(tocka, acBlkId)
                ' identifikator is reset before Drag and read after it; only the value 1 leads to
                ' saving, so the reset keeps a 1 left by an earlier insertion from counting as
                ' acceptance.
                identifikator = 0
                ' Rotation is set before the jig runs, so the reference is dragged already turned
                ' by dbRot (radians, as BlockReference.Rotation expects).
                acBlkRef.Rotation = dbRot
                Dim insertB As insertBlock = New insertBlock(acBlkRef)
                Doc.Editor.Drag(insertB)
                ' Any value other than 1 falls to the Else, which disposes the unused reference;
                ' the transaction then ends uncommitted at End Using, which also drops the
                ' definition created above.
                If identifikator = 1 Then
                    ' Register the application instance name with the current database
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    ' XData under the ISSObjekt name can be attached only once that name exists in
                    ' the RegAppTable, so it is registered on first use and left alone afterwards.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord = New _
                          RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' The DN label written to XData is renamed for two Mat_kan values: SML maps DN
                    ' 75, 110 and 160 to DN 80, 100 and 150, and As maps DN 50, 75, 110 and 160 to
                    ' DN 56, 70, 100 and 150; any other strdn or Mat_kan passes through unchanged,
                    ' and the block name keeps the original number.
                    Dim strNazivDN As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        strNazivDN = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        strNazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        strNazivDN = "DN 150"
                    End If
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strNazivDN = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        strNazivDN = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        strNazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        strNazivDN = "DN 150"
                    End If
                    Dim inset1, inset2 As Double
                    ' With sirinaDN = 1, decRad = 10 and kf = 1 these give inset1 = 44 + 2.3 + 0.4
                    ' = 46.7 and inset2 = 24 + 0.4 = 24.4; the last term of inset1 is 0.4 *
                    ' sirinaDN, whereas the outline offset at tk2 uses 0.4 * decRad.
                    inset1 = 4.4 * decRad * kf + 2.3 * sirinaDN + 0.4 * sirinaDN
                    inset2 = 2.4 * decRad * kf + 0.4 * sirinaDN
                    ' Sixteen entries, indices 0 to 15: index 0 is the 1001 application name and
                    ' every other entry is a 1000 string. The inset pair sits at 1 and 4, "0;0" at
                    ' 2, 3, 5 and 6, the DN label at 7, Tip_kan, Mat_kan and Pro_kan at 8 to 10,
                    ' and fixed strings at 11 to 15.
                    Dim MELREMEXParam(15) As TypedValue
                    MELREMEXParam.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    ' Double.ToString follows the current culture, so under a comma-decimal
                    ' culture this reads "46,7;24,4"; the semicolon keeps the two numbers
                    ' separable either way.
                    MELREMEXParam.SetValue(New TypedValue(1000, inset1.ToString + ";" + inset2.ToString), 1)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 2)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 3)
                    MELREMEXParam.SetValue(New TypedValue(1000, inset1.ToString + ";" + inset2.ToString), 4)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 5)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 6)
                    MELREMEXParam.SetValue(New TypedValue(1000, strNazivDN), 7)
                    MELREMEXParam.SetValue(New TypedValue(1000, Tip_kan), 8)
                    MELREMEXParam.SetValue(New TypedValue(1000, Mat_kan), 9)
                    MELREMEXParam.SetValue(New TypedValue(1000, Pro_kan), 10)
                    MELREMEXParam.SetValue(New TypedValue(1000, "R"), 11)
                    MELREMEXParam.SetValue(New TypedValue(1000, "ISSOrev_"), 12)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0"), 13)
                    MELREMEXParam.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    MELREMEXParam.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(MELREMEXParam)
                    acBlkRef.XData = rb
                    ' Keeps the X and Y the reference holds after the drag and forces Z to 0,
                    ' placing it on the XY plane.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0.0)

                    'Add the visible block
                    Dim acSpaceT As BlockTableRecord
                    ' Model space is opened for write only here, after acceptance, so a cancelled
                    ' drag never touches it.
                    acSpaceT = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only the branch that creates the definition sets model space's Origin to
                    ' tocka; the reuse branch leaves it as it is.
                    acSpaceT.Origin = tocka
                    acSpaceT.AppendEntity(acBlkRef)
                    tr.AddNewlyCreatedDBObject(acBlkRef, True)
                    acRegAppTbl.Dispose()
                    ' Commit saves the new definition, the regapp and the reference together.
                    tr.Commit()
                    tr.Dispose()
                Else
                    acBlkRef.Dispose()
                End If
            Else
                'Insert the visible block
                Dim strImeBlok As String = "MELREMEXOrev_REAL" & imeLejera & "_" & strRevizija
                Dim acBlkId As ObjectId = acBlkTbl(strImeBlok)

                ' From here on the steps match the creation branch: reset identifikator, rotate,
                ' drag, and on 1 register ISSObjekt, write the same sixteen XData entries and
                ' commit; the two copies have to change together.
                Dim acBlkRef As New BlockReference(tocka, acBlkId)
                identifikator = 0

                acBlkRef.Rotation = dbRot
                Dim insertB As insertBlock = New insertBlock(acBlkRef)
                Doc.Editor.Drag(insertB)
                If identifikator = 1 Then
                    ' Register the application instance name with the current database
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord = New _
                          RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim strNazivDN As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        strNazivDN = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        strNazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        strNazivDN = "DN 150"
                    End If
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strNazivDN = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        strNazivDN = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        strNazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        strNazivDN = "DN 150"
                    End If
                    Dim inset1, inset2 As Double
                    inset1 = 4.4 * decRad * kf + 2.3 * sirinaDN + 0.4 * sirinaDN
                    inset2 = 2.4 * decRad * kf + 0.4 * sirinaDN
                    Dim MELREMEXParam(15) As TypedValue
                    MELREMEXParam.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    MELREMEXParam.SetValue(New TypedValue(1000, inset1.ToString + ";" + inset2.ToString), 1)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 2)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 3)
                    MELREMEXParam.SetValue(New TypedValue(1000, inset1.ToString + ";" + inset2.ToString), 4)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 5)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0;0"), 6)
                    MELREMEXParam.SetValue(New TypedValue(1000, strNazivDN), 7)
                    MELREMEXParam.SetValue(New TypedValue(1000, Tip_kan), 8)
                    MELREMEXParam.SetValue(New TypedValue(1000, Mat_kan), 9)
                    MELREMEXParam.SetValue(New TypedValue(1000, Pro_kan), 10)
                    MELREMEXParam.SetValue(New TypedValue(1000, "R"), 11)
                    MELREMEXParam.SetValue(New TypedValue(1000, "ISSOrev_"), 12)
                    MELREMEXParam.SetValue(New TypedValue(1000, "0"), 13)
                    MELREMEXParam.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    MELREMEXParam.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(MELREMEXParam)
                    acBlkRef.XData = rb
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0.0)

                    'Add the visible block
                    Dim acSpaceT As BlockTableRecord
                    acSpaceT = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acSpaceT.AppendEntity(acBlkRef)
                    tr.AddNewlyCreatedDBObject(acBlkRef, True)
                    acRegAppTbl.Dispose()
                    ' Here only the regapp and the reference are new; the definition already
                    ' existed.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' The reference was never added to the database, and nothing in this
                    ' transaction is committed.
                    acBlkRef.Dispose()
                End If

            End If

        End Using
    End Sub

End Module
