' Builds a block definition out of Line entities, or reuses one already stored under the same
' name, then lets the user place a reference to it by dragging. When placement succeeds, it hands
' off to Elbow45fordxelbow45. The drawing has three straight runs, each made of two parallel
' outline lines: one runs left and one runs diagonally at 315° from a joint near D1, and one runs
' down with a diagonal at 135° from a joint near D2. Sizes come from the module-level udaljenost1,
' udaljenost2, sirinaDN and kf together with the decRad argument, and each point is chained from
' an earlier one through PolarPoint using an angle in radians. The module-level identifikator flag
' ties the drag to the rest: it is cleared before the drag and read after it to choose between
' committing and abandoning the transaction.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Exception = System.Exception
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Data.OleDb

Partial Public Module Module1


    ''' <summary>
    ''' imeLejera and the part of strdn after its first three characters form the block name, so
    ''' each pair of values gets its own cached definition. decRad scales every run length, dbRot
    ''' becomes the reference rotation in radians, and strTocka is only passed on to the follow-up
    ''' call.
    ''' </summary>
    Sub DxElbow45(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' tocka0 is both the base for D1 and D2 and the insertion point of the reference, so the
        ' block's base point is the origin.
        Dim tocka0 As New Point3d(0, 0, 0)
        ' Mid from position 4 for Len-3 characters keeps everything after the first three
        ' characters, so "ABC125" gives "125". A three-character strdn gives an empty suffix, and
        ' a shorter one makes the length negative, which Mid rejects with an exception.
        Dim dn As String = Mid(strdn, 4, Len(strdn) - 3)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' The geometry is built only when the name is missing from the table; otherwise the
            ' Else branch reuses the stored definition, so edits to the points below do not reach
            ' names that already exist in a drawing.
            If bt.Has("ISSOdxe45_REAL" & imeLejera & "_" & dn) = False Then
                ' The table was opened for read, and it must be open for write before bt.Add
                ' further down.
                bt.UpgradeOpen()
                Dim btr As New BlockTableRecord
                btr.Name = "ISSOdxe45_REAL" & imeLejera & "_" & dn
                ' Angles are in radians: 3.14159 is π (left), 4.712 is 3π/2 (down), 1.5708 is π/2
                ' (up) and 0 is right; 2.356, 3.927, 5.498 and 0.785 are 135°, 225°, 315° and 45°.
                ' D1 lies udaljenost1 left of the origin and D2 lies udaljenost2 below it.
                Dim D1 As Point3d = PolarPoint(tocka0, 3.141592653, udaljenost1)
                Dim D2 As Point3d = PolarPoint(tocka0, 4.71238898, udaljenost2)
                ' Da and Db0 straddle D1 by 1.6·sirinaDN each, so the outline lines of a run are
                ' 3.2·sirinaDN apart; with sirinaDN = 10 they sit 16 above and below D1. Da1 then
                ' moves right and Db1 moves left by 0.6627·sirinaDN, so the upper and lower edges
                ' start at different x positions.
                Dim Da As Point3d = PolarPoint(D1, 1.57079633, 1.6 * sirinaDN)
                Dim Db0 As Point3d = PolarPoint(D1, 4.71238898, 1.6 * sirinaDN)
                Dim Da1 As Point3d = PolarPoint(Da, 0, 0.6627 * sirinaDN)
                Dim Db1 As Point3d = PolarPoint(Db0, 3.141592653, 0.6627 * sirinaDN)
                ' The horizontal run extends 2·decRad·kf left of Db1, and Db3 sits straight above
                ' Db2. The upper edge Da1–Db3 is therefore longer than Db1–Db2 by
                ' 2·0.6627·sirinaDN.
                Dim Db2 As Point3d = PolarPoint(Db1, 3.14159265, 2 * decRad * kf)
                Dim linija1 As New Line(Db1, Db2)
                linija1.SetDatabaseDefaults(db)
                btr.AppendEntity(linija1)
                Dim Db3 As Point3d = PolarPoint(Db2, 1.57079633, 3.2 * sirinaDN)
                Dim linija2 As New Line(Da1, Db3)
                linija2.SetDatabaseDefaults(db)
                btr.AppendEntity(linija2)
                ' D3..D12 outline a figure at the far end of the horizontal run, mirrored about
                ' its centre line. With sirinaDN = 10, the y offsets from D1 are −23, −20 and −16
                ' for D3, D5 and D7, and +23, +20 and +16 for D8, D10 and D12.
                Dim D3 As Point3d = PolarPoint(Db2, 4.71238898, 0.7 * sirinaDN)
                Dim D4 As Point3d = PolarPoint(D3, 3.14159265, 0.4 * decRad * kf)
                Dim D5 As Point3d = PolarPoint(D4, 1.57079633, 0.3 * sirinaDN)
                Dim D6 As Point3d = PolarPoint(D5, 3.14159265, 2 * decRad * kf)
                Dim D7 As Point3d = PolarPoint(D6, 2.35619449, 0.5657 * sirinaDN)
                Dim D8 As Point3d = PolarPoint(Db3, 1.57079633, 0.7 * sirinaDN)
                Dim D9 As Point3d = PolarPoint(D8, 3.14159265, 0.4 * decRad * kf)
                Dim D10 As Point3d = PolarPoint(D9, 4.71238898, 0.3 * sirinaDN)
                Dim D11 As Point3d = PolarPoint(D10, 3.14159265, 2 * decRad * kf)
                Dim D12 As Point3d = PolarPoint(D11, 3.92699082, 0.5657 * sirinaDN)
                ' ColorIndex 50 is set after SetDatabaseDefaults, which assigns the database's
                ' current colour, so the reverse order would lose the 50. Outline lines only get
                ' the defaults.
                linija1 = New Line(D3, D8)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D3, D4)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                linija1 = New Line(D8, D9)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D9, D4)
                linija1.SetDatabaseDefaults(db)
                btr.AppendEntity(linija1)
                linija1.ColorIndex = 50
                linija1 = New Line(D5, D6)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D10, D11)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D6, D11)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D11, D12)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                linija1 = New Line(D6, D7)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D7, D12)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                '--------------------------------------------------------------------------------
                Dim Dp8 As Point3d = PolarPoint(Db1, 5.49778714, 2 * decRad * kf)
                ' Dp8 lies 2·decRad·kf from Db1 at 315°, so the diagonal run leaves from the same
                ' lower corner as the horizontal run.
                linija2 = New Line(Db1, Dp8)
                linija2.SetDatabaseDefaults(db)
                btr.AppendEntity(linija2)
                ' Dp9 is 3.2·sirinaDN from Dp8 at 45°, perpendicular to the run, which keeps the
                ' diagonal the same width as the horizontal run.
                Dim Dp9 As Point3d = PolarPoint(Dp8, 0.78539816, 3.2 * sirinaDN)
                linija2 = New Line(Da1, Dp9)
                linija2.SetDatabaseDefaults(db)
                btr.AppendEntity(linija2)
                ' Dp10 and Dp14 step off Dp8 (down) and Dp9 (right). Each side then runs
                ' 2·decRad·kf along 315°, steps 0.3·sirinaDN away from the run (225° on one side,
                ' 45° on the other) and runs a further 0.4·decRad·kf.
                Dim Dp10 As Point3d = PolarPoint(Dp8, 4.71238898, 0.5657 * sirinaDN)
                Dim Dp11 As Point3d = PolarPoint(Dp10, 5.49778714, 2 * decRad * kf)
                Dim Dp12 As Point3d = PolarPoint(Dp11, 3.92699082, 0.3 * sirinaDN)
                Dim Dp13 As Point3d = PolarPoint(Dp12, 5.49778714, 0.4 * decRad * kf)
                '------------------------------------------------------------------------------------
                Dim Dp14 As Point3d = PolarPoint(Dp9, 0, 0.5657 * sirinaDN)
                Dim Dp15 As Point3d = PolarPoint(Dp14, 5.49778714, 2 * decRad * kf)
                Dim Dp16 As Point3d = PolarPoint(Dp15, 0.78539816, 0.3 * sirinaDN)
                Dim Dp17 As Point3d = PolarPoint(Dp16, 5.49778714, 0.4 * decRad * kf)
                ' Dp8–Dp9 closes the diagonal run across its width. The remaining coloured lines
                ' join the two sides of the figure, with Dp12–Dp16 and Dp13–Dp17 crossing between
                ' them.
                linija1 = New Line(Dp8, Dp9)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp8, Dp10)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp9, Dp14)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp10, Dp14)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp10, Dp11)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp14, Dp15)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp12, Dp16)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp12, Dp13)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp16, Dp17)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Dp13, Dp17)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                '-------------------------------------------------------------------------------------
                Dim Da4 As Point3d = PolarPoint(D2, 0, 1.6 * sirinaDN)
                ' Around D2 the same joint layout is repeated horizontally: Da4 and Db4 sit
                ' 1.6·sirinaDN either side of D2, and Da5 and Db5 are moved 0.6627·sirinaDN up and
                ' down.
                Dim Db4 As Point3d = PolarPoint(D2, 3.141592653, 1.6 * sirinaDN)
                Dim Da5 As Point3d = PolarPoint(Da4, 1.57079633, 0.6627 * sirinaDN)
                Dim Db5 As Point3d = PolarPoint(Db4, 4.71238898, 0.6627 * sirinaDN)
                ' The diagonal here leaves Db5 at 135°, with Db6 3.2·sirinaDN across at 45°; this
                ' run gets only its two outline lines and no coloured figure.
                Dim Da6 As Point3d = PolarPoint(Db5, 2.35619449, 2 * decRad * kf)
                linija2 = New Line(Db5, Da6)
                linija2.SetDatabaseDefaults(db)
                btr.AppendEntity(linija2)
                Dim Db6 As Point3d = PolarPoint(Da6, 0.78539816, 3.2 * sirinaDN)
                linija2 = New Line(Da5, Db6)
                linija2.SetDatabaseDefaults(db)
                btr.AppendEntity(linija2)
                ' The vertical run drops 2·decRad·kf from Db5 to Db7, and Da7 is level with Db7
                ' and 3.2·sirinaDN to its right.
                Dim Db7 As Point3d = PolarPoint(Db5, 4.71238898, 2 * decRad * kf)
                linija2 = New Line(Db5, Db7)
                linija2.SetDatabaseDefaults(db)
                btr.AppendEntity(linija2)
                Dim Da7 As Point3d = PolarPoint(Db7, 0, 3.2 * sirinaDN)
                linija2 = New Line(Da5, Da7)
                linija2.SetDatabaseDefaults(db)
                btr.AppendEntity(linija2)
                ' D13..D16 and D17..D20 form the coloured figure at the bottom of the vertical
                ' run. From Db7 and Da7, each side steps diagonally outward (225° and 315°), runs
                ' 2·decRad·kf down, steps 0.3·sirinaDN outward (π and 0) and runs 0.4·decRad·kf
                ' down.
                Dim D13 As Point3d = PolarPoint(Db7, 3.92699082, 0.5657 * sirinaDN)
                Dim D14 As Point3d = PolarPoint(D13, 4.71238898, 2 * decRad * kf)
                Dim D15 As Point3d = PolarPoint(D14, 3.14159265, 0.3 * sirinaDN)
                Dim D16 As Point3d = PolarPoint(D15, 4.71238898, 0.4 * decRad * kf)
                '--------------------------------------------------------------------------
                Dim D17 As Point3d = PolarPoint(Da7, 5.49778714, 0.5657 * sirinaDN)
                Dim D18 As Point3d = PolarPoint(D17, 4.71238898, 2 * decRad * kf)
                Dim D19 As Point3d = PolarPoint(D18, 0, 0.3 * sirinaDN)
                Dim D20 As Point3d = PolarPoint(D19, 4.71238898, 0.4 * decRad * kf)
                linija1 = New Line(Db7, Da7)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(Db7, D13)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                linija1 = New Line(Da7, D17)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                linija1 = New Line(D13, D17)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                linija1 = New Line(D13, D14)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                linija1 = New Line(D17, D18)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                linija1 = New Line(D15, D19)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D15, D16)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D19, D20)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)
                linija1 = New Line(D16, D20)
                linija1.SetDatabaseDefaults(db)
                linija1.ColorIndex = 50
                btr.AppendEntity(linija1)

                ' The record joins the table only after all its entities are appended. If the
                ' transaction is later disposed without Commit, this addition is rolled back with
                ' it.
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)

                Dim objectId1 As ObjectId = bt.Item(btr.Name)

                Dim ed As Editor = doc.Editor
                ' The reference sits at the origin around which all the geometry was built, and
                ' its rotation is set before it is handed to the insertBlock jig.
                Dim br As BlockReference = New BlockReference(tocka0, objectId1)
                '---------------------------------Insert--------------------
                identifikator = 0
                ' identifikator was just set to 0, so a 1 left over from an earlier placement
                ' cannot trigger the commit below.
                br.Rotation = dbRot
                Dim insertBlock As insertBlock = New insertBlock(br)
                ed.Drag(insertBlock)
                ' The transaction is committed only when identifikator reads 1 after the drag.
                ' Otherwise Exit Sub leaves the Using with the transaction uncommitted, which
                ' discards the new block record and skips the follow-up call.
                If identifikator = 1 Then
                    tr.Commit()
                    tr.Dispose()
                Else
                    Exit Sub
                End If

            Else
                ' On the reuse path the stored definition is inserted as it is, with the same
                ' reset, drag and commit-or-abandon sequence as above.
                Dim blockName As String = "ISSOdxe45_REAL" & imeLejera & "_" & dn
                Dim blockId As ObjectId = bt.Item(blockName)
                Dim br As BlockReference = New BlockReference(tocka0, blockId)
                identifikator = 0
                br.Rotation = dbRot
                Dim insertBlock As insertBlock = New insertBlock(br)
                doc.Editor.Drag(insertBlock)
                If identifikator = 1 Then
                    tr.Commit()
                    tr.Dispose()
                Else
                    Exit Sub
                End If
            End If
        End Using

        ' This is reached with identifikator = 1 only after a commit, because the other paths exit
        ' earlier. The call passes the module-level decRazlika, rotacija and strLejer, not this
        ' sub's decRad, dbRot and imeLejera, so it receives whatever those fields hold at this
        ' point.
        If identifikator = 1 Then
            Elbow45fordxelbow45(strdn, CDec(decRazlika), rotacija, strTocka, strLejer)
        End If

    End Sub
End Module
