' Builds a named, non-explodable block of line geometry and then lets the user place a rotated
' reference to it by dragging. The block name is made from imeLejera and the part of strdn after
' its third character. The block and its lines are created only when no block of that name exists
' yet; otherwise the existing definition is reused. Both branches reset the module-level
' identifikator, run the insertBlock jig, and commit only when the flag reads 1 afterwards. The
' same flag then decides whether Elbow45fordxelbow45_1 runs. Lengths come from the module-level
' udaljenost1, udaljenost2, sirinaDN and kf, together with decRad.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.EditorInput
Imports System.Math
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD
Imports Newtonsoft.Json

Partial Public Module Module1
    ''' <summary>
    ''' strdn feeds only the block name and the follow-up call. decRad scales the 2·decRad·kf and
    ''' 0.4·decRad·kf lengths. dbRot becomes the reference rotation in radians. strTocka is only
    ''' passed on. imeLejera appears only in the block name.
    ''' </summary>
    Public Sub DxElbow45_1(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' The block definition is drawn around this origin, and the reference starts there too, so
        ' every point below is relative to it.
        Dim GP As New Point3d(0, 0, 0)

        ' Mid is 1-based, so this drops the first three characters: "abc125" gives Mid("abc125",
        ' 4, 3) = "125". A three-character strdn gives an empty suffix, and a shorter one makes
        ' the length negative, which Mid rejects with an ArgumentException.
        Dim strDnBroj As String = Mid(strdn, 4, Len(strdn) - 3)
        Using ocTr As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim ocBt As BlockTable = ocTr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            ' The existence check uses the full composed name. It must produce exactly the same
            ' text as the names built in both branches, or duplicates or failed lookups follow.
            If Not ocBt.Has("ISSOdxe451_REAL" + imeLejera + "_" + strDnBroj) Then

                ' The table was opened ForRead above, and Add needs it open for write.
                ocBt.UpgradeOpen()
                Dim ocBtrCell As New BlockTableRecord
                ocBtrCell.Name = "ISSOdxe451_REAL" + imeLejera + "_" + strDnBroj
                ' Non-explodable, so placed references cannot be broken back into loose lines.
                ocBtrCell.Explodable = False
                ocBt.Add(ocBtrCell)
                ' Registering with the transaction ties the new record to its outcome: it is kept
                ' on commit and discarded if the transaction ends uncommitted.
                ocTr.AddNewlyCreatedDBObject(ocBtrCell, True)
                Dim tacka1, tacka2, tacka3, tacka4, tacka5, tacka6, tacka7, tacka8, tacka9, tacka10, tacka11, tacka12, tacka13, tacka14, tacka15, tacka16, tacka17, tacka18, tacka19, tacka20, tacka21, tacka22, tacka23, tacka24, tacka25, tacka26, tacka27, tacka28, tacka29, tacka30, tacka31, tacka32, tacka33, tacka34, tacka35, tacka36, tacka37, tacka38, tacka39, tacka40, tacka41, tacka42, tacka43, tacka44 As Point3d
                Dim ocEn As Line
                Dim blId As ObjectId
                ' Angles are in radians: 3.14159265 is π, 1.57079633 is π/2 and 4.71238898 is
                ' 3π/2. tacka1 and tacka2 are the two base points from which the line groups are
                ' built.
                tacka1 = PolarPoint(GP, 3.141592653, udaljenost1)
                tacka2 = PolarPoint(GP, 1.57079633, udaljenost2)
                ' tacka3 and tacka4 sit at opposite angles from tacka1 with equal 1.6·sirinaDN
                ' lengths, 3.2·sirinaDN apart. That is why later offsets of 3.2·sirinaDN at 3π/2
                ' bring a point back to the height of tacka4's branch.
                tacka3 = PolarPoint(tacka1, 1.57079633, 1.6 * sirinaDN)
                tacka4 = PolarPoint(tacka1, 4.71238898, 1.6 * sirinaDN)
                tacka5 = PolarPoint(tacka3, 3.14159265, 0.6627 * sirinaDN)
                tacka6 = PolarPoint(tacka4, 0, 0.6627 * sirinaDN)
                tacka7 = PolarPoint(tacka5, 3.14159265, 2 * decRad * kf)
                ' Lines left without a ColorIndex keep the database default colour set by
                ' SetDatabaseDefaults. Only the inner detail lines below are given colour index
                ' 50.
                ocEn = New Line(tacka5, tacka7)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ' tacka8 lies 3.2·sirinaDN from tacka7 at 3π/2, twice the 1.6·sirinaDN spacing
                ' from tacka1. This puts the line tacka6 to tacka8 parallel to tacka5 to tacka7.
                tacka8 = PolarPoint(tacka7, 4.71238898, 3.2 * sirinaDN)
                ocEn = New Line(tacka6, tacka8)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ' tacka9 to tacka18 form the coloured detail at the outer end of the first group.
                ' It is offset 0.7·sirinaDN outside each long line, then stepped back by
                ' 0.3·sirinaDN and along by 0.4·decRad·kf and 2·decRad·kf.
                tacka9 = PolarPoint(tacka8, 4.71238898, 0.7 * sirinaDN)
                tacka10 = PolarPoint(tacka9, 3.14159265, 0.4 * decRad * kf)
                tacka11 = PolarPoint(tacka10, 1.57079633, 0.3 * sirinaDN)
                tacka12 = PolarPoint(tacka11, 3.14159265, 2 * decRad * kf)
                ' 0.5657 is about 0.4·√2, a diagonal at 3π/4 whose two legs are each 0.4·sirinaDN.
                ' With sirinaDN = 10 the segment is 5.657 long and moves 4 across and 4 along.
                tacka13 = PolarPoint(tacka12, 2.35619449, 0.5657 * sirinaDN)
                tacka14 = PolarPoint(tacka7, 1.57079633, 0.7 * sirinaDN)
                tacka15 = PolarPoint(tacka14, 3.14159265, 0.4 * decRad * kf)
                tacka16 = PolarPoint(tacka15, 4.71238898, 0.3 * sirinaDN)
                tacka17 = PolarPoint(tacka16, 3.14159265, 2 * decRad * kf)
                tacka18 = PolarPoint(tacka17, 3.92699082, 0.5657 * sirinaDN)
                ocEn = New Line(tacka9, tacka14)
                ocEn.SetDatabaseDefaults(acCurDb)
                ' ColorIndex 50 is an entry of the standard indexed colour table and overrides the
                ' default applied just above.
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka9, tacka10)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka14, tacka15)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka15, tacka10)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ocEn = New Line(tacka11, tacka12)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka16, tacka17)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka12, tacka17)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ocEn = New Line(tacka17, tacka18)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka12, tacka13)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka13, tacka18)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ' The second group starts again from tacka5 but runs at 0.78539816 (π/4) with the
                ' same 2·decRad·kf length as tacka7. It repeats the first group's shape turned by
                ' an eighth of a turn.
                tacka19 = PolarPoint(tacka5, 0.78539816, 2 * decRad * kf)
                ocEn = New Line(tacka5, tacka19)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ' 5.49778714 is 7π/4, perpendicular to π/4. The 3.2·sirinaDN length again matches
                ' the 3.2·sirinaDN spacing of the first group's long lines.
                tacka20 = PolarPoint(tacka19, 5.49778714, 3.2 * sirinaDN)
                ocEn = New Line(tacka6, tacka20)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ' Same detail as tacka9 to tacka18, with the 0.5657·sirinaDN diagonals now taken
                ' along the axes (0 and π/2), because the whole group is turned by π/4.
                tacka21 = PolarPoint(tacka20, 0, 0.5657 * sirinaDN)
                tacka22 = PolarPoint(tacka21, 0.78539816, 2 * decRad * kf)
                tacka23 = PolarPoint(tacka22, 5.49778714, 0.3 * sirinaDN)
                tacka24 = PolarPoint(tacka23, 0.78539816, 0.4 * decRad * kf)
                tacka25 = PolarPoint(tacka19, 1.57079633, 0.5657 * sirinaDN)
                tacka26 = PolarPoint(tacka25, 0.78539816, 2 * decRad * kf)
                tacka27 = PolarPoint(tacka26, 2.35619449, 0.3 * sirinaDN)
                tacka28 = PolarPoint(tacka27, 0.78539816, 0.4 * decRad * kf)
                ocEn = New Line(tacka20, tacka19)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka20, tacka21)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka19, tacka25)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka21, tacka25)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ocEn = New Line(tacka21, tacka22)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka25, tacka26)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka23, tacka27)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ocEn = New Line(tacka23, tacka24)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka27, tacka28)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka24, tacka28)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ' The third group is built around tacka2, with tacka29 and tacka30 at
                ' ±1.6·sirinaDN horizontally, mirroring how tacka3 and tacka4 straddle tacka1.
                tacka29 = PolarPoint(tacka2, 0, 1.6 * sirinaDN)
                tacka30 = PolarPoint(tacka2, 3.14159265, 1.6 * sirinaDN)
                tacka31 = PolarPoint(tacka29, 4.71238898, 0.6627 * sirinaDN)
                tacka32 = PolarPoint(tacka30, 1.57079633, 0.6627 * sirinaDN)
                ' 3.92699082 is 5π/4, so the long lines of this group run diagonally downward-left
                ' from tacka32, and tacka35 adds a second pair at π/2.
                tacka33 = PolarPoint(tacka32, 3.92699082, 2 * decRad * kf)
                ocEn = New Line(tacka32, tacka33)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                tacka34 = PolarPoint(tacka33, 5.49778714, 3.2 * sirinaDN)
                ocEn = New Line(tacka31, tacka34)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                tacka35 = PolarPoint(tacka32, 1.57079633, 2 * decRad * kf)
                ocEn = New Line(tacka32, tacka35)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                tacka36 = PolarPoint(tacka35, 0, 3.2 * sirinaDN)
                ocEn = New Line(tacka31, tacka36)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ' The detail of the third group follows the same 0.5657, 2·decRad·kf, 0.3·sirinaDN
                ' and 0.4·decRad·kf pattern, with angles chosen to match its directions.
                tacka37 = PolarPoint(tacka36, 0.78539816, 0.5657 * sirinaDN)
                tacka38 = PolarPoint(tacka37, 1.57079633, 2 * decRad * kf)
                tacka39 = PolarPoint(tacka38, 0, 0.3 * sirinaDN)
                tacka40 = PolarPoint(tacka39, 1.57079633, 0.4 * decRad * kf)
                tacka41 = PolarPoint(tacka35, 2.35619449, 0.5657 * sirinaDN)
                tacka42 = PolarPoint(tacka41, 1.57079633, 2 * decRad * kf)
                tacka43 = PolarPoint(tacka42, 3.14159265, 0.3 * sirinaDN)
                tacka44 = PolarPoint(tacka43, 1.57079633, 0.4 * decRad * kf)
                ocEn = New Line(tacka36, tacka35)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka36, tacka37)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka35, tacka41)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka37, tacka41)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka37, tacka38)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka41, tacka42)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka39, tacka43)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)

                ocEn = New Line(tacka39, tacka40)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka43, tacka44)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)
                ocEn = New Line(tacka40, tacka44)
                ocEn.SetDatabaseDefaults(acCurDb)
                ocEn.ColorIndex = 50
                ocBtrCell.AppendEntity(ocEn)
                ocTr.AddNewlyCreatedDBObject(ocEn, True)


                ' Looking up by name returns the id of the record added above, which the reference
                ' needs.
                blId = ocBt(ocBtrCell.Name)

                Dim acEd As Editor = acDoc.Editor
                Dim acBlkRef As BlockReference
                acBlkRef = New BlockReference(GP, blId)
                ' The flag is reset before dragging, so a 1 left from an earlier run cannot cause
                ' a commit.
                identifikator = 0
                'ide insert bloka
                acBlkRef.Rotation = dbRot
                ' Only a flag value of 1 after Drag commits. Otherwise the Using block disposes
                ' the uncommitted transaction, which discards this new block record and all its
                ' lines as well, so the next call builds them again.
                Dim acJig As New insertBlock(acBlkRef)
                acEd.Drag(acJig)
                If identifikator = 1 Then
                    ocTr.Commit()
                    ocTr.Dispose()
                End If
            Else
                ' This must stay identical to the name composed at creation, because the lookup
                ' below depends on the existence check having found exactly this name.
                Dim strBlokImeNov As String = "ISSOdxe451_REAL" + imeLejera + "_" + strDnBroj

                Dim blId As ObjectId

                blId = ocBt(strBlokImeNov)


                Dim acBlkRef As BlockReference
                acBlkRef = New BlockReference(GP, blId)
                ' The existing-block path repeats the reset, jig and conditional commit. Here an
                ' uncommitted end leaves the existing definition untouched.
                identifikator = 0
                'ide insert bloka
                acBlkRef.Rotation = dbRot
                Dim acJig As New insertBlock(acBlkRef)
                acDoc.Editor.Drag(acJig)
                If identifikator = 1 Then
                    ocTr.Commit()
                    ocTr.Dispose()
                End If
            End If
        End Using
        ' The flag is read after the transaction has ended, so the follow-up runs only when the
        ' placement was committed. It receives strdn and strTocka from the parameters, but
        ' decRazlika, rotacija and strLejer from module-level state instead of decRad, dbRot and
        ' imeLejera.
        If identifikator = 1 Then
            Elbow45fordxelbow45_1(strdn, decRazlika, rotacija, strTocka, strLejer)
        End If

    End Sub
End Module
