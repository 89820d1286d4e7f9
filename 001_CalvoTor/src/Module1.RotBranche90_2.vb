' Prompts for a point and inserts a rotated block reference into model space. The block is a
' symmetric outline of lines with two concentric circles at its centre. Line lengths scale with
' the larger size divided by 32, and circle radii scale with the smaller size divided by 32. Each
' definition is built once per name, which combines the text argument and both sizes. Later calls
' with the same name only insert new references. The rotation and the end chosen to sit on the
' picked point apply only to the reference, never to the stored definition.
Imports System.Math

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Internal.Utils
Imports System.Windows
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.Colors

Partial Public Module Module1

#Region "RotBranche90 Ugao.Djona()"
    ''' <summary>
    ''' dbRot is in radians, because it is added to polar angles and assigned to
    ''' BlockReference.Rotation. strTocka selects which end of the block lands on the picked point.
    ''' imeLejera only goes into the block name here, and nothing in this method assigns a layer.
    ''' </summary>
    Public Sub RotBranche90_2(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document
        Dim db As Database
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        db = doc.Database
        Dim DT As String
        Dim sat As String
        Dim minut As String
        Dim sekund As String
        Dim dan As String
        Dim mesec As String
        Dim godina As String
        sat = TimeOfDay.Hour.ToString
        minut = TimeOfDay.Minute.ToString
        sekund = TimeOfDay.Second.ToString
        DT = sat & minut & sekund
        dan = (DateTime.Now.Day).ToString
        mesec = (DateTime.Now.Month).ToString
        godina = (DateTime.Now.Year).ToString

        Dim PPR As PromptPointResult
        Dim ppo As New PromptPointOptions("")
        ppo.Message = vbLf & "Enter insertion point of the object: "
        PPR = doc.Editor.GetPoint(ppo)
        Dim pr As Point3d
        pr = PPR.Value

        ' Dropping Z keeps the insertion in the XY plane whatever elevation the picked point had.
        Dim pt As New Point3d(pr.X, pr.Y, 0)

        ' On cancel the method returns before any transaction opens, so the drawing is left
        ' unchanged.
        If PPR.Status = PromptStatus.Cancel Then Exit Sub
        Dim prm As Double
        Dim prz As Double
        Dim kons As Double
        kons = decDNveci / decDNmanji
        ' These factors scale the whole drawing. For example, decDNveci = 64 gives prm = 2, so the
        ' outline runs from X = -13.2 to 13.2, a length of 26.4 units.
        prm = decDNveci / 32
        prz = decDNmanji / 32
        Dim ptt As Point3d 'koji ce da se koristi za ubacivanje
        Dim ptlevo As Point3d 'mora da se prosledi sa kojim smerom se radi sa punim vensilima
        Dim ptdesno As Point3d 'mora da se prosledi sa kojim smerom se radi sa punim vensilima
        ' The block's left end sits at (-6.6·prm, 0) and its right end at (6.6·prm, 0). Inserting
        ' at pt plus 6.6·prm along dbRot maps the left end onto pt, because pt + 6.6·prm·dir −
        ' 6.6·prm·dir = pt. Inserting at pt plus 6.6·prm along dbRot + π does the same for the
        ' right end.
        ptlevo = PolarPoint(pt, 0 + dbRot, 6.6 * prm)
        ptdesno = PolarPoint(pt, 3.14159265 + dbRot, 6.6 * prm)
        ptt = pt
        ' Any value other than "M" or "G" leaves ptt = pt, so the block centre lands on the picked
        ' point.
        If strTocka = "M" Then ptt = ptlevo
        If strTocka = "G" Then ptt = ptdesno
        Dim pp As New Point3d(0, 0, 0)
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable
            bt = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Str puts a leading space before non-negative numbers. So layer text "A" with sizes
            ' 100 and 50 gives the name "ISSOb903_REALA 100 50". Any call with those three values
            ' reuses the same definition.
            If Not bt.Has("ISSOb903_REAL" & imeLejera & Str(decDNveci) & Str(decDNmanji)) Then
                ' The table was opened for read, and bt.Add below needs it open for write.
                bt.UpgradeOpen()
                Dim btr As BlockTableRecord
                btr = New BlockTableRecord
                btr.Name = "ISSOb903_REAL" & imeLejera & Str(decDNveci) & Str(decDNmanji)
                Dim acCrc As Circle
                acCrc = New Circle
                acCrc.SetDatabaseDefaults(db)
                acCrc.Center = pp
                ' The circle radii use prz rather than prm. For decDNmanji = 64 (prz = 2), the
                ' radii are 3.2 and 4.6.
                acCrc.Radius = 1.6 * prz
                btr.AppendEntity(acCrc)
                Dim acCrc2 As Circle
                acCrc2 = New Circle
                acCrc2.SetDatabaseDefaults(db)
                acCrc2.Center = pp
                acCrc2.Radius = 2.3 * prz
                btr.AppendEntity(acCrc2)
                Dim pt0 As Point3d
                Dim pt1 As Point3d
                Dim pt2 As Point3d
                Dim pt3 As Point3d
                Dim pt4 As Point3d
                Dim pt5 As Point3d
                Dim ptt1 As Point3d
                Dim pt11 As Point3d
                Dim pt12 As Point3d
                Dim pt13 As Point3d
                Dim pt14 As Point3d
                Dim pt15 As Point3d
                Dim pt16 As Point3d
                Dim pt17 As Point3d
                Dim pt18 As Point3d
                Dim pt19 As Point3d
                Dim pt20 As Point3d
                Dim ptt2 As Point3d
                Dim pt21 As Point3d
                Dim pt22 As Point3d
                Dim pt23 As Point3d
                Dim linija As Line
                ' The left end starts with a vertical line at X = -6.6·prm, running from Y =
                ' -1.6·prm to 1.6·prm. All coordinates below are in prm units relative to the
                ' block origin pp.
                pt0 = PolarPoint(pp, 3.14159265, 6.6 * prm)
                pt1 = PolarPoint(pt0, 4.71238898, 1.6 * prm)
                pt2 = PolarPoint(pt1, 1.57079633, 3.2 * prm)
                linija = New Line(pt1, pt2)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                ' 0.5657 is about 0.4·√2, so each 45° step moves 0.4 in both X and Y. Here pt3 =
                ' (-6.2, -2.0), pt4 = (-4.2, -2.0), pt5 = (-4.2, -2.3) and ptt1 = (-3.8, -2.3).
                pt3 = PolarPoint(pt1, 5.49778714, 0.5657 * prm)
                linija = New Line(pt1, pt3)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt4 = PolarPoint(pt3, 0, 2 * prm)
                linija = New Line(pt3, pt4)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt5 = PolarPoint(pt4, 4.71238898, 0.3 * prm)
                linija = New Line(pt4, pt5)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                ptt1 = PolarPoint(pt5, 0, 0.4 * prm)
                linija = New Line(pt5, ptt1)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                ' This mirrors the bottom steps about the X axis, giving pt11 = (-6.2, 2.0), pt12
                ' = (-4.2, 2.0), pt13 = (-4.2, 2.3) and pt14 = (-3.8, 2.3).
                pt11 = PolarPoint(pt2, 0.78539816, 0.5657 * prm)
                linija = New Line(pt2, pt11)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt12 = PolarPoint(pt11, 0, 2 * prm)
                linija = New Line(pt11, pt12)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt13 = PolarPoint(pt12, 1.57079633, 0.3 * prm)
                linija = New Line(pt12, pt13)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt14 = PolarPoint(pt13, 0, 0.4 * prm)
                linija = New Line(pt13, pt14)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                ' These three lines close the left end with verticals at X = -4.2, -6.2 and -3.8.
                linija = New Line(pt5, pt13)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                linija = New Line(pt3, pt11)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                linija = New Line(ptt1, pt14)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                Dim ptk1 As Point3d
                Dim ptk2 As Point3d
                Dim ptk3 As Point3d
                Dim ptk4 As Point3d
                Dim ptk5 As Point3d
                Dim ptk6 As Point3d

                ' ptk5 = (-3.8, 1.6) and ptk6 = (-3.8, -1.6) are the left ends of the two long
                ' horizontal lines drawn last.
                ptk5 = PolarPoint(pt14, 4.71238898, 0.7 * prm)
                ptk6 = PolarPoint(ptt1, 1.57079633, 0.7 * prm)
                ' The right end mirrors the left about the Y axis. The vertical from ptk2 to ptk3
                ' runs at X = 6.6, from Y = -2.3 to 2.3.
                ptk1 = PolarPoint(pp, 0, 6.6 * prm)
                ptk2 = PolarPoint(ptk1, 4.71238898, 2.3 * prm)
                ptk3 = PolarPoint(ptk2, 1.57079633, 4.6 * prm)
                linija = New Line(ptk2, ptk3)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                ptk4 = PolarPoint(ptk2, 3.14159265, 0.4 * prm)
                linija = New Line(ptk2, ptk4)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt15 = PolarPoint(ptk4, 1.57079633, 0.3 * prm)
                linija = New Line(ptk4, pt15)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                pt16 = PolarPoint(pt15, 3.14159265, 2 * prm)
                linija = New Line(pt15, pt16)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                ' pt16 = (4.2, -2.0) and pt17 = (3.8, -1.6), reached by a 135° step of 0.4 in each
                ' axis.
                pt17 = PolarPoint(pt16, 2.35619449, 0.5657 * prm)
                linija = New Line(pt16, pt17)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt18 = PolarPoint(ptk3, 3.14159265, 0.4 * prm)
                linija = New Line(ptk3, pt18)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                pt19 = PolarPoint(pt18, 4.71238898, 0.3 * prm)
                ' This line joins pt18 (6.2, 2.3) to ptk4 (6.2, -2.3), forming one full-height
                ' vertical at X = 6.2.
                linija = New Line(pt18, ptk4)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                pt20 = PolarPoint(pt19, 3.14159265, 2 * prm)
                linija = New Line(pt19, pt20)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                ' pt20 = (4.2, 2.0) and ptt2 = (3.8, 1.6), reached by a 225° step.
                ptt2 = PolarPoint(pt20, 3.92699082, 0.5657 * prm)
                linija = New Line(pt20, ptt2)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                linija = New Line(pt16, pt20)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                linija = New Line(pt17, ptt2)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                ' Two horizontals at Y = 1.6 and Y = -1.6 join the inner corners of both ends,
                ' from X = -3.8 to 3.8.
                linija = New Line(ptk5, ptt2)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                linija = New Line(ptk6, pt17)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)


                ' The record must be added to the table and registered with the transaction before
                ' bt(btr.Name) can find it. The entities already appended go into the database
                ' with it.
                bt.Add(btr)
                trans.AddNewlyCreatedDBObject(btr, True)

                Dim idbtr As ObjectId
                idbtr = bt(btr.Name)
                Dim br As BlockReference
                br = New BlockReference(ptt, idbtr)
                Dim model As BlockTableRecord
                model = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                model.Origin = pp
                model.AppendEntity(br)
                ' The rotation turns the reference about ptt. It uses the same dbRot as the offset
                ' above, so the chosen end stays on the picked point.
                br.Rotation = dbRot
                trans.AddNewlyCreatedDBObject(br, True)
                ' Without Commit, disposing the transaction at End Using rolls back the new
                ' definition and the reference.
                trans.Commit()
            Else
                ' An existing definition is reused as stored. Changes to the drawing code above do
                ' not affect names already present in a drawing.
                Dim blockName As String = "ISSOb903_REAL" & imeLejera & Str(decDNveci) & Str(decDNmanji)
                Dim blockId As ObjectId = bt(blockName)
                Dim br As BlockReference = New BlockReference(ptt, blockId)

                Dim model As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                model.AppendEntity(br)
                br.Rotation = dbRot
                trans.AddNewlyCreatedDBObject(br, True)
                trans.Commit()
                trans.Dispose()
            End If
        End Using

    End Sub

#End Region

End Module
