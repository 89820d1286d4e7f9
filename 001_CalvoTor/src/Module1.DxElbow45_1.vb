' Builds a named AutoCAD block out of Line entities, or reuses one that already exists, and lets
' the user place a reference to it with a drag jig. The whole method works inside one transaction.
' All geometry is stepped out from the origin with PolarPoint calls. The step lengths come from
' the decRad argument and the module-level sirinaDN, kf, udaljenost1 and udaljenost2, so those
' must be set before the call. After editor.Drag returns, the module-level identifikator decides
' what happens: 1 commits and then triggers Elbow45fordxelbow45_1, while any other value lets the
' Using block end without a commit.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Module Module1


    ''' <summary>
    ''' strdn supplies the block-name suffix, decRad scales the leg lengths, dbRot becomes the
    ''' reference rotation in radians and imeLejera is embedded in the block name. strTocka is only
    ''' forwarded to the follow-up call.
    ''' </summary>
    Public Sub DxElbow45_1(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        ' The block is defined in, and inserted into, whichever drawing is active at the moment of
        ' the call.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database


        Dim pt1 As Autodesk.AutoCAD.Geometry.Point3d = New Point3d(0, 0, 0)
        ' Drops the first three characters of strdn: for "ABC200", Mid starts at position 4 with
        ' length 3 and yields "200". A three-character strdn gives an empty suffix, and a shorter
        ' one gives Mid a negative length, which raises an ArgumentException.
        Dim strDnT As String = Mid(strdn, 4, Len(strdn) - 3)


        ' Every database change made here belongs to this transaction. Leaving the Using block
        ' without Commit disposes the transaction and so aborts those changes, which is how a
        ' cancelled placement discards a freshly built block.
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction


            Dim blockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)


            ' The name depends only on imeLejera and the trimmed strdn, not on decRad, kf or
            ' sirinaDN. Once a definition exists it is reused as is, keeping the geometry computed
            ' when it was first built.
            If blockTable.Has("ISSOdxe451_REAL" & imeLejera & "_" & strDnT) = False Then


                ' Write access is taken only on the branch that calls Add at its end.
                blockTable.UpgradeOpen()


                Dim userBlock = New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord


                userBlock.Name = "ISSOdxe451_REAL" & imeLejera & "_" & strDnT


                Dim pt2 As Autodesk.AutoCAD.Geometry.Point3d
                Dim pt3 As Autodesk.AutoCAD.Geometry.Point3d
                Dim pt4 As Autodesk.AutoCAD.Geometry.Point3d
                Dim pt4_1 As Autodesk.AutoCAD.Geometry.Point3d
                Dim pt5 As Autodesk.AutoCAD.Geometry.Point3d
                Dim pt6 As Autodesk.AutoCAD.Geometry.Point3d
                Dim pt7 As Autodesk.AutoCAD.Geometry.Point3d


                ' Angles are radians, read counterclockwise from +X: 3.14159265 is π, 1.57079633
                ' is π/2, 4.71238898 is 3π/2, 0.78539816 is π/4, 2.35619449 is 3π/4, 3.92699082 is
                ' 5π/4 and 5.49778714 is 7π/4. pt2 and pt3 anchor the two groups of lines.
                pt2 = PolarPoint(pt1, 3.141592653, udaljenost1)
                pt3 = PolarPoint(pt1, 1.57079633, udaljenost2)

                ' pt4 and pt4_1 sit 1.6*sirinaDN on either side of pt2. With sirinaDN = 10 they
                ' are 32 apart, which is the 3.2*sirinaDN spacing used for every pair of parallel
                ' lines below.
                pt4 = PolarPoint(pt2, 1.57079633, 1.6 * sirinaDN)
                pt4_1 = PolarPoint(pt2, 4.71238898, 1.6 * sirinaDN)

                ' The two offsets run in opposite directions: pt5 moves left of pt4 while pt6
                ' moves right of pt4_1. Because of this, the top and bottom lines start at
                ' different x positions.
                pt5 = PolarPoint(pt4, 3.14159265, 0.6627 * sirinaDN)
                pt6 = PolarPoint(pt4_1, 0, 0.6627 * sirinaDN)
                ' decRad*2*kf sets each leg's length; with decRad = 50 and kf = 1, the line
                ' pt5–pt7 is 100 long.
                pt7 = PolarPoint(pt5, 3.14159265, decRad * 2 * kf)

                Dim currentLine As Line

                currentLine = New Line(pt5, pt7)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)

                Dim ptTacka8 As Point3d

                ' ptTacka8 lies 3.2*sirinaDN straight below pt7, at the same height as pt6, so
                ' pt6–ptTacka8 runs parallel to pt5–pt7.
                ptTacka8 = PolarPoint(pt7, 4.71238898, 3.2 * sirinaDN)

                currentLine = New Line(pt6, ptTacka8)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)

                Dim ptTacka9 As Point3d

                ' The end detail reaches 0.7*sirinaDN beyond each line (ptTacka9 below ptTacka8,
                ' ptTacka13 above pt7), so its first edge spans 4.6*sirinaDN, which is 46 for
                ' sirinaDN = 10.
                ptTacka9 = PolarPoint(ptTacka8, 4.71238898, 0.7 * sirinaDN)

                Dim ptTacka10 As Point3d
                ' The rectangle 9-10-14-13 is 0.4*decRad*kf wide, so its width scales with decRad
                ' rather than sirinaDN: 20 for decRad = 50 and kf = 1.
                ptTacka10 = PolarPoint(ptTacka9, 3.14159265, 0.4 * decRad * kf)

                Dim ptTacka11 As Point3d
                ' ptTacka11 and ptTacka15 step 0.3*sirinaDN inward from the rectangle's corners,
                ' so the next section spans 4.6 − 0.6 = 4.0 times sirinaDN.
                ptTacka11 = PolarPoint(ptTacka10, 1.57079633, 0.3 * sirinaDN)

                Dim ptTacka11_1 As Point3d
                ptTacka11_1 = PolarPoint(ptTacka11, 3.14159265, decRad * 2 * kf)

                Dim ptTacka12 As Point3d
                ' A step of 0.5657*sirinaDN at 135° moves about 0.4*sirinaDN across and
                ' 0.4*sirinaDN along. ptTacka12 and ptTacka16 (at 225°) therefore close in
                ' symmetrically, and ptTacka12–ptTacka16 is 4.0 − 0.8 = 3.2 times sirinaDN, the
                ' line spacing again.
                ptTacka12 = PolarPoint(ptTacka11_1, 2.35619449, 0.5657 * sirinaDN)

                Dim ptTacka13 As Point3d
                ptTacka13 = PolarPoint(pt7, 1.57079633, 0.7 * sirinaDN)


                Dim ptTacka14 As Point3d
                ptTacka14 = PolarPoint(ptTacka13, 3.14159265, 0.4 * decRad * kf)

                Dim ptTacka15 As Point3d
                ptTacka15 = PolarPoint(ptTacka14, 4.71238898, 0.3 * sirinaDN)

                Dim ptTacka15_1 As Point3d
                ptTacka15_1 = PolarPoint(ptTacka15, 3.14159265, decRad * 2 * kf)

                Dim ptTacka16 As Point3d
                ptTacka16 = PolarPoint(ptTacka15_1, 3.92699082, 0.5657 * sirinaDN)


                ' ColorIndex is set after SetDatabaseDefaults because that call resets colour to
                ' the database default. The two edge lines of each leg keep the defaults, and only
                ' the detail lines get colour 50.
                currentLine = New Line(ptTacka9, ptTacka13)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka9, ptTacka10)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka13, ptTacka14)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka14, ptTacka10)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka11, ptTacka11_1)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka15, ptTacka15_1)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                ' ptTacka11_1–ptTacka15_1 is the section's far edge, 2*decRad*kf beyond the
                ' rectangle; the two lines after it and ptTacka12–ptTacka16 form the chamfered
                ' end.
                currentLine = New Line(ptTacka11_1, ptTacka15_1)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka15_1, ptTacka16)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka11_1, ptTacka12)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka12, ptTacka16)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                Dim ptTacka17 As Point3d
                ' The 45° leg starts from the same corner pt5 at π/4 with the same length
                ' decRad*2*kf, so both legs share the corner points pt5 and pt6.
                ptTacka17 = PolarPoint(pt5, 0.78539816, decRad * 2 * kf)

                currentLine = New Line(pt5, ptTacka17)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)

                Dim ptTacka18 As Point3d
                ' ptTacka18 is 3.2*sirinaDN from ptTacka17 at 7π/4, perpendicular to the leg.
                ' Tracing the offsets of pt6 shows that pt6–ptTacka18 then runs at 45° too,
                ' parallel to pt5–ptTacka17.
                ptTacka18 = PolarPoint(ptTacka17, 5.49778714, 3.2 * sirinaDN)


                currentLine = New Line(pt6, ptTacka18)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)

                Dim ptTacka19 As Point3d
                ' This detail uses horizontal and vertical offsets of 0.5657*sirinaDN instead of
                ' diagonal ones. For sirinaDN = 10, each works out to about 4 along the 45° leg
                ' plus 4 across it, matching the chamfer proportions of the straight leg.
                ptTacka19 = PolarPoint(ptTacka18, 0, 0.5657 * sirinaDN)

                Dim ptTacka20 As Point3d
                ptTacka20 = PolarPoint(ptTacka19, 0.78539816, decRad * 2 * kf)

                Dim ptTacka21 As Point3d
                ptTacka21 = PolarPoint(ptTacka20, 5.49778714, 0.3 * sirinaDN)


                Dim ptTacka22 As Point3d
                ptTacka22 = PolarPoint(ptTacka21, 0.78539816, 0.4 * decRad * kf)

                Dim ptTacka23 As Point3d
                ptTacka23 = PolarPoint(ptTacka17, 1.57079633, 0.5657 * sirinaDN)


                Dim ptTacka24 As Point3d
                ptTacka24 = PolarPoint(ptTacka23, 0.78539816, decRad * 2 * kf)

                Dim ptTacka25 As Point3d
                ptTacka25 = PolarPoint(ptTacka24, 2.35619449, 0.3 * sirinaDN)


                Dim ptTacka26 As Point3d
                ptTacka26 = PolarPoint(ptTacka25, 0.78539816, 0.4 * decRad * kf)


                currentLine = New Line(ptTacka18, ptTacka17)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka18, ptTacka19)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka17, ptTacka23)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka19, ptTacka23)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka19, ptTacka20)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka23, ptTacka24)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka21, ptTacka25)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka21, ptTacka22)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka25, ptTacka26)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka22, ptTacka26)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                'druga grana

                Dim ptTacka27 As Point3d
                ' The second group is built around pt3. ptTacka27 and ptTacka28 lie 1.6*sirinaDN
                ' to the right and left of it, the same layout as pt4 and pt4_1 around pt2 but
                ' turned by 90°.
                ptTacka27 = PolarPoint(pt3, 0, 1.6 * sirinaDN)

                Dim ptTacka28 As Point3d
                ptTacka28 = PolarPoint(pt3, 3.14159265, 1.6 * sirinaDN)

                Dim ptTacka29 As Point3d
                ptTacka29 = PolarPoint(ptTacka27, 4.71238898, 0.6627 * sirinaDN)

                Dim ptTacka30 As Point3d
                ptTacka30 = PolarPoint(ptTacka28, 1.57079633, 0.6627 * sirinaDN)

                Dim ptTacka31 As Point3d
                ' ptTacka31 runs from ptTacka30 at 5π/4, and ptTacka32 lies 3.2*sirinaDN across at
                ' 7π/4. This pair receives only its two edge lines, with no end detail.
                ptTacka31 = PolarPoint(ptTacka30, 3.92699082, decRad * 2 * kf)

                Dim ptTacka32 As Point3d
                ptTacka32 = PolarPoint(ptTacka31, 5.49778714, 3.2 * sirinaDN)

                currentLine = New Line(ptTacka30, ptTacka31)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka29, ptTacka32)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)

                Dim ptTacka33 As Point3d
                ' ptTacka33 continues straight up from ptTacka30 by decRad*2*kf. ptTacka34 sits
                ' 3.2*sirinaDN to its right, directly above ptTacka29, so ptTacka29–ptTacka34 is
                ' vertical.
                ptTacka33 = PolarPoint(ptTacka30, 1.57079633, decRad * 2 * kf)

                currentLine = New Line(ptTacka30, ptTacka33)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)


                Dim ptTacka34 As Point3d
                ptTacka34 = PolarPoint(ptTacka33, 0, 3.2 * sirinaDN)

                currentLine = New Line(ptTacka29, ptTacka34)
                currentLine.SetDatabaseDefaults(db)
                userBlock.AppendEntity(currentLine)

                Dim ptTacka35 As Point3d
                ptTacka35 = PolarPoint(ptTacka34, 0.78539816, 0.5657 * sirinaDN)

                Dim ptTacka36 As Point3d
                ptTacka36 = PolarPoint(ptTacka35, 1.57079633, decRad * 2 * kf)

                Dim ptTacka37 As Point3d
                ptTacka37 = PolarPoint(ptTacka36, 0, 0.3 * sirinaDN)

                Dim ptTacka38 As Point3d
                ptTacka38 = PolarPoint(ptTacka37, 1.57079633, 0.4 * decRad * kf)

                Dim ptTacka39 As Point3d
                ' ptTacka35 and ptTacka39 are 0.4*sirinaDN further along the leg and 0.4*sirinaDN
                ' outward on each side, so the detail edge ptTacka35–ptTacka39 is 4.0*sirinaDN, 40
                ' for sirinaDN = 10.
                ptTacka39 = PolarPoint(ptTacka33, 2.35619449, 0.5657 * sirinaDN)

                Dim ptTacka40 As Point3d
                ptTacka40 = PolarPoint(ptTacka39, 1.57079633, decRad * 2 * kf)

                Dim ptTacka41 As Point3d
                ptTacka41 = PolarPoint(ptTacka40, 3.14159265, 0.3 * sirinaDN)

                Dim ptTacka42 As Point3d
                ptTacka42 = PolarPoint(ptTacka41, 1.57079633, 0.4 * decRad * kf)


                currentLine = New Line(ptTacka34, ptTacka33)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka34, ptTacka35)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka33, ptTacka39)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka35, ptTacka39)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka35, ptTacka36)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka39, ptTacka40)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka37, ptTacka41)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka37, ptTacka38)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka41, ptTacka42)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                currentLine = New Line(ptTacka38, ptTacka42)
                currentLine.SetDatabaseDefaults(db)
                currentLine.ColorIndex = 50
                userBlock.AppendEntity(currentLine)

                ' The record joins the table only after all its lines are appended.
                ' AddNewlyCreatedDBObject hands it to the transaction, so an abort removes the
                ' definition and its lines together.
                blockTable.Add(userBlock)
                trans.AddNewlyCreatedDBObject(userBlock, True)


                'get the block id
                Dim myBlockId As ObjectId = blockTable.Item(userBlock.Name)

                'create and insert a reference to it
                Dim editor As Editor = doc.Editor
                ' The reference starts at the origin with rotation dbRot before it is handed to
                ' insertBlock.
                Dim blkRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(pt1, myBlockId)

                ' identifikator is cleared before the drag so that a value left over from an
                ' earlier call cannot trigger the commit here or the follow-up after End Using.
                identifikator = 0
                blkRef.Rotation = dbRot

                Dim ourDrawJig As New insertBlock(blkRef)

                ' Only identifikator is tested afterwards; the PromptResult returned by Drag is
                ' not read.
                editor.Drag(ourDrawJig)


                If identifikator = 1 Then
                    trans.Commit()

                    trans.Dispose()

                Else
                    ' Jumping to gotouzad1 leaves the Using block without a Commit, so the new
                    ' definition is aborted. A later call with the same name will build it again
                    ' from the current module values.
                    GoTo gotouzad1
                End If



            Else

                Dim userBlock As String
                userBlock = "ISSOdxe451_REAL" & imeLejera & "_" & strDnT

                ' Item fetches the existing definition by name. The drag and commit logic matches
                ' the creation branch, but no GoTo is needed here because falling through to End
                ' Using has the same effect.
                Dim myBlockId As ObjectId = blockTable.Item(userBlock)


                'create and insert a reference to it
                Dim editor As Editor = doc.Editor
                Dim blkRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(pt1, myBlockId)
                identifikator = 0

                blkRef.Rotation = dbRot

                Dim ourDrawJig As New insertBlock(blkRef)

                editor.Drag(ourDrawJig)


                If identifikator = 1 Then
                    trans.Commit()

                    trans.Dispose()
                End If


            End If
' Both branches meet here, and End Using disposes the transaction whether or not it was committed.
gotouzad1:
        End Using


        ' identifikator still holds the drag outcome after the transaction closes, so the
        ' follow-up runs only after a committed placement.
        If identifikator = 1 Then

            ' Only strdn and strTocka come from this method's arguments; decRazlika, rotacija and
            ' strLejer are module-level values that must already hold what the follow-up needs.
            ' This call also runs outside the transaction above.
            Elbow45fordxelbow45_1(strdn, decRazlika, rotacija, strTocka, strLejer)


        End If

    End Sub






End Module
