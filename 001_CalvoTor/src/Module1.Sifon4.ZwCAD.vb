' Draws a symbol made of lines and one circle in the active ZwCAD drawing and lets the user place
' it as a block reference. Sifon4 works inside one transaction. If the block table has no
' definition under the name built from a fixed prefix, imeLejera and decDNveci, it first builds
' one around the origin; otherwise it reuses the existing one. In both paths a reference is
' dragged through insertBlock and Editor.Drag, and the module-level flag identifikator decides
' afterwards whether it is kept. A kept reference gets ISSObjekt extended data built from
' module-level values (kf1, Mat_kan, Tip_kan, Pro_kan, strLejer) and is appended to model space
' before the commit.
Partial Public Module Module1

    ''' <summary>
    ''' strdn goes into extended data slot 7, imeLejera and decDNveci form the block name, and dbRot
    ''' is the rotation the dragged reference starts with.
    ''' </summary>
    Public Sub Sifon4(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As ZwSoft.ZwCAD.DatabaseServices.Database = doc.Database
        ' b and H are both 1.5625, and every length below is a multiple of them, partly scaled by
        ' kf1; for example the square's half-width 4b is 6.25.
        Dim b As Double = 25 / 16
        Dim H As Double = 25 / 16
        Dim P0 As New ZwSoft.ZwCAD.Geometry.Point3d(0.0, 0.0, 0.0)
        ' Nothing is kept unless Commit runs; if the Using block ends without a commit, the
        ' transaction is aborted and every object created in it is discarded, including a new
        ' block definition.
        Using tr As ZwSoft.ZwCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()

            Dim bt As ZwSoft.ZwCAD.DatabaseServices.BlockTable = CType(tr.GetObject(db.BlockTableId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead), ZwSoft.ZwCAD.DatabaseServices.BlockTable)

            ' The name depends only on imeLejera and decDNveci, not on kf1, so a definition built
            ' earlier is reused with the kf1 proportions it was built with.
            If bt.Has("ISSOsif4_REAL" & imeLejera & decDNveci.ToString) = False Then

                ''''''''''''''''''Odredjivanje tocaka 
                bt.UpgradeOpen()

                ' The table was opened for read and upgraded before Add; Explodable = False
                ' prevents references to this definition from being exploded.
                Dim btr3 As New ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord
                btr3.Name = "ISSOsif4_REAL" & imeLejera & decDNveci.ToString
                btr3.Explodable = False
                bt.Add(btr3)
                tr.AddNewlyCreatedDBObject(btr3, True)
                ' Angles are radians: 0 points right, 1.5708 up, 3.1416 left, 4.7124 down, and the
                ' others are the 45-degree diagonals. With kf1 = 1, P1 = (0, 6.25) and P2 = (0,
                ' 6.25 + 7.5) = (0, 13.75).
                Dim P1 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P0, 1.57079633, 4 * b)
                Dim P2 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P1, 1.57079633, 4.4 * b * kf1 + 0.4 * b)
                ' P3 and P4 lie 2.3H on either side of x = 0, at (3.594, 13.75) and (-3.594,
                ' 13.75), so the upper stub is centred on the y-axis.
                Dim P3 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P2, 0, 2.3 * H)
                Dim P4 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P3, 3.14159265, 4.6 * H)
                Dim P5 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P3, 4.71238898, 0.4 * H * kf1)
                Dim P6 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P5, 3.14159265, 0.3 * H)
                Dim P7 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P6, 4.71238898, 2 * H * kf1)
                ' 0.5657 is about 0.4 times the square root of 2, so each diagonal step moves 0.4H
                ' along both axes. P8 is 0.4H left of and below P7, and P13 mirrors this to the
                ' right, which narrows the stub inward.
                Dim P8 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P7, 3.92699082, 0.5657 * H)
                ' P9 ends 0.4H·kf1 + 2H·kf1 + 0.4H + 2H·kf1 = 4.4H·kf1 + 0.4H below P2, exactly
                ' the P1–P2 gap because H = b, so P9 and P14 lie on the square's top edge y = 4b
                ' for any kf1. With kf1 = 1 the descent is from 13.75 to 6.25.
                Dim P9 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P8, 4.71238898, 2 * H * kf1)
                Dim P10 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P4, 4.71238898, 0.4 * H * kf1)
                Dim P11 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P10, 0, 0.3 * H)
                Dim P12 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P11, 4.71238898, 2 * H * kf1)
                Dim P13 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P12, 5.49778714, 0.5657 * H)
                Dim P14 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P13, 4.71238898, 2 * H * kf1)

                ' leva1 to leva4 close the rectangle P3-P4-P10-P5 at the stub's outer end; all
                ' outline entities use ColorIndex 50 unless noted.
                Dim leva1 As New ZwSoft.ZwCAD.DatabaseServices.Line(P3, P4)
                leva1.SetDatabaseDefaults(db)
                leva1.ColorIndex = 50
                btr3.AppendEntity(leva1)
                Dim leva2 As New ZwSoft.ZwCAD.DatabaseServices.Line(P3, P5)
                leva2.SetDatabaseDefaults(db)
                leva2.ColorIndex = 50
                btr3.AppendEntity(leva2)
                Dim leva3 As New ZwSoft.ZwCAD.DatabaseServices.Line(P4, P10)
                leva3.SetDatabaseDefaults(db)
                leva3.ColorIndex = 50
                btr3.AppendEntity(leva3)
                Dim leva4 As New ZwSoft.ZwCAD.DatabaseServices.Line(P5, P10)
                leva4.SetDatabaseDefaults(db)
                leva4.ColorIndex = 50
                btr3.AppendEntity(leva4)
                ' leva5 and leva6 are the walls 0.3H inside the rectangle's sides, leva7 and leva8
                ' the inward diagonals, and leva9 and leva10 the cross lines at both ends of the
                ' diagonals.
                Dim leva5 As New ZwSoft.ZwCAD.DatabaseServices.Line(P6, P7)
                leva5.SetDatabaseDefaults(db)
                leva5.ColorIndex = 50
                btr3.AppendEntity(leva5)
                Dim leva6 As New ZwSoft.ZwCAD.DatabaseServices.Line(P11, P12)
                leva6.SetDatabaseDefaults(db)
                leva6.ColorIndex = 50
                btr3.AppendEntity(leva6)
                Dim leva7 As New ZwSoft.ZwCAD.DatabaseServices.Line(P7, P8)
                leva7.SetDatabaseDefaults(db)
                leva7.ColorIndex = 50
                btr3.AppendEntity(leva7)
                Dim leva8 As New ZwSoft.ZwCAD.DatabaseServices.Line(P12, P13)
                leva8.SetDatabaseDefaults(db)
                leva8.ColorIndex = 50
                btr3.AppendEntity(leva8)
                Dim leva9 As New ZwSoft.ZwCAD.DatabaseServices.Line(P7, P12)
                leva9.SetDatabaseDefaults(db)
                leva9.ColorIndex = 50
                btr3.AppendEntity(leva9)
                Dim leva10 As New ZwSoft.ZwCAD.DatabaseServices.Line(P8, P13)
                leva10.SetDatabaseDefaults(db)
                leva10.ColorIndex = 50
                btr3.AppendEntity(leva10)
                ' desna1 and desna2 set no ColorIndex, so they keep the colour applied by
                ' SetDatabaseDefaults.
                Dim desna1 As New ZwSoft.ZwCAD.DatabaseServices.Line(P8, P9)
                desna1.SetDatabaseDefaults(db)
                btr3.AppendEntity(desna1)
                Dim desna2 As New ZwSoft.ZwCAD.DatabaseServices.Line(P13, P14)
                desna2.SetDatabaseDefaults(db)
                btr3.AppendEntity(desna2)
                ' The lower stub mirrors the upper one across the x-axis. Every step up becomes a
                ' step down, P17 starts on the left instead of the right, and the diagonals use
                ' pi/4 and 3pi/4 in place of 7pi/4 and 5pi/4, so P23 and P28 end on the bottom
                ' edge y = -4b.
                Dim P15 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P0, 4.71238898, 4 * b)
                Dim P16 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P15, 4.71238898, 4.4 * b * kf1 + 0.4 * b)
                Dim P17 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P16, 3.14159265, 2.3 * H)
                Dim P18 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P17, 0, 4.6 * H)
                Dim P19 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P17, 1.57079633, 0.4 * H * kf1)
                Dim P20 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P19, 0, 0.3 * H)
                Dim P21 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P20, 1.57079633, 2 * H * kf1)
                Dim P22 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P21, 0.78539816, 0.5657 * H)
                Dim P23 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P22, 1.57079633, 2 * H * kf1)
                Dim P24 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P18, 1.57079633, 0.4 * H * kf1)
                Dim P25 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P24, 3.14159265, 0.3 * H)
                Dim P26 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P25, 1.57079633, 2 * H * kf1)
                Dim P27 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P26, 2.35619449, 0.5657 * H)
                Dim P28 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P27, 1.57079633, 2 * H * kf1)

                Dim G1 As New ZwSoft.ZwCAD.DatabaseServices.Line(P17, P18)
                G1.SetDatabaseDefaults(db)
                G1.ColorIndex = 50
                btr3.AppendEntity(G1)
                Dim G2 As New ZwSoft.ZwCAD.DatabaseServices.Line(P17, P19)
                G2.SetDatabaseDefaults(db)
                G2.ColorIndex = 50
                btr3.AppendEntity(G2)
                Dim G3 As New ZwSoft.ZwCAD.DatabaseServices.Line(P18, P24)
                G3.SetDatabaseDefaults(db)
                G3.ColorIndex = 50
                btr3.AppendEntity(G3)
                Dim G4 As New ZwSoft.ZwCAD.DatabaseServices.Line(P19, P24)
                G4.SetDatabaseDefaults(db)
                G4.ColorIndex = 50
                btr3.AppendEntity(G4)
                Dim G5 As New ZwSoft.ZwCAD.DatabaseServices.Line(P20, P21)
                G5.SetDatabaseDefaults(db)
                G5.ColorIndex = 50
                btr3.AppendEntity(G5)
                Dim G6 As New ZwSoft.ZwCAD.DatabaseServices.Line(P25, P26)
                G6.SetDatabaseDefaults(db)
                G6.ColorIndex = 50
                btr3.AppendEntity(G6)
                Dim G7 As New ZwSoft.ZwCAD.DatabaseServices.Line(P21, P22)
                G7.SetDatabaseDefaults(db)
                G7.ColorIndex = 50
                btr3.AppendEntity(G7)
                Dim G8 As New ZwSoft.ZwCAD.DatabaseServices.Line(P26, P27)
                G8.SetDatabaseDefaults(db)
                G8.ColorIndex = 50
                btr3.AppendEntity(G8)
                Dim G9 As New ZwSoft.ZwCAD.DatabaseServices.Line(P21, P26)
                G9.SetDatabaseDefaults(db)
                G9.ColorIndex = 50
                btr3.AppendEntity(G9)
                Dim G10 As New ZwSoft.ZwCAD.DatabaseServices.Line(P22, P27)
                G10.SetDatabaseDefaults(db)
                G10.ColorIndex = 50
                btr3.AppendEntity(G10)
                ' G11 and G12, like desna1 and desna2, keep the default colour.
                Dim G11 As New ZwSoft.ZwCAD.DatabaseServices.Line(P22, P23)
                G11.SetDatabaseDefaults(db)
                btr3.AppendEntity(G11)
                Dim G12 As New ZwSoft.ZwCAD.DatabaseServices.Line(P27, P28)
                G12.SetDatabaseDefaults(db)
                btr3.AppendEntity(G12)

                ' With a radius of 3H = 4.6875, the circle sits inside the square, whose
                ' half-width is 4b = 6.25.
                Dim Krug2 As New ZwSoft.ZwCAD.DatabaseServices.Circle
                Krug2.SetDatabaseDefaults(db)
                Krug2.Center = P0
                Krug2.Radius = 3 * H
                Krug2.ColorIndex = 50
                btr3.AppendEntity(Krug2)

                ' P29 = (-6.25, 0) and ugao2 = (6.25, 0). U1 to U4 are the square's corners
                ' (±6.25, ±6.25), and U5 and U6 sit on its left edge at y = ±1.6b = ±2.5.
                Dim P29 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P0, 3.14159265, 4 * b)
                Dim U1 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P29, 1.57079633, 4 * b)
                Dim U2 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P29, 4.71238898, 4 * b)
                Dim ugao2 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P0, 0, 4 * b)
                Dim U3 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ugao2, 1.57079633, 4 * b)
                Dim U4 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ugao2, 4.71238898, 4 * b)
                Dim U5 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P29, 1.57079633, 1.6 * b)
                Dim U6 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P29, 4.71238898, 1.6 * b)

                ' LU1 is the left edge, LU2 the right edge, LU3 the bottom and LU4 the top of the
                ' square.
                Dim LU1 As New ZwSoft.ZwCAD.DatabaseServices.Line(U1, U2)
                LU1.SetDatabaseDefaults(db)
                LU1.ColorIndex = 50
                btr3.AppendEntity(LU1)
                Dim LU2 As New ZwSoft.ZwCAD.DatabaseServices.Line(U3, U4)
                LU2.SetDatabaseDefaults(db)
                LU2.ColorIndex = 50
                btr3.AppendEntity(LU2)
                Dim LU3 As New ZwSoft.ZwCAD.DatabaseServices.Line(U2, U4)
                LU3.SetDatabaseDefaults(db)
                LU3.ColorIndex = 50
                btr3.AppendEntity(LU3)
                Dim LU4 As New ZwSoft.ZwCAD.DatabaseServices.Line(U1, U3)
                LU4.SetDatabaseDefaults(db)
                LU4.ColorIndex = 50
                btr3.AppendEntity(LU4)

                ' ZT2 lies left of the square by the same 4.4b·kf1 + 0.4b that the stubs extend,
                ' so with kf1 = 1 it is (-13.75, 0). ZT3 and ZT4 are then at y = -2.5 and y = 2.5,
                ' and LZ1 joining them is 3.2b = 5 long.
                Dim ZT2 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(P29, 3.14159265, 4.4 * b * kf1 + 0.4 * b)
                Dim ZT3 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZT2, 4.71238898, 1.6 * b)
                Dim ZT4 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZT3, 1.57079633, 3.2 * b)

                Dim LZ1 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZT3, ZT4)
                LZ1.SetDatabaseDefaults(db)
                LZ1.ColorIndex = 50
                btr3.AppendEntity(LZ1)

                ''PRIRUBNICA
                Dim ZTP1 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZT3, 5.49778714, 0.5657 * b)
                ' The flange chain starts 0.4b right of and below ZT3: with kf1 = 1, ZTP1 =
                ' (-13.125, -3.125).
                Dim LZTP1 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZT3, ZTP1)
                LZTP1.SetDatabaseDefaults(db)
                LZTP1.ColorIndex = 50
                btr3.AppendEntity(LZTP1)
                ' ZTP2 to ZTP4 step right 2b·kf1, down 0.3b, then right 0.4b·kf1, which with kf1 =
                ' 1 gives (-10, -3.125), (-10, -3.594) and (-9.375, -3.594).
                Dim ZTP2 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP1, 0, 2 * b * kf1)
                Dim LZTP2 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP1, ZTP2)
                LZTP2.SetDatabaseDefaults(db)
                LZTP2.ColorIndex = 50
                btr3.AppendEntity(LZTP2)
                Dim ZTP3 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP2, 4.71238898, 0.3 * b)
                Dim LZTP3 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP2, ZTP3)
                LZTP3.SetDatabaseDefaults(db)
                LZTP3.ColorIndex = 50
                btr3.AppendEntity(LZTP3)
                Dim ZTP4 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP3, 0, 0.4 * b * kf1)
                Dim LZTP4 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP3, ZTP4)
                LZTP4.SetDatabaseDefaults(db)
                LZTP4.ColorIndex = 50
                btr3.AppendEntity(LZTP4)
                ' ZTP5 to ZTP8 mirror ZTP1 to ZTP4 across the x-axis, starting from ZT4.
                Dim ZTP5 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZT4, 0.78539816, 0.5657 * b)
                Dim LZTP5 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZT4, ZTP5)
                LZTP5.SetDatabaseDefaults(db)
                LZTP5.ColorIndex = 50
                btr3.AppendEntity(LZTP5)
                Dim ZTP6 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP5, 0, 2 * b * kf1)
                Dim LZTP6 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP5, ZTP6)
                LZTP6.SetDatabaseDefaults(db)
                LZTP6.ColorIndex = 50
                btr3.AppendEntity(LZTP6)
                Dim ZTP7 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP6, 1.57079633, 0.3 * b)
                Dim LZTP7 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP6, ZTP7)
                LZTP7.SetDatabaseDefaults(db)
                LZTP7.ColorIndex = 50
                btr3.AppendEntity(LZTP7)
                Dim ZTP8 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP7, 0, 0.4 * b * kf1)
                Dim LZTP8 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP7, ZTP8)
                LZTP8.SetDatabaseDefaults(db)
                LZTP8.ColorIndex = 50
                btr3.AppendEntity(LZTP8)
                ' LZTP9, LZTP10 and LZTP11 are the verticals joining each mirrored pair, at x =
                ' -10, -13.125 and -9.375 when kf1 = 1.
                Dim LZTP9 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP3, ZTP7)
                LZTP9.SetDatabaseDefaults(db)
                LZTP9.ColorIndex = 50
                btr3.AppendEntity(LZTP9)
                Dim LZTP10 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP1, ZTP5)
                LZTP10.SetDatabaseDefaults(db)
                LZTP10.ColorIndex = 50
                btr3.AppendEntity(LZTP10)
                Dim LZTP11 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP4, ZTP8)
                LZTP11.SetDatabaseDefaults(db)
                LZTP11.ColorIndex = 50
                btr3.AppendEntity(LZTP11)

                ' ZTP9 ends at y = 1.6b + 0.4b + 0.3b - 0.7b = 1.6b, the same height as U5, so
                ' LZTP12 is horizontal. It runs from x = -4b - 2b·kf1 to the square's edge at -4b,
                ' a length of 2b·kf1 (3.125 when kf1 = 1). LZTP13 mirrors it, and both keep the
                ' default colour.
                Dim ZTP9 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP8, 4.71238898, 0.7 * b)
                Dim ZTP10 As ZwSoft.ZwCAD.Geometry.Point3d = PolarPoint(ZTP4, 1.57079633, 0.7 * b)
                Dim LZTP12 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP9, U5)
                LZTP12.SetDatabaseDefaults(db)
                btr3.AppendEntity(LZTP12)
                Dim LZTP13 As New ZwSoft.ZwCAD.DatabaseServices.Line(ZTP10, U6)
                LZTP13.SetDatabaseDefaults(db)
                btr3.AppendEntity(LZTP13)

                ' Every entity appended to btr3 is registered with the transaction, so the commit
                ' keeps it and an abort removes it together with the definition.
                For Each ent As ZwSoft.ZwCAD.DatabaseServices.Entity In New ZwSoft.ZwCAD.DatabaseServices.Entity() {leva1, leva2, leva3, leva4, leva5, leva6, leva7, leva8, leva9, leva10, desna1, desna2, G1, G2, G3, G4, G5, G6, G7, G8, G9, G10, G11, G12, Krug2, LU1, LU2, LU3, LU4, LZ1, LZTP1, LZTP2, LZTP3, LZTP4, LZTP5, LZTP6, LZTP7, LZTP8, LZTP9, LZTP10, LZTP11, LZTP12, LZTP13}
                    tr.AddNewlyCreatedDBObject(ent, True)
                Next

                ' The reference is inserted at the origin, and the drag supplies its final
                ' position.
                Dim btrID3 As ZwSoft.ZwCAD.DatabaseServices.ObjectId = bt.Item(btr3.Name)
                Dim bre3 As New ZwSoft.ZwCAD.DatabaseServices.BlockReference(P0, btrID3)
                ' Resetting the flag means a value left over from an earlier call cannot count as
                ' acceptance; the reference is kept only if identifikator reads 1 after Drag
                ' returns. Rotation is set first so that the preview shows dbRot.
                identifikator = 0
                bre3.Rotation = dbRot
                Dim dragEnt3 As New insertBlock(bre3)
                Dim res3 As ZwSoft.ZwCAD.EditorInput.PromptResult = doc.Editor.Drag(dragEnt3)
                '' Zavisi od dragovanja
                If identifikator = 1 Then
                    ';Dodavanje reg app
                    Dim rat As ZwSoft.ZwCAD.DatabaseServices.RegAppTable = CType(tr.GetObject(db.RegAppTableId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead), ZwSoft.ZwCAD.DatabaseServices.RegAppTable)
                    ' A 1001 group must name a registered application, so ISSObjekt is added on
                    ' first use; the table is upgraded to write only in that case.
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New ZwSoft.ZwCAD.DatabaseServices.RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    ';#Xdata
                    Dim ap3 As String = strdn
                    ' The pair "DN 50" with Mat_kan "As" is stored as "DN 56"; any other
                    ' combination stores strdn unchanged.
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        ap3 = "DN 56"
                    End If
                    Dim ap1 As Double
                    ' ap1 is the distance each stub and the side part reach beyond the square.
                    ' With kf1 = 1 it is 7.5, so slot 1 holds "7.5;0". Double.ToString uses the
                    ' current culture, so a comma culture writes "7,5;0".
                    ap1 = (4.4 * b * kf1 + 0.4 * b)
                    Dim ap2 As Double = 0
                    ' xData3(15) has 16 slots, 0 to 15: slot 0 is the 1001 application name and
                    ' the rest are 1000 strings. Both branches write this same layout.
                    Dim xData3(15) As ZwSoft.ZwCAD.DatabaseServices.TypedValue
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1001, "ISSObjekt"), 0)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, (ap1.ToString & ";" & ap2.ToString)), 1)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 2)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 3)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 4)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 5)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 6)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, (ap3)), 7)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, Tip_kan), 8)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, Mat_kan), 9)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, Pro_kan), 10)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "S"), 11)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "ISSOsif4_"), 12)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0"), 13)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "IssObjekt"), 14)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "IssObjekt"), 15)


                    Dim xdBuff3 As New ZwSoft.ZwCAD.DatabaseServices.ResultBuffer(xData3)
                    bre3.XData = xdBuff3
                    ';# Svojstva
                    bre3.Position = New ZwSoft.ZwCAD.Geometry.Point3d(bre3.Position.X, bre3.Position.Y, 0.0)
                    ' SetDatabaseDefaults applies the current layer among other defaults, so Layer
                    ' must be assigned after it or strLejer would be overwritten. The layer comes
                    ' from the module-level strLejer, not from imeLejera.
                    bre3.SetDatabaseDefaults(db)
                    bre3.Layer = strLejer
                    Dim btrMS As ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord = CType(tr.GetObject(bt(ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord.ModelSpace), ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite), ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord)
                    ' Only this branch sets model space's Origin to P0.
                    btrMS.Origin = P0
                    btrMS.AppendEntity(bre3)
                    tr.AddNewlyCreatedDBObject(bre3, True)
                    rat.Dispose()
                    ' The commit makes the new definition, the reference, the reg app entry and
                    ' the extended data permanent; End Using disposes the transaction once more
                    ' afterwards.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' When placement is declined, the reference was never added to the database,
                    ' so it is disposed here. The transaction then ends uncommitted, which
                    ' discards the block definition built above, and the next call builds it
                    ' again.
                    bre3.Dispose()
                End If

            Else
                ';# Svojstva
                Dim BlockName1 As String = "ISSOsif4_REAL" & imeLejera & decDNveci.ToString
                ' The existing definition is reused as stored; none of its geometry is
                ' recalculated.
                Dim btrID8 As ZwSoft.ZwCAD.DatabaseServices.ObjectId = bt.Item(BlockName1)
                Dim bre8 As New ZwSoft.ZwCAD.DatabaseServices.BlockReference(P0, btrID8)
                ' This is the same flag reset and accept test as in the build branch.
                identifikator = 0
                bre8.Rotation = dbRot
                Dim dragEnt8 As New insertBlock(bre8)
                Dim res8 As ZwSoft.ZwCAD.EditorInput.PromptResult = doc.Editor.Drag(dragEnt8)
                '' Zavisi od dragovanja
                If identifikator = 1 Then
                    ';Dodavanje reg app
                    Dim rat As ZwSoft.ZwCAD.DatabaseServices.RegAppTable = CType(tr.GetObject(db.RegAppTableId, ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForRead), ZwSoft.ZwCAD.DatabaseServices.RegAppTable)
                    ' As above, ISSObjekt is registered only if it is missing.
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New ZwSoft.ZwCAD.DatabaseServices.RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    ';#Xdata
                    Dim ap3 As String = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        ap3 = "DN 56"
                    End If
                    Dim ap1 As Double
                    ' ap1 uses the current kf1, not the value the reused definition was built
                    ' with.
                    ap1 = (4.4 * b * kf1 + 0.4 * b)
                    Dim ap2 As Double = 0
                    Dim xData3(15) As ZwSoft.ZwCAD.DatabaseServices.TypedValue
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1001, "ISSObjekt"), 0)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, (ap1.ToString & ";" & ap2.ToString)), 1)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 2)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 3)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 4)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 5)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0;0"), 6)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, (ap3)), 7)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, Tip_kan), 8)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, Mat_kan), 9)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, Pro_kan), 10)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "S"), 11)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "ISSOsif4_"), 12)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "0"), 13)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "IssObjekt"), 14)
                    xData3.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(1000, "IssObjekt"), 15)


                    Dim xdBuff3 As New ZwSoft.ZwCAD.DatabaseServices.ResultBuffer(xData3)
                    bre8.XData = xdBuff3
                    ';# Svojstva
                    bre8.Position = New ZwSoft.ZwCAD.Geometry.Point3d(bre8.Position.X, bre8.Position.Y, 0.0)
                    bre8.SetDatabaseDefaults(db)
                    bre8.Layer = strLejer
                    Dim btr8 As ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord = CType(tr.GetObject(bt(ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord.ModelSpace), ZwSoft.ZwCAD.DatabaseServices.OpenMode.ForWrite), ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord)
                    btr8.AppendEntity(bre8)
                    tr.AddNewlyCreatedDBObject(bre8, True)
                    rat.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' Nothing else was created in this branch, so the uncommitted transaction
                    ' leaves the drawing as it was.
                    bre8.Dispose()
                End If
            End If
        End Using
    End Sub

End Module
