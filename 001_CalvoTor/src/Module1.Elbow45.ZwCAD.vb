' Defines a non-explodable block of line geometry on first use and then lets the user drag a
' reference to it into position. The block name combines imeLejera with the size text after the
' first three characters of strdn, so each combination of those two values is built only once and
' later calls reuse it. Both branches share the same sequence: reset the module-level
' identifikator, drag through insertBlock, and only if identifikator then equals 1 register the
' application name, attach extended data and append the reference to model space. The extended
' data comes from ISSdllv17.racunanje_elbow45_S together with the module-level sirinaDN, kf,
' Mat_kan, Tip_kan, Pro_kan and strLejer.
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices.Application


Partial Public Module Module1

    ''' <summary>
    ''' strdn is expected to be like "DN 110". decRad is combined with the module factor kf for the
    ''' lengths that depend on it, and dbRot is the reference's starting rotation before the drag.
    ''' </summary>
    Sub Elbow45(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, imeLejera As String)
        Dim docCurrent As ZwSoft.ZwCAD.ApplicationServices.Document = DocumentManager.MdiActiveDocument
        Dim dbCurrent As Database = docCurrent.Database
        Dim pnt0 As Point3d = New Point3d(0, 0, 0)
        ' Drops the first three characters, so "DN 110" gives "110". If strdn is shorter than
        ' three characters, the length argument is negative and Mid throws before any transaction
        ' starts.
        Dim dn As String = Mid(strdn, 4, Len(strdn) - 3)

        ' Everything below runs in one transaction. If the drag is not confirmed, the Using block
        ' ends it without Commit, so a block definition created in this call is discarded along
        ' with the reference.
        Using tr As Transaction = dbCurrent.TransactionManager.StartTransaction()
            Dim btr As BlockTable
            btr = tr.GetObject(dbCurrent.BlockTableId, OpenMode.ForRead)
            ' Name lookup decides the branch. With imeLejera "A" and strdn "DN 110" the name is
            ' "ISSOe45_REALA_110", and only a missing name leads to building the geometry.
            If Not btr.Has("ISSOe45_REAL" & imeLejera & "_" & dn) Then
                btr.UpgradeOpen()
                Dim recBlock As BlockTableRecord
                recBlock = New BlockTableRecord
                recBlock.Name = "ISSOe45_REAL" & imeLejera & "_" & dn
                btr.UpgradeOpen()
                ' Set before the record is added so that references to this block cannot be
                ' exploded into loose lines.
                recBlock.Explodable = False
                btr.Add(recBlock)
                ' The record must be registered with the transaction before entities are appended
                ' to it, so that the entities belong to the new definition.
                tr.AddNewlyCreatedDBObject(recBlock, True)

                Dim pnt1 As Point3d
                Dim pnt2 As Point3d
                Dim pnt3 As Point3d
                Dim pnt4 As Point3d
                Dim pnt5 As Point3d
                Dim pnt6 As Point3d
                Dim pnt7 As Point3d
                Dim pnt8 As Point3d
                Dim pnt9 As Point3d
                Dim pnt10 As Point3d
                Dim pnt11 As Point3d
                Dim pnt12 As Point3d
                Dim pnt13 As Point3d
                Dim pnt14 As Point3d
                Dim pnt15 As Point3d
                Dim pnt16 As Point3d


                ' Each point is taken from an earlier point with an angle argument that is a
                ' multiple of π/4 (1.5708 ≈ π/2, 3.1416 ≈ π, 4.7124 ≈ 3π/2). Lengths are scaled by
                ' sirinaDN or by decRad*kf; with sirinaDN = 10, the distance here is 16.
                pnt1 = PolarPoint(pnt0, 1.57079633, 1.6 * sirinaDN)          'tocka 1
                pnt2 = PolarPoint(pnt0, 4.71238898, 1.6 * sirinaDN)

                ' pnt3 and pnt4 use the same length, 0.6627*sirinaDN, with opposite angle
                ' arguments (0 and π) from the two points above.
                pnt3 = PolarPoint(pnt1, 0, 0.6627 * sirinaDN)           'tocka 2
                pnt4 = PolarPoint(pnt2, 3.141592653, 0.6627 * sirinaDN)

                ' First outline of the drawing. Lines built from pnt4 to pnt5 and from pnt3 to
                ' pnt6 keep the layer-default colour, while the detail lines that follow are given
                ' colour index 50.
                pnt5 = PolarPoint(pnt4, 3.14159265, 2 * decRad * kf)  '----------slika 3

                Dim pLjb As Line
                pLjb = New Line(pnt4, pnt5)
                pLjb.SetDatabaseDefaults(dbCurrent)
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                ' pnt6 lies 3.2*sirinaDN from pnt5, which is twice the 1.6*sirinaDN used for pnt1
                ' and pnt2.
                pnt6 = PolarPoint(pnt5, 1.57079633, 3.2 * sirinaDN)          'tocka 4


                pLjb = New Line(pnt3, pnt6)
                pLjb.SetDatabaseDefaults(dbCurrent)
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                ' pnt7 and pnt12 are offset 0.7*sirinaDN on either side of the pnt5–pnt6 segment.
                ' They then step back by 0.4*decRad*kf and inward by 0.3*sirinaDN to outline the
                ' end detail.
                pnt7 = PolarPoint(pnt5, 4.71238898, 0.7 * sirinaDN)          'tocka 5 tocka 6

                pnt8 = PolarPoint(pnt7, 3.14159265, 0.4 * decRad * kf)

                pnt9 = PolarPoint(pnt8, 1.57079633, 0.3 * sirinaDN)          'tocka 7
                pnt10 = PolarPoint(pnt9, 3.14159265, 2 * decRad * kf)

                ' The angle arguments 2.356 (3π/4) here and 3.927 (5π/4) for pnt16 mirror each
                ' other, so pnt11 and pnt16 close the outline with slanted segments of equal
                ' length.
                pnt11 = PolarPoint(pnt10, 2.35619449, 0.5657 * sirinaDN)          'tocka 8

                pnt12 = PolarPoint(pnt6, 1.57079633, 0.7 * sirinaDN)          'tocka 11
                pnt13 = PolarPoint(pnt12, 3.14159265, 0.4 * decRad * kf)
                pnt14 = PolarPoint(pnt13, 4.71238898, 0.3 * sirinaDN)          'tocka 12

                pnt15 = PolarPoint(pnt14, 3.14159265, 2 * decRad * kf)
                pnt16 = PolarPoint(pnt15, 3.92699082, 0.5657 * sirinaDN)          'tocka 18

                pLjb = New Line(pnt7, pnt12)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt7, pnt8)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt12, pnt13)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                ' ColorIndex is set after the line is added to the transaction, which still
                ' applies because the line remains open for write until commit.
                pLjb = New Line(pnt13, pnt8)
                pLjb.SetDatabaseDefaults(dbCurrent)
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)
                pLjb.ColorIndex = 50

                pLjb = New Line(pnt9, pnt10)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt14, pnt15)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt10, pnt15)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt15, pnt16)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt10, pnt11)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt11, pnt16)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                ' Second outline. pnt5 through pnt15 are reused and overwritten with points whose
                ' angle arguments are 7π/4 (5.4978) and π/4 (0.7854), which places this copy of
                ' the pattern on a 45° slant from pnt4.
                pnt5 = PolarPoint(pnt4, 5.49778714, 2 * decRad * kf)  '----------slika 3

                pLjb = New Line(pnt4, pnt5)
                pLjb.SetDatabaseDefaults(dbCurrent)
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                ' pnt3 and pnt4 are kept from the first outline, so both outlines start from the
                ' same pair of points.
                pnt6 = PolarPoint(pnt5, 0.78539816, 3.2 * sirinaDN)          'tocka 4


                pLjb = New Line(pnt3, pnt6)
                pLjb.SetDatabaseDefaults(dbCurrent)
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                ' Detail points for the slanted outline use 0.5657*sirinaDN as the offset across
                ' the segment where the first outline used 0.7*sirinaDN.
                pnt8 = PolarPoint(pnt5, 4.71238898, 0.5657 * sirinaDN)
                pnt9 = PolarPoint(pnt8, 5.49778714, 2 * decRad * kf)


                pnt10 = PolarPoint(pnt9, 3.92699082, 0.3 * sirinaDN)          'tocka 7
                pnt11 = PolarPoint(pnt10, 5.49778714, 0.4 * decRad * kf)

                ' pnt12 is offset from pnt6 with angle argument 0, while pnt8 is offset from pnt5
                ' with 3π/2. The line from pnt8 to pnt12 joins the two ends of this offset.
                pnt12 = PolarPoint(pnt6, 0, 0.5657 * sirinaDN)          'tocka 11
                pnt13 = PolarPoint(pnt12, 5.49778714, 2 * decRad * kf)
                pnt14 = PolarPoint(pnt13, 0.78539816, 0.3 * sirinaDN)          'tocka 12
                pnt15 = PolarPoint(pnt14, 5.49778714, 0.4 * decRad * kf)

                ' Every line from here to the end of the definition is given colour index 50,
                ' including the pnt5–pnt6 segment, which had no counterpart line in the first
                ' outline.
                pLjb = New Line(pnt5, pnt6)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt5, pnt8)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt6, pnt12)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt8, pnt12)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt8, pnt9)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt12, pnt13)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt10, pnt14)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt10, pnt11)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt14, pnt15)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)

                pLjb = New Line(pnt11, pnt15)
                pLjb.SetDatabaseDefaults(dbCurrent)
                pLjb.ColorIndex = 50
                recBlock.AppendEntity(pLjb)
                tr.AddNewlyCreatedDBObject(pLjb, True)


                ' The ObjectId is looked up by name through the block table after the record has
                ' been added, and the reference is built from that id.
                Dim Vstaviblok As ObjectId = btr.Item(recBlock.Name)
                Dim ed As Editor = docCurrent.Editor
                Dim BR As BlockReference

                BR = New BlockReference(pnt0, Vstaviblok)
                ' Reset before every drag so that a 1 left from an earlier call cannot count as
                ' confirmation. The code expects the insertBlock drag to set it to 1 on
                ' acceptance.
                identifikator = 0
                BR.Rotation = dbRot
                ' The jig receives the same BlockReference object, so the position and rotation
                ' chosen during the drag are the values read further down.
                Dim ppo As New insertBlock(BR)
                ed.Drag(ppo)

                ' Any value other than 1 after the drag counts as cancelled and goes to the
                ' Dispose branch.
                If identifikator = 1 Then
                    ' The application name is registered before XData is assigned, because
                    ' extended data whose 1001 group names an unregistered application is rejected
                    ' by the database.
                    Dim rat As RegAppTable = tr.GetObject(dbCurrent.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As RegAppTableRecord = New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    ' The stored size can differ from strdn for two materials. For example, "DN
                    ' 110" with Mat_kan "SML" or "As" becomes "DN 100", and "DN 50" with "As"
                    ' becomes "DN 56". Every other combination keeps strdn unchanged.
                    Dim strd As String
                    strd = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then strd = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strd = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strd = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then strd = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strd = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strd = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strd = "DN 150"

                    Dim strR As String
                    ' Returns one "/"-separated string. Its first part becomes the 1001
                    ' application-name group, and the next six parts become string groups.
                    strR = ISSdllv17.racunanje_elbow45_S(CDbl(decRad), kf, sirinaDN)
                    ' Aligns the decimal separator in strR with how kf prints. If kf is 1.5 and
                    ' prints as "1,5", the second character is ",", so every "." in strR becomes
                    ' ",". When kf has two or more integer digits, as in 10.5, the second
                    ' character is a digit and strR is left unchanged.
                    If Mid(kf.ToString, 2, 1) = "." Then
                        strR = strR.Replace(",", ".")
                    End If
                    If Mid(kf.ToString, 2, 1) = "," Then
                        strR = strR.Replace(".", ",")
                    End If

                    ' Indices 0 to 6 are read below, so strR must split into at least seven parts,
                    ' or an IndexOutOfRangeException is thrown before the reference is added.
                    Dim strArray() As String = strR.Split("/")

                    ' Sixteen groups: index 0 is type 1001 and every other index is a 1000 string.
                    ' Index 7 holds the adjusted size, 8 to 10 hold the module-level type,
                    ' material and profile values, and 11 to 15 hold fixed tags.
                    Dim typValues(0 To 15) As TypedValue
                    With typValues
                        .SetValue(New TypedValue(1001, strArray(0)), 0)
                        .SetValue(New TypedValue(1000, strArray(1)), 1)
                        .SetValue(New TypedValue(1000, strArray(2)), 2)
                        .SetValue(New TypedValue(1000, strArray(3)), 3)
                        .SetValue(New TypedValue(1000, strArray(4)), 4)
                        .SetValue(New TypedValue(1000, strArray(5)), 5)
                        .SetValue(New TypedValue(1000, strArray(6)), 6)
                        .SetValue(New TypedValue(1000, strd), 7)
                        .SetValue(New TypedValue(1000, Tip_kan), 8)
                        .SetValue(New TypedValue(1000, Mat_kan), 9)
                        .SetValue(New TypedValue(1000, Pro_kan), 10)
                        .SetValue(New TypedValue(1000, "L45"), 11)
                        .SetValue(New TypedValue(1000, "ISSOe45_"), 12)
                        .SetValue(New TypedValue(1000, "0"), 13)
                        .SetValue(New TypedValue(1000, "IssObjekt"), 14)
                        .SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    End With

                    'Assign to resultbuffer
                    Dim resBuff As New ResultBuffer(typValues)

                    ' XData is attached while the reference is still outside the database. It is
                    ' stored when the reference is appended below.
                    BR.XData = resBuff

                    ' The Z coordinate is forced to 0 while the X and Y picked during the drag are
                    ' kept.
                    BR.Position = New Point3d(BR.Position.X, BR.Position.Y, 0)
                    ' SetDatabaseDefaults runs before Layer is assigned, so strLejer overrides the
                    ' default layer but the other defaults stay.
                    BR.SetDatabaseDefaults(dbCurrent)
                    BR.Layer = strLejer

                    Dim curSpace As BlockTableRecord
                    ' Model space is opened for write only after confirmation, so a cancelled drag
                    ' never modifies it.
                    curSpace = tr.GetObject(btr.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Sets the model-space origin to (0,0,0) before the reference is appended. The
                    ' branch that reuses an existing definition does not make this assignment.
                    curSpace.Origin = pnt0
                    curSpace.AppendEntity(BR)
                    tr.AddNewlyCreatedDBObject(BR, True)

                    rat.Dispose()
                    ' Commit saves the new block definition, the registered application record and
                    ' the placed reference together. Exit Sub then leaves before the Else branch,
                    ' and the Using block still runs on the way out.
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                Else
                    ' The reference was never added to the database, so it is disposed here.
                    ' Because there is no Commit, the block definition created earlier in this
                    ' call is rolled back as well.
                    BR.Dispose()
                End If

            Else

                ' The definition already exists, so only its id is fetched and no geometry is
                ' rebuilt.
                Dim Vstaviblok As ObjectId = btr.Item("ISSOe45_REAL" & imeLejera & "_" & dn)
                Dim BR As BlockReference

                BR = New BlockReference(pnt0, Vstaviblok)
                ' Same confirmation protocol as the first branch: identifikator is reset before
                ' the drag and tested for 1 after it.
                identifikator = 0
                BR.Rotation = dbRot
                Dim ppo As New insertBlock(BR)
                docCurrent.Editor.Drag(ppo)


                If identifikator = 1 Then
                    Dim rat As RegAppTable = tr.GetObject(dbCurrent.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As RegAppTableRecord = New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    ' The size mapping, the calculation call, the separator alignment and the
                    ' sixteen-group XData layout repeat the first branch exactly. Any change to
                    ' one branch must also be made in the other, or references will carry
                    ' different data depending on whether the block already existed.
                    Dim strd As String
                    strd = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then strd = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then strd = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then strd = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then strd = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then strd = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then strd = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then strd = "DN 150"

                    Dim strR As String
                    strR = ISSdllv17.racunanje_elbow45_S(CDbl(decRad), kf, sirinaDN)
                    If Mid(kf.ToString, 2, 1) = "." Then
                        strR = strR.Replace(",", ".")
                    End If
                    If Mid(kf.ToString, 2, 1) = "," Then
                        strR = strR.Replace(".", ",")
                    End If

                    Dim strArray() As String = strR.Split("/")

                    Dim typValues(0 To 15) As TypedValue
                    With typValues
                        .SetValue(New TypedValue(1001, strArray(0)), 0)
                        .SetValue(New TypedValue(1000, strArray(1)), 1)
                        .SetValue(New TypedValue(1000, strArray(2)), 2)
                        .SetValue(New TypedValue(1000, strArray(3)), 3)
                        .SetValue(New TypedValue(1000, strArray(4)), 4)
                        .SetValue(New TypedValue(1000, strArray(5)), 5)
                        .SetValue(New TypedValue(1000, strArray(6)), 6)
                        .SetValue(New TypedValue(1000, strd), 7)
                        .SetValue(New TypedValue(1000, Tip_kan), 8)
                        .SetValue(New TypedValue(1000, Mat_kan), 9)
                        .SetValue(New TypedValue(1000, Pro_kan), 10)
                        .SetValue(New TypedValue(1000, "L45"), 11)
                        .SetValue(New TypedValue(1000, "ISSOe45_"), 12)
                        .SetValue(New TypedValue(1000, "0"), 13)
                        .SetValue(New TypedValue(1000, "IssObjekt"), 14)
                        .SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    End With

                    'Assign to resultbuffer
                    Dim resBuff As New ResultBuffer(typValues)

                    BR.XData = resBuff

                    BR.Position = New Point3d(BR.Position.X, BR.Position.Y, 0)
                    BR.SetDatabaseDefaults(dbCurrent)
                    BR.Layer = strLejer
                    Dim curSpace As BlockTableRecord
                    curSpace = tr.GetObject(btr.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' The reference is appended to model space and registered with the transaction
                    ' before commit. Unlike the first branch, this one leaves the model-space
                    ' origin unchanged.
                    curSpace.AppendEntity(BR)
                    tr.AddNewlyCreatedDBObject(BR, True)

                    rat.Dispose()
                    ' Only the application record, when it had to be added, and the new reference
                    ' are committed here, because the block definition already existed.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' When the drag is cancelled, the unused reference is disposed and the
                    ' transaction ends without Commit, so nothing in the drawing changes.
                    BR.Dispose()
                End If
            End If
        End Using
    End Sub
End Module
