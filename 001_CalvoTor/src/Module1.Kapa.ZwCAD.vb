' Draws a pipe-fitting symbol as a named block in the active ZwCAD drawing and lets the user place
' one reference of it by dragging. It then stamps that reference with a fixed sixteen-slot set of
' extended data under the "MELREMEXObjekt" application. Kapa reads module-level state set
' elsewhere for sizes, scale, material, type, producer and layer. It also relies on the drag jig
' setting identifikator to 1 when a placement is accepted. Rotacija_kuta snaps a free angle in
' radians onto eight directions spaced about pi/4 apart, and Pr_kuta_shema turns those exact
' snapped values into a second set of angles.
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.ApplicationServices
Imports System
Imports ZwSoft.ZwCAD.Customization
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports ZwSoft.ZwCAD.PlottingServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Windows
Imports Newtonsoft
Imports System.Math
Partial Public Module Module1

    ''' <summary>
    ''' Builds, or reuses, the block "sMELREMEXOk_REAL_" plus the size, lets the user drag a
    ''' reference, and adds it to model space only if the drag is accepted. sirinaDN, kf, Tip_kan,
    ''' Mat_kan, Pro_kan and strLejer must be set first.
    ''' </summary>
    Public Sub Kapa(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The dbRot argument is overwritten here, so every reference is created with rotation 0
        ' whatever the caller passes.
        dbRot = 0

        Dim pntt As New Point3d(0, 0, 0)
        Dim pnt1 As Point3d
        Dim pnt2 As Point3d
        Dim pnt3 As Point3d
        Dim pnt4 As Point3d
        Dim pnt5 As Point3d
        Dim pnt6 As Point3d
        Dim cursorPnt As Point3d

        Dim line1 As Line

        ' Drops the first three characters, so "DN 75" gives "75"; the result is the size suffix
        ' of the block name.
        Dim dn As String = Mid(strdn, 4, Len(strdn) - 3)

        ' Everything, including a newly defined block, lives in this one transaction; if the code
        ' leaves the Using block without Commit, the transaction is aborted and nothing is kept.
        Using tr = db.TransactionManager.StartTransaction
            Dim br As BlockTable = tr.GetObject(db.BlockTableId, openmode.ForRead)
            Dim mr As BlockTableRecord
            Dim vpr As BlockTableRecord
            Dim idBtr As ObjectId

            Dim insertBlok As insertBlock
            ' A new definition is built only when no block of this name exists, so the geometry
            ' for a given size is fixed by the sirinaDN, decRad and kf values in force the first
            ' time that size is placed.
            If Not br.Has("sMELREMEXOk_REAL_" & dn) Then
                br.UpgradeOpen()
                mr = New BlockTableRecord
                mr.Name = "sMELREMEXOk_REAL_" & dn
                mr.Explodable = False
                br.Add(mr)
                tr.AddNewlyCreatedDBObject(mr, True)

                ' The two base points are 0.9*sirinaDN from the origin at angle 0 and about pi;
                ' with sirinaDN = 100 they are 90 units out, 180 apart.
                pnt1 = PolarPoint(pntt, 0, 0.9 * sirinaDN)
                pnt2 = PolarPoint(pntt, 3.141592653, 0.9 * sirinaDN)
                ' The side points are offset from the base points at about pi/2 by 0.4*decRad*kf;
                ' for decRad = 50 and kf = 1 that is 20, and the line from pnt3 to pnt4 joins the
                ' two side lines.
                pnt3 = PolarPoint(pnt1, 1.57079633, 0.4 * decRad * kf)
                line1 = New Line(pnt1, pnt3)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                mr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)
                pnt4 = PolarPoint(pnt2, 1.57079633, 0.4 * decRad * kf)
                line1 = New Line(pnt2, pnt4)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                mr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)
                line1 = New Line(pnt3, pnt4)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                mr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                ' Two tails of 0.7*sirinaDN run from the base points, one at angle 0 and one at
                ' about pi, giving five lines in total, all colour index 50.
                pnt5 = PolarPoint(pnt1, 0, 0.7 * sirinaDN)
                line1 = New Line(pnt1, pnt5)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                mr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                pnt6 = PolarPoint(pnt2, 3.14159265, 0.7 * sirinaDN)
                line1 = New Line(pnt2, pnt6)
                line1.SetDatabaseDefaults(db)
                line1.ColorIndex = 50
                mr.AppendEntity(line1)
                tr.AddNewlyCreatedDBObject(line1, True)

                idBtr = br.Item(mr.Name)

                Dim input As Editor = doc.Editor

                'Dump block in current space
                cursorPnt = pntt
                Dim bref As New BlockReference(cursorPnt, idBtr)
                ' identifikator is module-level state that the jig is expected to change;
                ' resetting it to 0 before each drag keeps an accepted result from an earlier call
                ' from committing this reference.
                identifikator = 0

                bref.Rotation = dbRot
                insertBlok = New insertBlock(bref)

                ' The return value of Drag is ignored; acceptance is read from identifikator only.
                input.Drag(insertBlok)

                ' When the drag is not accepted the transaction is never committed, so a block
                ' definition created just above is discarded along with the reference.
                If identifikator = 1 Then

                    ' The application name must exist in the RegApp table before XData naming it
                    ' can be attached to an entity; it is added once per drawing.
                    Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("MELREMEXObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "MELREMEXObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    ' The dimension label stored in XData differs from the block size for two
                    ' materials: "DN 110" with Mat_kan "SML" is stored as "DN 100", and "DN 50"
                    ' with "As" as "DN 56". Any other pair keeps strdn unchanged.
                    Dim Nazivi As String
                    Nazivi = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then Nazivi = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then Nazivi = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then Nazivi = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then Nazivi = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then Nazivi = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then Nazivi = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then Nazivi = "DN 150"

                    Dim PT_x = 0.0#
                    Dim PT_y = 0.0#

                    ' XDATA
                    Dim rbb = New TypedValue(15) {}
                    ' Slot 0 must be the registered application name; slots 1 to 15 are strings,
                    ' and PT_x and PT_y are always 0 here, so slots 1 and 3 hold "0;0" like slots
                    ' 2, 4, 5 and 6.
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0) 'aplikacija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, PT_x.ToString + ";" + PT_y.ToString), 1) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2) 'x_dodatak
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, PT_x.ToString + ";" + PT_y.ToString), 3) 'y_dodatak
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Nazivi), 7) 'dimenzija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8) 'tip
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9) 'materijal
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'proizvodjac
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Z"), 11) 'model
                    ' This branch writes "sMELREMEXOk_" as the element kind. The reuse branch
                    ' writes "sMELREMEXOk_REAL".
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sMELREMEXOk_"), 12) 'vrsta elementa
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13) 'IG
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14) 'IG
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15) 'IG

                    Dim rb = New ResultBuffer(rbb)
                    bref.XData = rb

                    ' Drops any Z the drag left on the insertion point so the reference sits in
                    ' the XY plane.
                    bref.Position = New Point3d(bref.Position.X, bref.Position.Y, 0)

                    ' Defaults are applied before Layer is assigned so that strLejer replaces the
                    ' current layer that SetDatabaseDefaults sets.
                    bref.SetDatabaseDefaults(db)
                    bref.Layer = strLejer

                    ' Model space is opened for write whatever the current space, so the reference
                    ' always lands in model space.
                    vpr = tr.GetObject(br(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    vpr.Origin = pntt
                    vpr.AppendEntity(bref)
                    tr.AddNewlyCreatedDBObject(bref, True)

                    rat.Dispose()
                    ' Commit is the only point where the new block, the RegApp record and the
                    ' reference become permanent.
                    tr.Commit()
                    tr.Dispose()


                Else
                    ' The reference was never added to the database, so it is disposed here rather
                    ' than left to the transaction.
                    bref.Dispose()
                End If

            Else

                ' Reuse path: the existing definition is looked up by the same name built from dn,
                ' and its geometry is neither checked nor rebuilt.
                Dim [dim] As String = "sMELREMEXOk_REAL_" & dn
                idBtr = br.Item([dim])

                'Dump block in current space

                cursorPnt = pntt
                Dim bref As New BlockReference(cursorPnt, idBtr)

                ' Same reset-and-drag sequence as the new-block path; only an accepted drag adds
                ' anything.
                identifikator = 0
                bref.Rotation = dbRot
                insertBlok = New insertBlock(bref)

                doc.Editor.Drag(insertBlok)

                If identifikator = 1 Then


                    Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("MELREMEXObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "MELREMEXObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    ' Same size relabelling as the new-block path.
                    Dim Nazivi As String
                    Nazivi = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then Nazivi = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then Nazivi = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then Nazivi = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then Nazivi = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then Nazivi = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then Nazivi = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then Nazivi = "DN 150"

                    Dim PT_x = 0.0#
                    Dim PT_y = 0.0#

                    ' XDATA
                    Dim rbb = New TypedValue(15) {}
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0) 'aplikacija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, PT_x.ToString + ";" + PT_y.ToString), 1) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2) 'x_dodatak
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, PT_x.ToString + ";" + PT_y.ToString), 3) 'y_dodatak
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6) 'pozicija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Nazivi), 7) 'dimenzija
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8) 'tip
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9) 'materijal
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'proizvodjac
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Z"), 11) 'model
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sMELREMEXOk_REAL"), 12) 'vrsta elementa
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13) 'IG
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14) 'IG
                    rbb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15) 'IG

                    Dim rb = New ResultBuffer(rbb)
                    bref.XData = rb

                    bref.Position = New Point3d(bref.Position.X, bref.Position.Y, 0)

                    bref.SetDatabaseDefaults(db)
                    bref.Layer = strLejer

                    vpr = tr.GetObject(br(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    vpr.AppendEntity(bref)
                    tr.AddNewlyCreatedDBObject(bref, True)

                    rat.Dispose()
                    tr.Commit()
                    tr.Dispose()

                Else
                    bref.Dispose()
                End If

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Snaps an angle in radians to one of eight multiples of about pi/4 in two passes. First,
    ''' values within 0.35 of a multiple snap to it; then any value left strictly between two
    ''' multiples drops to the lower one. For example 0.5 snaps to 0.78539816 in the first pass,
    ''' while 2.0 is outside every window and falls to 1.57079633 in the second.
    ''' </summary>
    Function Rotacija_kuta(KUT As Double) As Double
        'kut ulaza 
        If KUT < 0.35 Then
            ' Values below 0.35, including negatives, and those above 6.1 become 0, so angles near
            ' a full turn wrap to 0.
            KUT = 0
        End If

        If KUT > 6.1 Then
            KUT = 0
        End If

        ' Each window spans 0.35 either side of its target; a snapped value equals the target
        ' exactly, so the strict comparisons below leave it untouched.
        If (KUT > 0.43539816) And (KUT < 1.1353981599999998) Then
            KUT = 0.78539816
        End If
        If (KUT > 1.2207963300000002) And (KUT < 1.92079633) Then
            KUT = 1.57079633
        End If
        If (KUT > 2.00619449) And (KUT < 2.70619449) Then
            KUT = 2.35619449
        End If
        If (KUT > 2.79159265) And (KUT < 3.4915926500000003) Then
            KUT = 3.14159265
        End If
        If (KUT > 3.57699082) And (KUT < 4.27699082) Then
            KUT = 3.92699082
        End If
        If (KUT > 4.36238898) And (KUT < 5.06238898) Then
            KUT = 4.71238898
        End If
        If (KUT > 5.14778714) And (KUT < 5.847787139999999) Then
            KUT = 5.49778714
        End If

        ' Second pass: strict bounds let an input already exactly on a multiple pass through, and
        ' each branch moves the value to a lower bound that no later branch matches.
        If (KUT > 0) And (KUT < 0.78539816) Then
            KUT = 0
        End If
        If (KUT > 0.78539816) And (KUT < 1.57079633) Then
            KUT = 0.78539816
        End If
        If (KUT > 1.57079633) And (KUT < 2.35619449) Then
            KUT = 1.57079633
        End If
        If (KUT > 2.35619449) And (KUT < 3.14159265) Then
            KUT = 2.35619449
        End If
        If (KUT > 3.14159265) And (KUT < 3.92699082) Then
            KUT = 3.14159265
        End If
        If (KUT > 3.92699082) And (KUT < 4.71238898) Then
            KUT = 3.92699082
        End If
        If (KUT > 4.71238898) And (KUT < 5.49778714) Then
            KUT = 4.71238898
        End If
        ' Values from about 5.848 up to 6.1 end here at 5.49778714.
        If KUT > 5.49778714 Then
            KUT = 5.49778714
        End If
        ' For any ordinary number the result is one of the eight literal constants, which
        ' Pr_kuta_shema's exact comparisons need.
        Return KUT
    End Function

    ''' <summary>
    ''' Maps each snapped angle to a second angle by exact Double equality. For example 0.78539816
    ''' gives 0.261799388, and 3.14159265 maps to itself. Any value not among the eight literals,
    ''' even one off only by rounding, returns 0.
    ''' </summary>
    Function Pr_kuta_shema(KUT As Double) As Double
        Dim KUT_SH As Double
        KUT_SH = 0
        If KUT = 0 Then KUT_SH = 0
        If KUT = 0.78539816 Then KUT_SH = 0.261799388
        If KUT = 1.57079633 Then KUT_SH = 0.523598776
        If KUT = 2.35619449 Then KUT_SH = 1.8325957160000002
        If KUT = 3.14159265 Then KUT_SH = 3.14159265
        If KUT = 3.92699082 Then KUT_SH = 3.4033920380000002
        If KUT = 4.71238898 Then KUT_SH = 3.6651914260000003
        If KUT = 5.49778714 Then KUT_SH = 4.974188366
        Return KUT_SH
    End Function

End Module
