' Builds a block definition of a 45° branch fitting out of plain line entities and inserts one
' reference to it into model space, carrying extended data. The size text and the two diameters
' set the block name, a pair of size factors and the scale of every drawn point. The block is
' created only when no definition with that name exists yet; otherwise the existing one is reused.
' Both paths then work the same way: translate the size label for some materials, ask
' ISSdllv17.racunanje_branche45_S for a slash-separated row, attach it as xdata, and commit. The
' module-level values kf1, kf2, kfb1, kfb2, centralna_tocka, rotacija, udaljenost5, Mat_kan,
' Tip_kan and Pro_kan must be set before the call, and kf3 and kf4 are overwritten here.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ComboBox
Imports Excel = Microsoft.Office.Interop.Excel
Imports IWshRuntimeLibrary
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.EditorInput.PromptStatus
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime


Partial Public Module Module1


    ''' <summary>
    ''' decDNveci is the run diameter and decDNmanji the branch diameter, and strdn must hold them
    ''' as "veci/manji", for example "110/75". dbRot becomes the reference rotation, and imeLejera
    ''' is written into the block name.
    ''' </summary>
    Sub Branche45forBrancheElbow(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)

        ' An open active document is required, because the drawing is taken from the MDI active
        ' document with no null check.
        Dim ThisDrawing As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' strdn needs at least one "/", or komad(1) throws. "110/75" gives the name suffix
        ' "11075", so the suffix comes from the size text, not from decDNveci or decDNmanji.
        Dim komad() As String = strdn.Split("/"c)
        Dim strBlokNaziv As String = komad(0) & komad(1)

        ' kf3 and kf4 are module-level and are reset on every call. A diameter pair missing from
        ' both tables leaves both at 0, and that zero then reaches the geometry and the
        ' calculation call.
        kf3 = 0
        kf4 = 0
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.025
        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569

        ' A reducing pair also sets kf3, which moves the whole drawing right through tocka1. For
        ' 110/75, kf4 is 17.6049 and kf3 is 1.75. Each pair appears only once, so at most one line
        ' in these tables matches.
        If decDNveci = 50 And decDNmanji = 32 Then kf4 = 10.2969 : kf3 = 0.9
        If decDNveci = 75 And decDNmanji = 50 Then kf4 = 13.0848 : kf3 = 1.25
        If decDNveci = 110 And decDNmanji = 50 Then kf4 = 15.5597 : kf3 = 3
        If decDNveci = 110 And decDNmanji = 75 Then kf4 = 17.6049 : kf3 = 1.75
        If decDNveci = 125 And decDNmanji = 75 Then kf4 = 19.603 : kf3 = 2.5
        If decDNveci = 125 And decDNmanji = 110 Then kf4 = 23.0857 : kf3 = 0.75
        If decDNveci = 160 And decDNmanji = 110 Then kf4 = 25.5606 : kf3 = 2.5
        If decDNveci = 160 And decDNmanji = 125 Then kf4 = 27.5033 : kf3 = 1.75
        If decDNveci = 200 And decDNmanji = 160 Then kf4 = 34.8648 : kf3 = 2
        If decDNveci = 250 And decDNmanji = 200 Then kf4 = 43.581 : kf3 = 2.5

        ' All lengths are scaled against a 32 base. For 110/75, cc = 3.4375 scales the run and bb2
        ' = 2.34375 scales the branch, so an end face of 3.2 * cc comes out as 11.0.
        Dim cc As Double = decDNveci / 32
        Dim bb As Double = decDNveci / decDNmanji
        Dim bb2 As Double = decDNmanji / 32

        Dim nultocka As New Point3d(0, 0, 0)

        ' The insertion point lies udaljenost5 from centralna_tocka, opposite the module-level
        ' rotacija, so all three must be current before this call.
        Dim tocka_smanji As Point3d = CType(PolarPoint(centralna_tocka, rotacija + 3.14159265, udaljenost5), Point3d)



        Using tr As Transaction = ThisDrawing.TransactionManager.StartTransaction

            ' The table is opened read-only. It is upgraded only when a new definition has to be
            ' added.
            Dim bt As BlockTable = tr.GetObject(ThisDrawing.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            Dim ln As Line

            ' The name holds only the prefix, imeLejera and the size suffix. A definition built
            ' earlier with other kf1, kf2, kfb1 or kfb2 values is therefore reused unchanged.
            If bt.Has("MELREMEXOb45_REAL" & imeLejera & strBlokNaziv) = False Then

                ' BlockTable.Add needs the table open for write.
                bt.UpgradeOpen()

                btr = New BlockTableRecord
                btr.Name = "MELREMEXOb45_REAL" & imeLejera & strBlokNaziv

                ' tocka1 is the block origin, moved right by kf3. osn_tocka_y0 lies 1.6 * cc below
                ' it, on the lower wall of the run.
                Dim tocka1 As Point3d = CType(PolarPoint(nultocka, 0, kf3), Point3d)
                Dim osn_tocka_y0 As Point3d = CType(PolarPoint(tocka1, 4.71238898, 1.6 * cc), Point3d)

                Dim tocka2 As Point3d = CType(PolarPoint(osn_tocka_y0, 0.0, 1.6 * bb2), Point3d)

                ' tocka3 and tocka4 lie on the lower wall, 3.2 * bb2 apart plus the kf2 terms. The
                ' branch leg is later joined to the body at these two points.
                Dim tocka3 As Point3d = CType(PolarPoint(osn_tocka_y0, 3.14159265, 0.6627 * bb2 * kf2), Point3d)
                Dim tocka4 As Point3d = CType(PolarPoint(osn_tocka_y0, 0.0, 3.2 * bb2 + 0.6627 * bb2 * kf2), Point3d)

                ' vtocka1 is the centre of the branch end face. It is reached from tocka2 along
                ' the 315° direction, and its distance grows with kf2 and shrinks with kfb2.
                Dim vtocka1 As Point3d = CType(PolarPoint(tocka2, 5.49778714, (6.2409 - kfb2) * bb2 * kf2 + 0.4 * bb2), Point3d)

                ' vtocka2 starts 2.3 * bb2 back along 225°, and vtocka3 lies 4.6 * bb2 forward
                ' along 45°. The face therefore spans from vtocka2 to vtocka3 and is centred on
                ' vtocka1, perpendicular to the branch axis; for 75 that is 10.78125 long.
                Dim vtocka2 As Point3d = CType(PolarPoint(vtocka1, 3.92699082, 2.3 * bb2), Point3d)
                Dim vtocka3 As Point3d = CType(PolarPoint(vtocka2, 0.78539816, 4.6 * bb2), Point3d)
                ' This chain walks back from the vtocka2 end of the face toward the body: a 135°
                ' collar step of 0.4 * bb2 * kf2, an inset of 0.3 * bb2, the 2.0 * bb2 * kf2 wall,
                ' and a 0.5657 * bb2 step straight up.
                Dim vtocka4 As Point3d = CType(PolarPoint(vtocka2, 2.35619449, 0.4 * bb2 * kf2), Point3d)
                Dim vtocka5 As Point3d = CType(PolarPoint(vtocka4, 0.78539816, 0.3 * bb2), Point3d)
                Dim vtocka6 As Point3d = CType(PolarPoint(vtocka5, 2.35619449, 2.0 * bb2 * kf2), Point3d)
                Dim vtocka7 As Point3d = CType(PolarPoint(vtocka6, 1.57079633, 0.5657 * bb2), Point3d)

                ' This mirrors the previous chain from the vtocka3 end: the inset runs along 225°
                ' instead of 45°, and the last step runs left instead of up.
                Dim vtocka8 As Point3d = CType(PolarPoint(vtocka3, 2.35619449, 0.4 * bb2 * kf2), Point3d)
                Dim vtocka9 As Point3d = CType(PolarPoint(vtocka8, 3.92699082, 0.3 * bb2), Point3d)
                Dim vtocka10 As Point3d = CType(PolarPoint(vtocka9, 2.35619449, 2.0 * bb2 * kf2), Point3d)
                Dim vtocka11 As Point3d = CType(PolarPoint(vtocka10, 3.14159265, 0.5657 * bb2), Point3d)

                'NA LINIJU VTOČKA2,VTOČKA3
                ln = New Line(vtocka2, vtocka3)
                ' SetDatabaseDefaults gives the line the drawing's current properties, and the
                ' ColorIndex 50 that follows overrides only the colour. Every line below follows
                ' this pattern.
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA2,VTOČKA4
                ln = New Line(vtocka2, vtocka4)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA3,VTOČKA8
                ln = New Line(vtocka3, vtocka8)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA4,VTOČKA8
                ln = New Line(vtocka4, vtocka8)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA5,VTOČKA6
                ln = New Line(vtocka5, vtocka6)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA9,VTOČKA10
                ln = New Line(vtocka9, vtocka10)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA6,VTOČKA7
                ln = New Line(vtocka6, vtocka7)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA10,VTOČKA11
                ln = New Line(vtocka10, vtocka11)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA6,VTOČKA10
                ln = New Line(vtocka6, vtocka10)
                ' This cross line and the next one close the inset band at both ends of the branch
                ' wall.
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'NA LINIJU VTOČKA7,VTOČKA11
                ln = New Line(vtocka7, vtocka11)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'linija iz vtočka7
                ln = New Line(vtocka7, tocka3)
                ' No ColorIndex is set on this line or the next, so they keep the drawing's
                ' default colour. These two lines join the branch leg ends vtocka7 and vtocka11 to
                ' the lower wall points tocka3 and tocka4.
                ln.SetDatabaseDefaults(ThisDrawing)
                btr.AppendEntity(ln)

                'linija iz vtočka11
                ln = New Line(vtocka11, tocka4)
                ln.SetDatabaseDefaults(ThisDrawing)
                btr.AppendEntity(ln)

                ' tocka6 is the centre of the left run end. It lies left of tocka1 by the branch
                ' offset, plus a length that grows with kf1 and shrinks with kfb1.
                Dim tocka6 As Point3d = CType(PolarPoint(tocka1, 3.14159265, 0.6627 * bb2 * kf2 + (4.4 - kfb1) * cc * kf1 + 0.4 * cc), Point3d)

                ' tocka7 and tocka8 lie 1.6 * cc below and above the axis, so the left end face is
                ' 3.2 * cc long: 11.0 for DN 110.
                Dim tocka7 As Point3d = CType(PolarPoint(tocka6, 4.71238898, 1.6 * cc), Point3d)

                Dim tocka8 As Point3d = CType(PolarPoint(tocka7, 1.57079633, 3.2 * cc), Point3d)
                ' tocka9 is the same point as tocka8. The upper chain starts from it.
                Dim tocka9 As Point3d = tocka8

                ln = New Line(tocka7, tocka8)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' The lower edge of the left socket: a 315° step of 0.5657 * cc, a 2.0 * cc * kf1
                ' wall, a 0.3 * cc drop, and a 0.4 * cc * kf1 stub ending at tocka13.
                Dim tocka10 As Point3d = CType(PolarPoint(tocka7, 5.49778714, 0.5657 * cc), Point3d)

                ln = New Line(tocka7, tocka10)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka11 As Point3d = CType(PolarPoint(tocka10, 0.0, 2.0 * cc * kf1), Point3d)

                ln = New Line(tocka10, tocka11)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka12 As Point3d = CType(PolarPoint(tocka11, 4.71238898, 0.3 * cc), Point3d)

                ln = New Line(tocka11, tocka12)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka13 As Point3d = CType(PolarPoint(tocka12, 0.0, 0.4 * cc * kf1), Point3d)

                ln = New Line(tocka12, tocka13)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                'dva segmenta
                Dim tocka14 As Point3d = CType(PolarPoint(tocka9, 0.78539816, 0.5657 * cc), Point3d)

                ' This mirrors the lower chain above the axis. The 45° step and the 0.3 * cc rise
                ' end at tocka17.
                ln = New Line(tocka9, tocka14)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka15 As Point3d = CType(PolarPoint(tocka14, 0.0, 2.0 * cc * kf1), Point3d)

                ln = New Line(tocka14, tocka15)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka16 As Point3d = CType(PolarPoint(tocka15, 1.57079633, 0.3 * cc), Point3d)

                ln = New Line(tocka15, tocka16)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka17 As Point3d = CType(PolarPoint(tocka16, 0.0, 0.4 * cc * kf1), Point3d)

                ln = New Line(tocka16, tocka17)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                '===================================================


                ln = New Line(tocka12, tocka16) 'spoj manjega s velikim elementom
                ' These three verticals close the left socket between its lower and upper chains.
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(tocka10, tocka14) 'spoj manjega s velikim elementom
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                '================================================

                ln = New Line(tocka13, tocka17) 'spoj skalirajućeg elementa
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)


                ' tockaB1 and tockaB2 lie on the tocka13–tocka17 line, each 0.7 * cc in from one
                ' end. They are used only as endpoints for the joining lines below.
                Dim tockaB1 As Point3d = CType(PolarPoint(tocka17, 4.71238898, 0.7 * cc), Point3d)
                Dim tockaB2 As Point3d = CType(PolarPoint(tocka13, 1.57079633, 0.7 * cc), Point3d)
                '==================================================


                Dim tocka19 As Point3d = CType(PolarPoint(tocka1, 0.0, 3.8627000000000002 * bb2 + (4.4 - kfb1) * cc * kf1 + 0.4 * cc), Point3d)

                ' The right end face spans 4.6 * cc, centred on tocka19, so it is wider than the
                ' 3.2 * cc left face.
                Dim tocka20 As Point3d = CType(PolarPoint(tocka19, 4.71238898, 2.3 * cc), Point3d)

                Dim tocka21 As Point3d = CType(PolarPoint(tocka20, 1.57079633, 4.6 * cc), Point3d)

                ln = New Line(tocka20, tocka21)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)


                ' The lower edge of the right socket runs leftward: a 0.4 * cc * kf1 stub, a 0.3 *
                ' cc rise, a 2.0 * cc * kf1 wall, and a 135° step to tocka25.
                Dim tocka22 As Point3d = CType(PolarPoint(tocka20, 3.14159265, 0.4 * cc * kf1), Point3d)

                ln = New Line(tocka20, tocka22)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka23 As Point3d = CType(PolarPoint(tocka22, 1.57079633, 0.3 * cc), Point3d)

                ln = New Line(tocka22, tocka23)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka24 As Point3d = CType(PolarPoint(tocka23, 3.14159265, 2.0 * cc * kf1), Point3d)

                ln = New Line(tocka23, tocka24)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka25 As Point3d = CType(PolarPoint(tocka24, 2.35619449, 0.5657 * cc), Point3d)

                ln = New Line(tocka24, tocka25)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' The upper edge starts from tocka21 and mirrors the lower one with a 0.3 * cc
                ' drop and a 225° step to tocka29.
                Dim tocka26 As Point3d = CType(PolarPoint(tocka21, 3.14159265, 0.4 * cc * kf1), Point3d)

                ln = New Line(tocka21, tocka26)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka27 As Point3d = CType(PolarPoint(tocka26, 4.71238898, 0.3 * cc), Point3d)

                ln = New Line(tocka26, tocka22)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka28 As Point3d = CType(PolarPoint(tocka27, 3.14159265, 2.0 * cc * kf1), Point3d)

                ln = New Line(tocka27, tocka28)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                Dim tocka29 As Point3d = CType(PolarPoint(tocka28, 3.92699082, 0.5657 * cc), Point3d)

                ln = New Line(tocka28, tocka29)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(tocka24, tocka28)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ln = New Line(tocka25, tocka29)
                ln.SetDatabaseDefaults(ThisDrawing)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                '================================================
                'SPOJ NA MANJI ELEMENT
                ln = New Line(tockaB2, tocka3)
                ' These three lines keep the default colour like the branch joins. They join the
                ' left socket to the branch and run the body from the left socket to the right
                ' socket, top and bottom.
                ln.SetDatabaseDefaults(ThisDrawing)
                btr.AppendEntity(ln)

                ln = New Line(tocka4, tocka25)
                ln.SetDatabaseDefaults(ThisDrawing)
                btr.AppendEntity(ln)

                ln = New Line(tockaB1, tocka29)
                ln.SetDatabaseDefaults(ThisDrawing)
                btr.AppendEntity(ln)


                '===================================

                btr.Explodable = False

                ' The record has to be added to the table before AddNewlyCreatedDBObject, and both
                ' must happen before the name lookup on the next line can return its id.
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                Dim bo As ObjectId = bt(btr.Name)

                ' The reference is built at tocka_smanji from the new definition. It is not in the
                ' database until it is appended to model space below.
                Dim br As New BlockReference(tocka_smanji, bo)


                '===================================================
                'XDATA
                '===================================================
                Dim regAppTable As RegAppTable = tr.GetObject(ThisDrawing.RegAppTableId, OpenMode.ForRead)
                ' A regapp name must exist in the drawing before xdata using it is attached. Only
                ' ISSObjekt is registered here, while the 1001 entry takes its name from the
                ' first field returned by the dimension calculation, so that field must name a
                ' registered application.
                If regAppTable.Has("ISSObjekt") = False Then
                    ' Adding the record needs write access; the table was opened read-only.
                    regAppTable.UpgradeOpen()
                    Dim rega As New RegAppTableRecord
                    rega.Name = "ISSObjekt"
                    regAppTable.Add(rega)
                    tr.AddNewlyCreatedDBObject(rega, True)
                End If

                ' The size label starts as strdn and is replaced only for materials "SML" and "As"
                ' with a listed size. For example, "110/75" becomes "100/80" for SML and "100/70"
                ' for As, and any other combination keeps strdn.
                Dim osna_dn As String = strdn
                If strdn = "75/75" And Mat_kan = "SML" Then
                    osna_dn = "80/80"
                End If
                If strdn = "110/110" And Mat_kan = "SML" Then
                    osna_dn = "100/100"
                End If
                If strdn = "160/160" And Mat_kan = "SML" Then
                    osna_dn = "150/150"
                End If
                If strdn = "75/50" And Mat_kan = "SML" Then
                    osna_dn = "80/50"
                End If
                If strdn = "110/50" And Mat_kan = "SML" Then
                    osna_dn = "100/50"
                End If
                If strdn = "110/75" And Mat_kan = "SML" Then
                    osna_dn = "100/80"
                End If
                If strdn = "125/75" And Mat_kan = "SML" Then
                    osna_dn = "125/80"
                End If
                If strdn = "125/110" And Mat_kan = "SML" Then
                    osna_dn = "125/100"
                End If
                If strdn = "160/110" And Mat_kan = "SML" Then
                    osna_dn = "150/100"
                End If
                If strdn = "160/125" And Mat_kan = "SML" Then
                    osna_dn = "150/125"
                End If
                If strdn = "200/160" And Mat_kan = "SML" Then
                    osna_dn = "200/150"
                End If

                ' The As table changes the branch side too, so "50/32" becomes "56/32" and "75/50"
                ' becomes "70/56".
                If strdn = "50/50" And Mat_kan = "As" Then
                    osna_dn = "56/56"
                End If
                If strdn = "75/75" And Mat_kan = "As" Then
                    osna_dn = "70/70"
                End If
                If strdn = "110/110" And Mat_kan = "As" Then
                    osna_dn = "100/100"
                End If
                If strdn = "160/160" And Mat_kan = "As" Then
                    osna_dn = "150/150"
                End If
                If strdn = "50/32" And Mat_kan = "As" Then
                    osna_dn = "56/32"
                End If
                If strdn = "75/50" And Mat_kan = "As" Then
                    osna_dn = "70/56"
                End If
                If strdn = "110/50" And Mat_kan = "As" Then
                    osna_dn = "100/56"
                End If
                If strdn = "110/75" And Mat_kan = "As" Then
                    osna_dn = "100/70"
                End If
                If strdn = "125/75" And Mat_kan = "As" Then
                    osna_dn = "125/70"
                End If
                If strdn = "125/110" And Mat_kan = "As" Then
                    osna_dn = "125/100"
                End If
                If strdn = "160/110" And Mat_kan = "As" Then
                    osna_dn = "150/100"
                End If
                If strdn = "160/125" And Mat_kan = "As" Then
                    osna_dn = "150/125"
                End If
                If strdn = "200/160" And Mat_kan = "As" Then
                    osna_dn = "200/150"
                End If

                ' The result must hold at least seven "/"-separated fields, or komadi(6) throws.
                ' Field 0 becomes the xdata application name.
                Dim linija As String = ISSdllv17.racunanje_branche45_S(bb2, kf2, cc, kf1, kf3, kf4, kfb1)

                ' The second character of kf2's text is used as a test for the current decimal
                ' separator, and the result's separators are changed to match. A kf2 of 1.25
                ' printed as "1,25" turns dots into commas. If kf2's text is shorter than two
                ' characters, Mid returns "" and nothing is replaced.
                If Mid(kf2.ToString, 2, 1) = "." Then
                    linija = linija.Replace(",", ".")
                End If

                If Mid(kf2.ToString, 2, 1) = "," Then
                    linija = linija.Replace(".", ",")
                End If

                ' Splitting happens after the separator swap; the swap changes only "." and ",",
                ' so the "/" field boundaries are unaffected.
                Dim komadi() As String = linija.Split("/"c)

                'create the xdata and assign it to a resbuf

                Dim xdata As TypedValue() = New TypedValue(15) {}
                ' There are 16 entries. Code 1001 opens the group with the application name, and
                ' every following 1000 entry is a string, so the order of fields is the layout
                ' readers of this xdata depend on.
                xdata.SetValue(New TypedValue(1001, komadi(0)), 0)
                xdata.SetValue(New TypedValue(1000, komadi(1)), 1)
                xdata.SetValue(New TypedValue(1000, komadi(2)), 2)
                xdata.SetValue(New TypedValue(1000, komadi(3)), 3)
                xdata.SetValue(New TypedValue(1000, komadi(4)), 4)
                xdata.SetValue(New TypedValue(1000, komadi(5)), 5)
                xdata.SetValue(New TypedValue(1000, komadi(6)), 6)
                ' Fields 7 to 15 hold the translated DN label, the module-level Tip_kan, Mat_kan
                ' and Pro_kan, and fixed tags.
                xdata.SetValue(New TypedValue(1000, "DN " & osna_dn), 7)
                xdata.SetValue(New TypedValue(1000, Tip_kan), 8)
                xdata.SetValue(New TypedValue(1000, Mat_kan), 9)
                xdata.SetValue(New TypedValue(1000, Pro_kan), 10)
                xdata.SetValue(New TypedValue(1000, "R45"), 11)
                xdata.SetValue(New TypedValue(1000, "ISSOb45_"), 12)
                xdata.SetValue(New TypedValue(1000, "0"), 13)
                xdata.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                xdata.SetValue(New TypedValue(1000, "IssObjekt"), 15)


                ' Setting XData on a reference that is not yet in the database attaches the
                ' buffer, and it is stored when the reference is added.
                Dim rb As New ResultBuffer(xdata)
                br.XData = rb

                ' Z is forced to 0, so the reference lies flat whatever elevation tocka_smanji
                ' had.
                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)


                ' Model space is opened for write to append the reference. Only this branch also
                ' resets the model space origin to the zero point.
                Dim btr2 As BlockTableRecord = CType(tr.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                btr2.Origin = nultocka
                btr2.AppendEntity(br)

                ' Rotation is set after appending and before the reference is registered with the
                ' transaction. The value is taken as given in radians.
                br.Rotation = dbRot
                tr.AddNewlyCreatedDBObject(br, True)

                ' The regapp table was opened through the transaction, which still owns it until
                ' commit.
                regAppTable.Dispose()

            Else
                ' The definition already exists, so no geometry is rebuilt and kf1, kf2, kfb1 and
                ' kfb2 now affect only the xdata calculation.
                Dim imeBloka As String = "MELREMEXOb45_REAL" & imeLejera & strBlokNaziv
                Dim bo As ObjectId = bt(imeBloka)
                ' The same insertion point is used as when the block is first created.
                Dim br As New BlockReference(tocka_smanji, bo)


                '===================================================
                'XDATA
                '===================================================
                Dim regAppTable As RegAppTable = tr.GetObject(ThisDrawing.RegAppTableId, OpenMode.ForRead)
                ' The regapp check is repeated here, because a drawing can hold the block
                ' definition without the ISSObjekt record.
                If regAppTable.Has("ISSObjekt") = False Then
                    regAppTable.UpgradeOpen()
                    Dim rega As New RegAppTableRecord
                    rega.Name = "ISSObjekt"
                    regAppTable.Add(rega)
                    tr.AddNewlyCreatedDBObject(rega, True)
                End If

                ' This is the same size-label translation as in the creation branch and has to
                ' stay identical to it.
                Dim osna_dn As String = strdn
                If strdn = "75/75" And Mat_kan = "SML" Then
                    osna_dn = "80/80"
                End If
                If strdn = "110/110" And Mat_kan = "SML" Then
                    osna_dn = "100/100"
                End If
                If strdn = "160/160" And Mat_kan = "SML" Then
                    osna_dn = "150/150"
                End If
                If strdn = "75/50" And Mat_kan = "SML" Then
                    osna_dn = "80/50"
                End If
                If strdn = "110/50" And Mat_kan = "SML" Then
                    osna_dn = "100/50"
                End If
                If strdn = "110/75" And Mat_kan = "SML" Then
                    osna_dn = "100/80"
                End If
                If strdn = "125/75" And Mat_kan = "SML" Then
                    osna_dn = "125/80"
                End If
                If strdn = "125/110" And Mat_kan = "SML" Then
                    osna_dn = "125/100"
                End If
                If strdn = "160/110" And Mat_kan = "SML" Then
                    osna_dn = "150/100"
                End If
                If strdn = "160/125" And Mat_kan = "SML" Then
                    osna_dn = "150/125"
                End If
                If strdn = "200/160" And Mat_kan = "SML" Then
                    osna_dn = "200/150"
                End If

                If strdn = "50/50" And Mat_kan = "As" Then
                    osna_dn = "56/56"
                End If
                If strdn = "75/75" And Mat_kan = "As" Then
                    osna_dn = "70/70"
                End If
                If strdn = "110/110" And Mat_kan = "As" Then
                    osna_dn = "100/100"
                End If
                If strdn = "160/160" And Mat_kan = "As" Then
                    osna_dn = "150/150"
                End If
                If strdn = "50/32" And Mat_kan = "As" Then
                    osna_dn = "56/32"
                End If
                If strdn = "75/50" And Mat_kan = "As" Then
                    osna_dn = "70/56"
                End If
                If strdn = "110/50" And Mat_kan = "As" Then
                    osna_dn = "100/56"
                End If
                If strdn = "110/75" And Mat_kan = "As" Then
                    osna_dn = "100/70"
                End If
                If strdn = "125/75" And Mat_kan = "As" Then
                    osna_dn = "125/70"
                End If
                If strdn = "125/110" And Mat_kan = "As" Then
                    osna_dn = "125/100"
                End If
                If strdn = "160/110" And Mat_kan = "As" Then
                    osna_dn = "150/100"
                End If
                If strdn = "160/125" And Mat_kan = "As" Then
                    osna_dn = "150/125"
                End If
                If strdn = "200/160" And Mat_kan = "As" Then
                    osna_dn = "200/150"
                End If

                ' This is the same calculation and field count requirement as in the creation
                ' branch.
                Dim linija As String = ISSdllv17.racunanje_branche45_S(bb2, kf2, cc, kf1, kf3, kf4, kfb1)

                ' This is the same separator test on kf2's text as in the creation branch.
                If Mid(kf2.ToString, 2, 1) = "." Then
                    linija = linija.Replace(",", ".")
                End If

                If Mid(kf2.ToString, 2, 1) = "," Then
                    linija = linija.Replace(".", ",")
                End If

                Dim komadi() As String = linija.Split("/"c)

                'create the xdata and assign it to a resbuf

                Dim xdata As TypedValue() = New TypedValue(15) {}
                ' The same 16-entry layout is built, so references from either branch carry
                ' identical xdata fields.
                xdata.SetValue(New TypedValue(1001, komadi(0)), 0)
                xdata.SetValue(New TypedValue(1000, komadi(1)), 1)
                xdata.SetValue(New TypedValue(1000, komadi(2)), 2)
                xdata.SetValue(New TypedValue(1000, komadi(3)), 3)
                xdata.SetValue(New TypedValue(1000, komadi(4)), 4)
                xdata.SetValue(New TypedValue(1000, komadi(5)), 5)
                xdata.SetValue(New TypedValue(1000, komadi(6)), 6)
                xdata.SetValue(New TypedValue(1000, "DN " & osna_dn), 7)
                xdata.SetValue(New TypedValue(1000, Tip_kan), 8)
                xdata.SetValue(New TypedValue(1000, Mat_kan), 9)
                xdata.SetValue(New TypedValue(1000, Pro_kan), 10)
                xdata.SetValue(New TypedValue(1000, "R45"), 11)
                xdata.SetValue(New TypedValue(1000, "ISSOb45_"), 12)
                xdata.SetValue(New TypedValue(1000, "0"), 13)
                xdata.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                xdata.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                Dim rb As New ResultBuffer(xdata)
                br.XData = rb

                ' Z is flattened to 0, as in the creation branch.
                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)

                ' Unlike the creation branch, model space origin is left untouched here.
                Dim btr2 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                btr2.AppendEntity(br)

                br.Rotation = dbRot
                tr.AddNewlyCreatedDBObject(br, True)

                regAppTable.Dispose()

            End If

            ' Only the commit keeps the new definition, regapp and reference. If an exception
            ' leaves the Using block first, the transaction is disposed uncommitted and every
            ' change is discarded.
            tr.Commit()

        End Using

    End Sub

End Module
