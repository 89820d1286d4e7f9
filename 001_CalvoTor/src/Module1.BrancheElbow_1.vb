' Builds a branch-with-elbow fitting as an AutoCAD block definition and lets the user place one
' reference of it with a drag jig. The definition is built only the first time; later calls reuse
' it. It is drawn from Line entities in three groups of points, each group a chain of polar
' offsets: one group scaled by the smaller diameter, one by the larger diameter, and a third
' around a second origin offset. Sizes come from the DN pair through a lookup table and from
' shared module fields (kf1, kf2, kfb1, kfb2, udaljenost5, udaljenost6), so those fields must be
' set before the call. Only when the insertion is committed does the method hand on to
' Elbow45forBrancheElbow_1 and Branche45forBrancheElbow_1.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Windows

Partial Public Module Module1


    ''' <summary>
    ''' strdn is expected as two sizes joined by "/", decDNveci and decDNmanji are the larger and
    ''' smaller nominal diameters, and dbRot is the rotation given to the inserted reference.
    ''' imeLejera becomes part of the block name. strTocka is not read here; it is only passed on
    ''' indirectly through the follow-up calls.
    ''' </summary>
    Public Sub BrancheElbow_1(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim Split() As String, NazivOformljen As String

        ' strdn must contain at least one "/", because Split(1) is read both here and after the
        ' insertion; otherwise an IndexOutOfRangeException is thrown. For example, "110/75" gives
        ' NazivOformljen = "11075".
        Split = strdn.Split("/")
        NazivOformljen = Split(0) & Split(1)


        ' kf3 and kf4 are shared module fields, so they are reset first. Without the reset, a DN
        ' pair missing from the table below would silently keep the previous call's values; with
        ' it, such a pair gets 0 for both.
        kf3 = 0.0
        kf4 = 0.0
        ' Equal-size pairs set only kf4, so kf3 stays 0 and the point Ma below coincides with M.
        ' kf4 is written in this table but is not read anywhere in this method.
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.025
        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569

        ' Reducing pairs also set kf3, the sideways shift from M to Ma. Example: 110 with 75 gives
        ' kf4 = 17.6049 and kf3 = 1.75, so the whole upper part of the drawing moves 1.75 units to
        ' the right.
        If decDNveci = 50 And decDNmanji = 32 Then kf4 = 10.2969 : kf3 = 0.9
        If decDNveci = 75 And decDNmanji = 50 Then kf4 = 13.0848 : kf3 = 1.25
        If decDNveci = 110 And decDNmanji = 50 Then kf4 = 15.5597 : kf3 = 3.0
        If decDNveci = 110 And decDNmanji = 75 Then kf4 = 17.6049 : kf3 = 1.75
        If decDNveci = 125 And decDNmanji = 75 Then kf4 = 19.603 : kf3 = 2.5
        If decDNveci = 125 And decDNmanji = 110 Then kf4 = 23.0857 : kf3 = 0.75
        If decDNveci = 160 And decDNmanji = 110 Then kf4 = 25.5606 : kf3 = 2.5
        If decDNveci = 160 And decDNmanji = 125 Then kf4 = 27.5033 : kf3 = 1.75
        If decDNveci = 200 And decDNmanji = 160 Then kf4 = 34.8648 : kf3 = 2.0
        If decDNveci = 250 And decDNmanji = 200 Then kf4 = 43.581 : kf3 = 2.5

        ' The scale factors are size ratios against 32. The operands are integers, but / divides
        ' in floating point. Example 110/75: fkdn = 3.4375, oznakamanji = kfdn = 2.34375 and
        ' oznakaveci ≈ 1.4667. oznakaveci is not used after this point.
        Dim fkdn As Double = decDNveci / 32
        Dim oznakaveci As Double = decDNveci / decDNmanji
        Dim oznakamanji As Double = decDNmanji / 32
        Dim kfdn As Double = oznakamanji

        ' Everything works on the active document's database; the editor used for the jig comes
        ' from the same document.
        Dim acDocMgr As DocumentCollection = Core.Application.DocumentManager
        Dim acCurDb As Database
        Dim acDoc As Document = acDocMgr.MdiActiveDocument
        acCurDb = acDoc.Database
        Dim ORIGINAL As New Point3d(0.0, 0.0, 0.0)
        ' Every exit path, including the Exit Sub statements inside, leaves through this Using
        ' block. A transaction that was not committed is disposed and rolled back, so nothing
        ' built inside it survives a cancelled drag.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTblRec As BlockTableRecord
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            '******************************************************pocetak bloka
            Dim seg As Line
            ' The block name depends only on imeLejera and strdn. Example: imeLejera "X" with
            ' strdn "110/75" gives "MELREMEXObe1_REALX11075". A different layer name or DN pair
            ' therefore produces a separate definition.
            If acBlkTbl.Has("MELREMEXObe1_REAL" & imeLejera & NazivOformljen) = False Then
                ' The block table was opened ForRead, so it must be upgraded to write before the
                ' new record can be added to it below.
                acBlkTbl.UpgradeOpen()
                acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = "MELREMEXObe1_REAL" & imeLejera & NazivOformljen
                ' udaljenost1 and udaljenost2 are shared fields that are set here but not read in
                ' this method. The offsets actually used, udaljenost5 and udaljenost6, must
                ' already hold values from elsewhere.
                udaljenost1 = 5.8478
                udaljenost2 = 5.8478

                Dim tom As New Point3d

                ' Every PolarPoint result is handled the same way: if it is Nothing, the default
                ' Point3d, which is (0,0,0), is used instead; otherwise it is cast back to
                ' Point3d. The angle arguments are multiples of π/4 in radians: 0.785 is 45°,
                ' 1.571 is 90°, 2.356 is 135°, 3.142 is 180°, 3.927 is 225°, 4.712 is 270° and
                ' 5.498 is 315°. M uses 180° with distance udaljenost5.
                Dim object19 = PolarPoint(ORIGINAL, 3.141592653 * (1), udaljenost5)
                If object19 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object19, Point3d)
                End If
                Dim M As Point3d = tom

                ' Mb, 90° from the origin at distance udaljenost6, is the anchor for the third
                ' group of points built near the end of this branch.
                Dim object19a = PolarPoint(ORIGINAL, 1.57079633 * (1), udaljenost6)
                If object19a Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object19a, Point3d)
                End If
                Dim Mb As Point3d = tom

                ' Ma is M moved by kf3 at 0°. Both the small-diameter group and the large-diameter
                ' group are measured from Ma, so kf3 shifts both of them together.
                Dim object1Ab = PolarPoint(M, 0, kf3)
                If object1Ab Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object1Ab, Point3d)
                End If
                Dim Ma As Point3d = tom

                ' A sits 1.6·fkdn above Ma. For 110/75 that is 5.5 units, after which B lies a
                ' further 1.6·oznakamanji = 3.75 units to the right of A.
                Dim object1A = PolarPoint(Ma, 1.57079633 * (1), 1.6 * fkdn)
                If object1A Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object1A, Point3d)
                End If
                Dim A As Point3d = tom

                Dim object2 = PolarPoint(A, 0 * (1), 1.6 * oznakamanji)
                If object2 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object2, Point3d)
                End If
                Dim B As Point3d = tom

                ' pt1 and pt0 lie on the horizontal through A. pt1 is 0.6627·oznakamanji·kf2 to
                ' the left. pt0 is to the right by the same term plus 3.2·oznakamanji. They end
                ' the uncolored connecting lines drawn further down.
                Dim object2A = PolarPoint(A, 3.14159265 * (1), 0.6627 * oznakamanji * kf2)
                If object2A Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object2A, Point3d)
                End If
                Dim pt1 As Point3d = tom

                Dim object3 = PolarPoint(A, 0 * (1), 3.2 * oznakamanji + 0.6627 * oznakamanji * kf2)
                If object3 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object3, Point3d)
                End If
                Dim pt0 As Point3d = tom

                ' EC is taken at 45° from B. Its distance shrinks as kfb2 grows and is scaled by
                ' kf2 and by the smaller diameter, so this group of points moves with those shared
                ' fields.
                Dim object2C = PolarPoint(B, 0.785398164 * (1), (6.2409 - kfb2) * oznakamanji * kf2 + 0.4 * oznakamanji)
                If object2C Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object2C, Point3d)
                End If
                Dim EC As Point3d = tom

                ' G is 2.3·oznakamanji at 315° from EC, and H is 4.6·oznakamanji back along 135°.
                ' G and H therefore form an edge twice the length of the EC–G offset, lying on the
                ' same diagonal.
                Dim object3A = PolarPoint(EC, 5.49778714 * (1), 2.3 * oznakamanji)
                If object3A Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object3A, Point3d)
                End If
                Dim G As Point3d = tom

                Dim object4 = PolarPoint(G, 2.35619449 * (1), 4.6 * oznakamanji)
                If object4 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object4, Point3d)
                End If
                Dim H As Point3d = tom

                ' I1, J, K and L step away from G through 225°, 135°, 225° and 180°. They outline
                ' one side of the small-diameter end; the step widths scale with oznakamanji and
                ' kf2.
                Dim object4A = PolarPoint(G, 3.92699082 * (1), 0.4 * oznakamanji * kf2)
                If object4A Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object4A, Point3d)
                End If
                Dim I1 As Point3d = tom

                Dim object5 = PolarPoint(I1, 2.35619449 * (1), 0.3 * oznakamanji)
                If object5 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object5, Point3d)
                End If
                Dim J As Point3d = tom

                Dim object5A = PolarPoint(J, 3.92699082 * (1), 2.0 * oznakamanji * kf2)
                If object5A Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object5A, Point3d)
                End If
                Dim K As Point3d = tom

                Dim object5B = PolarPoint(K, 3.14159265 * (1), 0.5657 * oznakamanji)
                If object5B Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object5B, Point3d)
                End If
                Dim L As Point3d = tom

                ' Na, O, P and R repeat that chain starting from H, with the 135° step turned to
                ' 315° and a final 270° step. This gives the opposite side of the same outline.
                Dim object5C = PolarPoint(H, 3.92699082 * (1), 0.4 * oznakamanji * kf2)
                If object5C Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object5C, Point3d)
                End If
                Dim Na As Point3d = tom

                Dim object5D = PolarPoint(Na, 5.49778714 * (1), 0.3 * oznakamanji)
                If object5D Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object5D, Point3d)
                End If
                Dim O As Point3d = tom

                Dim object5E = PolarPoint(O, 3.92699082 * (1), 2.0 * oznakamanji * kf2)
                If object5E Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object5E, Point3d)
                End If
                Dim P As Point3d = tom

                Dim object5F = PolarPoint(P, 4.71238898 * (1), 0.5657 * oznakamanji)
                If object5F Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object5F, Point3d)
                End If
                Dim R As Point3d = tom

                ' The outline segments get color index 50 explicitly. Every segment is passed
                ' through SetDatabaseDefaults first, so any property not set here comes from the
                ' drawing's current settings.
                seg = New Line(G, H)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(G, I1)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(H, Na)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(I1, Na)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(J, K)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(O, P)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(K, L)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(P, R)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(K, P)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(L, R)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)
                ' These two links from L to pt0 and from R to pt1 get no ColorIndex, so they keep
                ' the color assigned by SetDatabaseDefaults.
                seg = New Line(L, pt0)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)
                seg = New Line(R, pt1)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                ' Oa lies left of Ma by the pt1 offset plus (4.4 − kfb1)·fkdn·kf1 + 0.4·fkdn. This
                ' places the large-diameter end beyond pt1 by an amount that grows with fkdn and
                ' shrinks as kfb1 grows.
                Dim object14a = PolarPoint(Ma, 3.14159265 * (1), 0.6627 * oznakamanji * kf2 + (4.4 - kfb1) * fkdn * kf1 + 0.4 * fkdn)
                If object14a Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object14a, Point3d)
                End If
                Dim Oa As Point3d = tom

                ' S is 1.6·fkdn below Oa and T is 3.2·fkdn above S, so Oa is the midpoint of the
                ' vertical edge S–T. For DN 110 that edge runs 5.5 below Oa and 5.5 above it.
                Dim object14 = PolarPoint(Oa, 4.71238898 * (1), 1.6 * fkdn)
                If object14 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object14, Point3d)
                End If
                Dim S As Point3d = tom

                Dim object15 = PolarPoint(S, 1.57079633 * (1), 3.2 * fkdn)
                If object15 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15, Point3d)
                End If
                Dim T As Point3d = tom

                seg = New Line(S, T)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                ' U, V, W and X step from S: 0.5657·fkdn at 315°, then alternating horizontal runs
                ' scaled by kf1 and 0.3·fkdn drops. Together they form the lower stepped profile.
                Dim object16 = PolarPoint(S, 5.49778714 * (1), 0.5657 * fkdn)
                If object16 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object16, Point3d)
                End If
                Dim U As Point3d = tom

                seg = New Line(S, U)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object17 = PolarPoint(U, 0 * (1), 2.0 * fkdn * kf1)
                If object17 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object17, Point3d)
                End If
                Dim V As Point3d = tom

                seg = New Line(U, V)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object17a = PolarPoint(V, 4.71238898 * (1), 0.3 * fkdn)
                If object17a Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object17a, Point3d)
                End If
                Dim W As Point3d = tom

                seg = New Line(V, W)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object17b = PolarPoint(W, 0 * (1), 0.4 * fkdn * kf1)
                If object17b Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object17b, Point3d)
                End If
                Dim X As Point3d = tom

                seg = New Line(W, X)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                ' YY, Z, AA and AB mirror the lower steps upward from T, using 45° and 90° where
                ' the lower chain used 315° and 270°.
                Dim object17c = PolarPoint(T, 0.78539816 * (1), 0.5657 * fkdn)
                If object17c Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object17c, Point3d)
                End If
                Dim YY As Point3d = tom

                seg = New Line(T, YY)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object18 = PolarPoint(YY, 0 * (1), 2.0 * fkdn * kf1)
                If object18 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object18, Point3d)
                End If
                Dim Z As Point3d = tom

                seg = New Line(YY, Z)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object19b = PolarPoint(Z, 1.57079633 * (1), 0.3 * fkdn)
                If object19b Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object19b, Point3d)
                End If
                Dim AA As Point3d = tom

                seg = New Line(Z, AA)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object19c = PolarPoint(AA, 0 * (1), 0.4 * fkdn * kf1)
                If object19c Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object19c, Point3d)
                End If
                Dim AB As Point3d = tom

                seg = New Line(AA, AB)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                ' These segments close the stepped profile: W to AA, U to YY and X to AB. They
                ' join the lower and upper chains.
                seg = New Line(W, AA)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(U, YY)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(X, AB)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                ' AC and AM are never used as the start of a chain. They only serve as ends of the
                ' connecting lines from pt1 and to AU: AC lies 0.7·fkdn below AB, and AM lies
                ' 0.7·fkdn above X.
                Dim object17e = PolarPoint(AB, 4.71238898 * (1), 0.7 * fkdn)
                If object17e Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object17e, Point3d)
                End If
                Dim AC As Point3d = tom

                Dim AM As Point3d
                Dim object14ir = PolarPoint(X, 1.57079633 * (1), 0.7 * fkdn)
                If object14ir Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object14ir, Point3d)
                End If
                AM = tom

                ' AN lies right of Ma. Its distance is (3.2 + 0.6627)·oznakamanji plus the same
                ' (4.4 − kfb1)·fkdn·kf1 + 0.4·fkdn term used for Oa, so the two large-diameter
                ' ends share their extension rule.
                Dim object15ir = PolarPoint(Ma, 0 * (1), (3.2 + 0.6627) * oznakamanji + (4.4 - kfb1) * fkdn * kf1 + 0.4 * fkdn)
                If object15ir Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15ir, Point3d)
                End If
                Dim AN As Point3d = tom

                ' AO is 2.3·fkdn below AN and AP is 4.6·fkdn above AO, so AN is the midpoint of
                ' AO–AP. This end edge is longer than S–T, which measures 3.2·fkdn.
                Dim object15ica = PolarPoint(AN, 4.71238898 * (1), 2.3 * fkdn)
                If object15ica Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15ica, Point3d)
                End If
                Dim AO As Point3d = tom

                Dim object15ird = PolarPoint(AO, 1.57079633 * (1), 4.6 * fkdn)
                If object15ird Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15ird, Point3d)
                End If
                Dim AP As Point3d = tom

                seg = New Line(AO, AP)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                ' AR through AY repeat the stepped profile leftward from AO and AP, with the
                ' angles mirrored. AT–AX and AU–AY close it, in the same way W–AA and U–YY did on
                ' the other end.
                Dim object15a = PolarPoint(AO, 3.14159265 * (1), 0.4 * fkdn * kf1)
                If object15a Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15a, Point3d)
                End If
                Dim AR As Point3d = tom

                seg = New Line(AO, AR)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object15b = PolarPoint(AR, 1.57079633 * (1), 0.3 * fkdn)
                If object15b Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15b, Point3d)
                End If
                Dim [AS] As Point3d = tom

                seg = New Line(AR, [AS])
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object15c = PolarPoint([AS], 3.14159265 * (1), 2 * fkdn * kf1)
                If object15c Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15c, Point3d)
                End If
                Dim AT As Point3d = tom

                seg = New Line([AS], AT)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object15d = PolarPoint(AT, 2.35619449 * (1), 0.5657 * fkdn)
                If object15d Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15d, Point3d)
                End If
                Dim AU As Point3d = tom

                seg = New Line(AT, AU)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object15e = PolarPoint(AP, 3.14159265 * (1), 0.4 * fkdn * kf1)
                If object15e Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15e, Point3d)
                End If
                Dim AV As Point3d = tom

                seg = New Line(AP, AV)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object15f = PolarPoint(AV, 4.71238898 * (1), 0.3 * fkdn)
                If object15f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object15f, Point3d)
                End If
                Dim AW As Point3d = tom

                seg = New Line(AV, AR)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object16el = PolarPoint(AW, 3.14159265 * (1), 2 * fkdn * kf1)
                If object16el Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object16el, Point3d)
                End If
                Dim AX As Point3d = tom

                seg = New Line(AW, AX)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                Dim object16f = PolarPoint(AX, 3.92699082 * (1), 0.5657 * fkdn)
                If object16f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object16f, Point3d)
                End If
                Dim AY As Point3d = tom

                seg = New Line(AX, AY)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(AT, AX)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(AU, AY)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                ' These uncolored lines tie the three parts together: AY to pt0, pt1 to AC, and AM
                ' to AU.
                seg = New Line(AY, pt0)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(pt1, AC)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(AM, AU)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                ' ED10 and ED11 lie 1.6·kfdn left and right of Mb. ED12 drops 0.6627·kfdn below
                ' ED11, and ED rises the same amount above ED10. kfdn equals oznakamanji, so this
                ' group scales with the smaller diameter.
                Dim object01a = PolarPoint(Mb, 0 * (1), 1.6 * kfdn)
                If object01a Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object01a, Point3d)
                End If
                Dim ED11 As Point3d = tom

                Dim object2A1 = PolarPoint(Mb, 3.14159265 * (1), 1.6 * kfdn)
                If object2A1 Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object2A1, Point3d)
                End If
                Dim ED10 As Point3d = tom

                Dim object02a = PolarPoint(ED11, 4.71238898 * (1), 0.6627 * kfdn)
                If object02a Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object02a, Point3d)
                End If
                Dim ED12 As Point3d = tom

                Dim object2B = PolarPoint(ED10, 1.57079633 * (1), 0.6627 * kfdn)
                If object2B Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object2B, Point3d)
                End If
                Dim ED As Point3d = tom

                ' ED1 (225° from ED) and ED2 (315° from ED1) only serve as ends of the uncolored
                ' sloped lines ED–ED1 and ED12–ED2.
                Dim object0c = PolarPoint(ED, 3.92699082 * (1), 2 * kfdn * kf2)
                If object0c Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object0c, Point3d)
                End If
                Dim ED1 As Point3d = tom

                seg = New Line(ED, ED1)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                Dim object0d = PolarPoint(ED1, 5.49778714 * (1), 3.2 * kfdn)
                If object0d Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object0d, Point3d)
                End If
                Dim ED2 As Point3d = tom

                seg = New Line(ED12, ED2)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                ' ED8 is 2·kfdn·kf2 above ED, and ED6 is 3.2·kfdn to the right of ED8. ED12–ED6
                ' and ED–ED8 are the uncolored sides leading to the colored end drawn below.
                Dim object1F = PolarPoint(ED, 1.57079633 * (1), 2 * kfdn * kf2)
                If object1F Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object1F, Point3d)
                End If
                Dim ED8 As Point3d = tom

                seg = New Line(ED, ED8)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                Dim object00d = PolarPoint(ED8, 0 * (1), 3.2 * kfdn)
                If object00d Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object00d, Point3d)
                End If
                Dim ED6 As Point3d = tom

                seg = New Line(ED12, ED6)
                seg.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(seg)

                ' ED7, ED13, ED14 and ED15 climb from ED6, while ED3, ED4, ED5 and ED9 climb from
                ' ED8. Each chain alternates a 0.3·kfdn inward step with a rise scaled by kf2,
                ' mirroring the stepped ends of the other groups.
                Dim object00e = PolarPoint(ED6, 0.78539816 * (1), 0.5657 * kfdn)
                If object00e Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object00e, Point3d)
                End If
                Dim ED7 As Point3d = tom

                Dim object00f = PolarPoint(ED7, 1.57079633 * (1), 2 * kfdn * kf2)
                If object00f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object00f, Point3d)
                End If
                Dim ED13 As Point3d = tom

                Dim object01f = PolarPoint(ED13, 0 * (1), 0.3 * kfdn)
                If object01f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object01f, Point3d)
                End If
                Dim ED14 As Point3d = tom

                Dim object10f = PolarPoint(ED14, 1.57079633 * (1), 0.4 * kfdn * kf2)
                If object10f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object10f, Point3d)
                End If
                Dim ED15 As Point3d = tom

                Dim object02f = PolarPoint(ED8, 2.35619449 * (1), 0.5657 * kfdn)
                If object02f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object02f, Point3d)
                End If
                Dim ED3 As Point3d = tom

                Dim object03f = PolarPoint(ED3, 1.57079633 * (1), 2 * kfdn * kf2)
                If object03f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object03f, Point3d)
                End If
                Dim ED4 As Point3d = tom

                Dim object05f = PolarPoint(ED4, 3.14159265 * (1), 0.3 * kfdn)
                If object05f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object05f, Point3d)
                End If
                Dim ED5 As Point3d = tom

                Dim object06f = PolarPoint(ED5, 1.57079633 * (1), 0.4 * kfdn * kf2)
                If object06f Is Nothing Then
                    tom = New Point3d()
                Else
                    tom = DirectCast(object06f, Point3d)
                End If
                Dim ED9 As Point3d = tom

                ' This last set of colored segments outlines the stepped end above ED6 and ED8,
                ' and ends with the closing line from ED15 to ED9.
                seg = New Line(ED6, ED8)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED6, ED7)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED8, ED3)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED7, ED3)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED7, ED13)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED3, ED4)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED14, ED5)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED14, ED15)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED5, ED9)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                seg = New Line(ED15, ED9)
                seg.SetDatabaseDefaults(acCurDb)
                seg.ColorIndex = 50
                acBlkTblRec.AppendEntity(seg)

                ' Add puts the record into the block table and gives it an ObjectId.
                ' AddNewlyCreatedDBObject then hands it to the transaction, so a rollback removes
                ' the definition together with all entities appended to it.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' The id is read back through the table indexer by name; it is the same record
                ' that was just added.
                Dim btrId As ObjectId
                btrId = acBlkTbl(acBlkTblRec.Name)

                '**** insert
                Dim acEd = acDoc.Editor
                ' The reference starts at the origin. The jig is responsible for its position, and
                ' only its rotation is preset, from dbRot.
                Dim brefA As New BlockReference(ORIGINAL, btrId)

                ' identifikator is a shared flag. It is cleared before the drag so that a value
                ' left over from an earlier call cannot count as acceptance.
                identifikator = 0
                brefA.Rotation = dbRot

                Dim jig As New insertBlock(brefA)
                acEd.Drag(jig)
                ' A flag of 1 after Drag returns commits the new definition. Any other value
                ' exits, and the rollback also drops the freshly built definition, so the next
                ' call rebuilds it from the current shared factors.
                If identifikator = 1 Then
                    acTrans.Commit()
                Else
                    Exit Sub
                End If
            Else
                '******************************************************umetanje bloka

                Dim btrId = acBlkTbl("MELREMEXObe1_REAL" & imeLejera & NazivOformljen)

                '**** insert
                Dim bref As New BlockReference(ORIGINAL, btrId)

                ' Same reset and acceptance rule as the first branch. Here only the insertion
                ' itself depends on the flag.
                identifikator = 0
                bref.Rotation = dbRot

                Dim jig1 As New insertBlock(bref)
                acDoc.Editor.Drag(jig1)
                If identifikator = 1 Then
                    acTrans.Commit()
                Else
                    Exit Sub
                End If
            End If
        End Using
        ' The follow-up calls run only after a committed insertion, because both uncommitted paths
        ' leave through Exit Sub before reaching this point.
        If identifikator = 1 Then
            ' The elbow receives "DN " plus the second part of strdn, for example "DN 75" for
            ' "110/75", and the smaller-diameter scale kfdn. Both calls pass the shared rotacija
            ' and strLejer, not dbRot and imeLejera, so those fields must hold the wanted rotation
            ' and layer.
            Elbow45forBrancheElbow_1("DN " & Split(1), kfdn, rotacija, strTocka, strLejer)
            Branche45forBrancheElbow_1(strdn, decDNveci, decDNmanji, rotacija, strTocka, strLejer)
        End If
    End Sub

End Module
