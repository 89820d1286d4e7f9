' Builds a block definition on first use and reuses it afterwards: two concentric circles plus two
' copies of one line outline, all scaled from two pipe diameters. It then lets the user place a
' reference to that block interactively and stores it in model space with descriptive XData. The
' block is looked up by name, so a later call with the same layer name and size skips the drawing
' and reuses the stored definition. Each outline is a chain of PolarPoint calls that start from
' earlier vertices, so the order of the steps matters. The module-level values kf1, kf2, Mat_kan,
' Tip_kan, Pro_kan, strLejer and identifikator are read here.
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Partial Public Module Module1

    ''' <summary>
    ''' strdn is the size text such as "110/75", and decDNveci and decDNmanji are the two diameters
    ''' that scale the geometry. dbRot is the rotation shown while dragging, and imeLejera only
    ''' enters the block name. strTocka is not read in this method. Everything is done inside one
    ''' transaction that is committed only after a placement counted as successful.
    ''' </summary>
    Public Sub Rg(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' strdn must contain at least one "/" or indexing element 1 throws. The slash is dropped
        ' in the key, so "110/75" becomes "11075" and contributes to a block name like
        ' "ISSOrg_REAL" & imeLejera & "11075".
        Dim strDNdijelovi() As String = strdn.Split("/"c)
        Dim strTipDN As String = strDNdijelovi(0) & strDNdijelovi(1)

        ' VB "/" on Integers yields a Double, so 110 gives dbDebljina1 = 3.4375 and 75 gives
        ' dbDebljina2 = 2.34375. Every circle radius and line offset below is a multiple of one of
        ' these two values.
        Dim dbDebljina1 As Double = decDNveci / 32 '0.105
        Dim dbDebljina As Double = decDNveci / decDNmanji '0.218
        Dim dbDebljina2 As Double = decDNmanji / 32 '0.105

        ' All block geometry is drawn relative to this point, and the reference is created here
        ' before the drag moves it.
        Dim ptlOriginal As New Point3d(0.0, 0.0, 0.0)

        ' An uncommitted transaction is aborted when the Using block ends. If the placement is
        ' cancelled, even a block definition created earlier in this call is discarded.
        Using trans As Transaction = db.TransactionManager.StartTransaction 'startovanje rollback menagera

            Dim bt As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

            ' The cache key holds only the layer name and size text, not kf1 or kf2. An existing
            ' definition is reused as it stands, so edits to the drawing steps below, or different
            ' kf values, never alter blocks already stored in a drawing.
            If bt.Has("ISSOrg_REAL" & imeLejera & strTipDN) = False Then

                Dim recIdk As BlockTableRecord

                ' The block table was opened ForRead for the Has check, and it must be opened for
                ' write before Add.
                bt.UpgradeOpen()

                recIdk = New BlockTableRecord
                recIdk.Name = "ISSOrg_REAL" & imeLejera & strTipDN
                recIdk.Explodable = False  'ovo odvaja kao blok i ne dozvoljava explode
                bt.Add(recIdk)

                ' Each new object must be registered with the transaction after being added, or it
                ' is not committed. The same pairing follows every AppendEntity below.
                trans.AddNewlyCreatedDBObject(recIdk, True)

                ' Inner circle, radius 1.6·dbDebljina1: for 110 that is 1.6 × 3.4375 = 5.5.
                Dim crcKrug As Circle = New Circle()
                crcKrug.SetDatabaseDefaults(db)
                crcKrug.Center = ptlOriginal
                crcKrug.Radius = 1.6 * dbDebljina1
                crcKrug.ColorIndex = 50
                recIdk.AppendEntity(crcKrug)
                trans.AddNewlyCreatedDBObject(crcKrug, True)

                ' Outer circle, radius 2.3·dbDebljina1 (7.90625 for 110). The same distance is
                ' used later for pt11L and pt12L, so those two points lie on this circle.
                Dim crcKrug1 As Circle = New Circle()
                crcKrug1.SetDatabaseDefaults(db)
                crcKrug1.Center = ptlOriginal
                crcKrug1.Radius = 2.3 * dbDebljina1
                crcKrug1.ColorIndex = 50
                recIdk.AppendEntity(crcKrug1)
                trans.AddNewlyCreatedDBObject(crcKrug1, True)

                Dim lnlR5 As Line

                Dim lnlL5 As Line

                Dim vcPol As Object

                Dim ptTmp As Point3d

                Dim pt1R0000 As Point3d
                Dim pt2R0000 As Point3d
                Dim pt3R0000 As Point3d
                Dim pt4R0000 As Point3d
                Dim pt5R0000 As Point3d
                Dim pt6R0000 As Point3d
                Dim pt7R0000 As Point3d
                Dim pt8R0000 As Point3d
                Dim pt9R0000 As Point3d
                Dim pt10R0000 As Point3d
                Dim pt11R0000 As Point3d
                Dim pt12R0000 As Point3d

                Dim pt1L0000 As Point3d
                Dim pt2L0000 As Point3d
                Dim pt3L0000 As Point3d
                Dim pt4L0000 As Point3d
                Dim pt5L0000 As Point3d
                Dim pt6L0000 As Point3d
                Dim pt7L0000 As Point3d
                Dim pt8L0000 As Point3d
                Dim pt9L0000 As Point3d
                Dim pt10L0000 As Point3d
                Dim pt11L0000 As Point3d 'odKruzRez
                Dim pt12L0000 As Point3d 'doKruzRez

                Dim ptoTemp As Point3d

                ''''''''''Desna strana''''''''''''''

                'Gore=>
                vcPol = PolarPoint(ptlOriginal, 0, 3.4 * dbDebljina1 * kf1 + 0.4 * dbDebljina1 + 4.4 * dbDebljina2 * kf2 + 2.3 * dbDebljina1 + 0.4 * dbDebljina2)

                ' Every PolarPoint result is checked for Nothing, and a missing result becomes New
                ' Point3d, which is (0,0,0). A failed call therefore puts that vertex at the block
                ' origin instead of raising an error. The right outline starts at the same
                ' distance later stored as dbOrg1; with 110/75 and kf1 = kf2 = 1 that is 32.21875
                ' along angle 0.
                If vcPol Is Nothing Then
                    ptTmp = New Point3d
                Else
                    ptTmp = CType(vcPol, Point3d)
                End If

                'dole=>
                vcPol = PolarPoint(ptTmp, 4.71238898, 2.3 * dbDebljina2)

                ' 4.71238898 is about 3π/2 and 1.57079633 (used next) about π/2. pt1R is moved
                ' 2.3·dbDebljina2 one way and pt2R then 4.6·dbDebljina2 back, so ptTmp lies
                ' halfway between them (5.390625 each side for 75).
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt1R0000 = ptoTemp

                'po desnoj dole=>
                vcPol = PolarPoint(pt1R0000, 1.57079633, 4.6 * dbDebljina2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt2R0000 = ptoTemp

                'dole desna linija
                lnlR5 = New Line(pt1R0000, pt2R0000)
                ' lnlR5 is reused for every line of the right outline. Each line gets the database
                ' defaults, then color 50, is appended to the block record and registered with the
                ' transaction.
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                '''''''''Rub Rez''''''''''

                'Rez dolje-=>
                vcPol = PolarPoint(pt1R0000, 3.14159265, 0.4 * dbDebljina2 * kf2)

                ' 3.14159265 is about π. pt3R sits 0.4·dbDebljina2·kf2 from pt1R, and pt7R later
                ' gets the same offset from pt2R.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt3R0000 = ptoTemp

                'Lijeva dole vertikala/kruzni rez
                lnlR5 = New Line(pt1R0000, pt3R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Gore Lijevo=>
                vcPol = PolarPoint(pt3R0000, 1.57079633, 0.3 * dbDebljina2)

                ' A short 0.3·dbDebljina2 step from pt3R toward the pt2R side. pt8R mirrors it
                ' from pt7R using 3π/2 instead of π/2.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt4R0000 = ptoTemp

                'lijeva dole vertikala
                lnlR5 = New Line(pt3R0000, pt4R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'GoreDesno x 2=>
                vcPol = PolarPoint(pt4R0000, 3.14159265, 2 * dbDebljina2 * kf2)

                ' The long segment is 2·dbDebljina2·kf2 (4.6875 for 75 with kf2 = 1), and the same
                ' length recurs for pt9R, pt11R and pt12R.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt5R0000 = ptoTemp

                'gornja vertikala
                lnlR5 = New Line(pt4R0000, pt5R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'gore dolje
                vcPol = PolarPoint(pt5R0000, 2.35619449, 0.5657 * dbDebljina2)

                ' 2.35619449 is about 3π/4 and 0.5657 is about 0.4·√2. The diagonal therefore
                ' covers 0.4·dbDebljina2 in each direction if the angle is the 45° diagonal,
                ' giving a length of about 1.326 for 75.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt6R0000 = ptoTemp

                'kosa linija
                lnlR5 = New Line(pt5R0000, pt6R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Za rezatuz-Dole levo do
                vcPol = PolarPoint(pt2R0000, 3.14159265, 0.4 * dbDebljina2 * kf2)

                ' Repeats the pt3R step from the other end point pt2R, so the outline is symmetric
                ' about the line through ptTmp.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If
                pt7R0000 = ptoTemp

                lnlR5 = New Line(pt2R0000, pt7R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Za rezatuz-Dole levo levo
                vcPol = PolarPoint(pt7R0000, 4.71238898, 0.3 * dbDebljina2)

                ' Mirror of the pt4R step: the same 0.3·dbDebljina2 length, with the angle 3π/2
                ' instead of π/2.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt8R0000 = ptoTemp

                'Za rezatuz-Gore levo=>
                lnlR5 = New Line(pt7R0000, pt3R0000)
                ' No separate pt7R–pt8R or pt3R–pt4R lines are drawn here. This single pt7R–pt3R
                ' line spans the whole width between the two sides.
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Za rezatuz-Gore levo 2x=>
                vcPol = PolarPoint(pt8R0000, 3.14159265, 2 * dbDebljina2 * kf2)

                ' Same 2·dbDebljina2·kf2 length as the pt4R–pt5R segment, giving the matching long
                ' edge on this side.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt9R0000 = ptoTemp

                'Za rezatuz-kosa linija
                lnlR5 = New Line(pt8R0000, pt9R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Za rezatuz-kosa linija
                vcPol = PolarPoint(pt9R0000, 3.92699082, 0.5657 * dbDebljina2)

                ' 3.92699082 is about 5π/4, the mirror of the 3π/4 step used for pt6R.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt10R0000 = ptoTemp

                'Za rezatuz-kosa linija
                lnlR5 = New Line(pt9R0000, pt10R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Za rezatuz-unazad(-x)
                lnlR5 = New Line(pt5R0000, pt9R0000)
                ' These two cross lines, pt5R–pt9R and then pt6R–pt10R, join the ends of both
                ' halves.
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Za rezatuz- vertikala unazad
                lnlR5 = New Line(pt6R0000, pt10R0000)
                lnlR5.SetDatabaseDefaults(db)
                lnlR5.ColorIndex = 50
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                ' pt11R and pt12R extend another 2·dbDebljina2·kf2 beyond pt6R and pt10R.
                vcPol = PolarPoint(pt6R0000, 3.14159265, 2 * dbDebljina2 * kf2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt11R0000 = ptoTemp

                'Za rezatuz-gore unazad
                lnlR5 = New Line(pt6R0000, pt11R0000)
                ' This line and the pt10R–pt12R line below get no ColorIndex, so they keep the
                ' color set by SetDatabaseDefaults instead of 50. The same holds for the two
                ' closing lines of the left outline.
                lnlR5.SetDatabaseDefaults(db)
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                'Za rezatuz-unazad-dole
                vcPol = PolarPoint(pt10R0000, 3.14159265, 2 * dbDebljina2 * kf2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt12R0000 = ptoTemp

                'Za rezatuz-gore desno
                lnlR5 = New Line(pt10R0000, pt12R0000)
                lnlR5.SetDatabaseDefaults(db)
                recIdk.AppendEntity(lnlR5)
                trans.AddNewlyCreatedDBObject(lnlR5, True)

                ''' '''''''''Rub Rez''''''''''

                ''''''''''Lijeva strana''''''''''''''

                vcPol = PolarPoint(ptlOriginal, 0, 3.4 * dbDebljina1 * kf1 + 2.3 * dbDebljina1 + 0.4 * dbDebljina1)

                ' The left outline starts nearer the origin and has no dbDebljina2 term. With
                ' 110/75 and kf1 = 1 the start is 11.6875 + 7.90625 + 1.375 = 20.96875.
                If vcPol Is Nothing Then
                    ptTmp = New Point3d
                Else
                    ptTmp = CType(vcPol, Point3d)
                End If

                vcPol = PolarPoint(ptTmp, 4.71238898, 2.3 * dbDebljina2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                ' The left side repeats the right side's offsets step for step. pt1L through pt10L
                ' are therefore the right outline shifted toward the origin by exactly
                ' 4.4·dbDebljina2·kf2 + 0.4·dbDebljina2 (11.25 for 75 with kf2 = 1).
                pt1L0000 = ptoTemp

                vcPol = PolarPoint(pt1L0000, 1.57079633, 4.6 * dbDebljina2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt2L0000 = ptoTemp

                lnlL5 = New Line(pt1L0000, pt2L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt1L0000, 3.14159265, 0.4 * dbDebljina2 * kf2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt3L0000 = ptoTemp

                lnlL5 = New Line(pt1L0000, pt3L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt3L0000, 1.57079633, 0.3 * dbDebljina2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt4L0000 = ptoTemp

                lnlL5 = New Line(pt3L0000, pt4L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt4L0000, 3.14159265, 2 * dbDebljina2 * kf2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt5L0000 = ptoTemp

                lnlL5 = New Line(pt4L0000, pt5L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt5L0000, 2.35619449, 0.5657 * dbDebljina2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt6L0000 = ptoTemp

                lnlL5 = New Line(pt5L0000, pt6L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt2L0000, 3.14159265, 0.4 * dbDebljina2 * kf2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt7L0000 = ptoTemp

                lnlL5 = New Line(pt2L0000, pt7L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt7L0000, 4.71238898, 0.3 * dbDebljina2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt8L0000 = ptoTemp

                lnlL5 = New Line(pt7L0000, pt3L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt8L0000, 3.14159265, 2 * dbDebljina2 * kf2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt9L0000 = ptoTemp

                lnlL5 = New Line(pt8L0000, pt9L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                vcPol = PolarPoint(pt9L0000, 3.92699082, 0.5657 * dbDebljina2)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt10L0000 = ptoTemp

                lnlL5 = New Line(pt9L0000, pt10L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                lnlL5 = New Line(pt5L0000, pt9L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                lnlL5 = New Line(pt6L0000, pt10L0000)
                lnlL5.SetDatabaseDefaults(db)
                lnlL5.ColorIndex = 50
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                'Prvi gore Lijevo
                vcPol = PolarPoint(ptlOriginal, 5.51524044, 2.3 * dbDebljina1)

                ' pt11L and pt12L are measured from the block origin at the outer-circle radius.
                ' 5.51524044 + 0.767944871 is about 2π, so the two points mirror each other across
                ' the angle-0 direction.
                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If

                pt11L0000 = ptoTemp

                ' This line and the next run from the left outline's outer diagonal ends, pt6L and
                ' pt10L, to those points on the outer circle.
                lnlL5 = New Line(pt6L0000, pt11L0000)
                lnlL5.SetDatabaseDefaults(db)
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                'dole okomito/kruzne
                vcPol = PolarPoint(ptlOriginal, 0.767944871, 2.3 * dbDebljina1)

                If vcPol Is Nothing Then
                    ptoTemp = New Point3d
                Else
                    ptoTemp = CType(vcPol, Point3d)
                End If
                pt12L0000 = ptoTemp

                'kruzne linija
                lnlL5 = New Line(pt10L0000, pt12L0000)
                lnlL5.SetDatabaseDefaults(db)
                recIdk.AppendEntity(lnlL5)
                trans.AddNewlyCreatedDBObject(lnlL5, True)

                ' The id of the definition just built is looked up by name. The new reference
                ' points to it at the origin with no transform yet.
                Dim idcIdIscrtavanog As ObjectId = bt.Item(recIdk.Name)
                Dim brfBlocRef As BlockReference = New BlockReference(ptlOriginal, idcIdIscrtavanog)

                ' identifikator is cleared before the drag, so a 1 left from an earlier call
                ' cannot count as a successful placement here.
                identifikator = 0

                ' The rotation is set before the drag so the preview already shows the reference
                ' turned by dbRot.
                brfBlocRef.Rotation = dbRot

                Dim idrInsertOvojac As insertBlock = New insertBlock(brfBlocRef)

                ' Drag runs the insertBlock object interactively around brfBlocRef, which is not
                ' yet in any block record.
                doc.Editor.Drag(idrInsertOvojac)

                ' Only a 1 here leads to storing anything. Any other value skips the Commit, so
                ' the transaction is aborted and the definition created above is lost as well.
                If identifikator = 1 Then

                    'Odmah dodaj xdata
                    Dim rgtReg As RegAppTable = CType(trans.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                    ' XData can only be attached under a registered application name. "ISSObjekt"
                    ' is therefore added to the RegAppTable, upgraded for write, when it is
                    ' missing.
                    If rgtReg.Has("ISSObjekt") = False Then
                        rgtReg.UpgradeOpen()
                        Dim rgtTalbe As RegAppTableRecord = New RegAppTableRecord
                        rgtTalbe.Name = "ISSObjekt"
                        rgtReg.Add(rgtTalbe)
                        trans.AddNewlyCreatedDBObject(rgtTalbe, True)
                    End If

                    Dim Strdn0 As String 'STRdn

                    ' The label starts as the input size and is replaced only by an exact match of
                    ' both strdn and Mat_kan. VB "And" evaluates both sides, but the pairs differ,
                    ' so at most one line matches. For example, "110/75" with "SML" becomes
                    ' "100/80"; a combination not listed keeps strdn unchanged.
                    Strdn0 = strdn

                    'Druge velicine
                    If strdn = "75/75" And Mat_kan = "SML" Then Strdn0 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then Strdn0 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then Strdn0 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then Strdn0 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then Strdn0 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then Strdn0 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then Strdn0 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then Strdn0 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then Strdn0 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then Strdn0 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then Strdn0 = "200/150"

                    ' The "As" table maps some sizes differently from "SML", for example "75/50"
                    ' becomes "70/56" here but "80/50" above. Sizes like "50/32" appear only in
                    ' this table.
                    If strdn = "50/50" And Mat_kan = "As" Then Strdn0 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then Strdn0 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then Strdn0 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then Strdn0 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then Strdn0 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then Strdn0 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then Strdn0 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then Strdn0 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then Strdn0 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then Strdn0 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then Strdn0 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then Strdn0 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then Strdn0 = "200/150"
                    'End druge velicine

                    Dim dbOrg1 As Double = (3.4 * dbDebljina1 * kf1) + (0.4 * dbDebljina1) + (4.4 * dbDebljina2 * kf2) + (2.3 * dbDebljina1) + (0.4 * dbDebljina2)
                    ' dbOrg1 repeats the right outline's start distance exactly. dbOrg2 uses only
                    ' dbDebljina1: with 110 and kf1 = 1 it is 8.25 + 1.375 = 9.625, and dbOrg1 is
                    ' 32.21875.
                    Dim dbOrg2 As Double = (2.4 * dbDebljina1 * kf1) + (0.4 * dbDebljina1)

                    ' dbOrg3 is the same expression as dbOrg1. dbOrg4 is the dbDebljina2
                    ' counterpart of dbOrg2: 5.625 + 0.9375 = 6.5625 for 75 with kf2 = 1.
                    Dim dbOrg3 As Double = (3.4 * dbDebljina1 * kf1) + (0.4 * dbDebljina1) + (4.4 * dbDebljina2 * kf2) + (2.3 * dbDebljina1) + (0.4 * dbDebljina2)
                    Dim dbOrg4 As Double = (2.4 * dbDebljina2 * kf2) + (0.4 * dbDebljina2)

                    ' The 1001 entry names the registered application, and the fifteen 1000
                    ' strings follow in a fixed order that readers depend on. Doubles joined with
                    ' & are formatted with the current culture, so the decimal separator inside
                    ' the "a;b" pairs follows system settings.
                    Dim xdt() As TypedValue = {New TypedValue(1001, "ISSObjekt"), New TypedValue(1000, dbOrg1 & ";" & dbOrg2), New TypedValue(1000, "0;0"), New TypedValue(1000, dbOrg3 & ";" & dbOrg4),
                             New TypedValue(1000, dbOrg1 & ";" & dbOrg2), New TypedValue(1000, "0;0"), New TypedValue(1000, "0;0"), New TypedValue(1000, "DN " & Strdn0),
                             New TypedValue(1000, Tip_kan), New TypedValue(1000, Mat_kan), New TypedValue(1000, Pro_kan), New TypedValue(1000, "R45+L45"), New TypedValue(1000, "ISSOrg_"),
                             New TypedValue(1000, "0"), New TypedValue(1000, "IssObjekt"), New TypedValue(1000, "IssObjekt")}
                    Dim rbfXdata As New ResultBuffer(xdt)

                    brfBlocRef.XData = rbfXdata 'dodaje xdata

                    ' Whatever Z the drag produced is replaced with 0, keeping X and Y.
                    brfBlocRef.Position = New Point3d(brfBlocRef.Position.X, brfBlocRef.Position.Y, 0.0)

                    ' SetDatabaseDefaults assigns the current layer, so the Layer setting must
                    ' come after it. The layer used is strLejer, not imeLejera, which only affects
                    ' the block name.
                    brfBlocRef.SetDatabaseDefaults(db)
                    brfBlocRef.Layer = strLejer
                    ' Model space is opened for write to append the reference, and its block
                    ' Origin is set to (0,0,0) in this branch.
                    Dim btrIdkBTR As BlockTableRecord = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    btrIdkBTR.Origin = ptlOriginal
                    btrIdkBTR.AppendEntity(brfBlocRef)
                    trans.AddNewlyCreatedDBObject(brfBlocRef, True)

                    rgtReg.Dispose()
                    ' One Commit stores the new definition, the application registration if it was
                    ' added, and the placed reference together.
                    trans.Commit()
                    trans.Dispose()
                End If

            Else

                Dim strImeIscrtavanog As String = "ISSOrg_REAL" & imeLejera & strTipDN 'SML80/50
                Dim idcIdIscrtavanog As ObjectId = bt.Item(strImeIscrtavanog)
                ' The definition already exists, so nothing is drawn. The stored geometry is
                ' referenced as it stands, whatever kf1 and kf2 are now.
                Dim brfBlocRef As BlockReference = New BlockReference(ptlOriginal, idcIdIscrtavanog)

                ' As in the first branch, the flag is cleared before the drag and must read 1
                ' afterwards for the reference to be stored.
                identifikator = 0

                brfBlocRef.Rotation = dbRot

                Dim idrInsertOvojac As insertBlock = New insertBlock(brfBlocRef)

                doc.Editor.Drag(idrInsertOvojac)

                ' If the value is not 1, nothing has been added to the database in this branch, so
                ' the aborted transaction loses nothing but the unplaced reference.
                If identifikator = 1 Then

                    'Odmah dodaj xdata
                    Dim rgtReg As RegAppTable = CType(trans.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                    ' The same registration check as above, since the first branch may have run in
                    ' another drawing or not at all.
                    If rgtReg.Has("ISSObjekt") = False Then
                        rgtReg.UpgradeOpen()
                        Dim rgtTalbe As RegAppTableRecord = New RegAppTableRecord
                        rgtTalbe.Name = "ISSObjekt"
                        rgtReg.Add(rgtTalbe)
                        trans.AddNewlyCreatedDBObject(rgtTalbe, True)
                    End If

                    Dim Strdn0 As String 'STRdn

                    ' This mapping duplicates the first branch's table. Both copies must be kept
                    ' identical, or the same size gets different labels depending on whether the
                    ' block already existed.
                    Strdn0 = strdn

                    'Druge velicine
                    If strdn = "75/75" And Mat_kan = "SML" Then Strdn0 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then Strdn0 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then Strdn0 = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then Strdn0 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then Strdn0 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then Strdn0 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then Strdn0 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then Strdn0 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then Strdn0 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then Strdn0 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then Strdn0 = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then Strdn0 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then Strdn0 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then Strdn0 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then Strdn0 = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then Strdn0 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then Strdn0 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then Strdn0 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then Strdn0 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then Strdn0 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then Strdn0 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then Strdn0 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then Strdn0 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then Strdn0 = "200/150"
                    'End druge velicine

                    Dim dbOrg1 As Double = (3.4 * dbDebljina1 * kf1) + (0.4 * dbDebljina1) + (4.4 * dbDebljina2 * kf2) + (2.3 * dbDebljina1) + (0.4 * dbDebljina2)
                    ' These values use the current kf1 and kf2, which may differ from those used
                    ' when the reused geometry was drawn.
                    Dim dbOrg2 As Double = (2.4 * dbDebljina1 * kf1) + (0.4 * dbDebljina1)

                    Dim dbOrg3 As Double = (3.4 * dbDebljina1 * kf1) + (0.4 * dbDebljina1) + (4.4 * dbDebljina2 * kf2) + (2.3 * dbDebljina1) + (0.4 * dbDebljina2)
                    Dim dbOrg4 As Double = (2.4 * dbDebljina2 * kf2) + (0.4 * dbDebljina2)

                    ' This must match the first branch's XData layout entry for entry.
                    Dim xdt() As TypedValue = {New TypedValue(1001, "ISSObjekt"), New TypedValue(1000, dbOrg1 & ";" & dbOrg2), New TypedValue(1000, "0;0"), New TypedValue(1000, dbOrg3 & ";" & dbOrg4),
                             New TypedValue(1000, dbOrg1 & ";" & dbOrg2), New TypedValue(1000, "0;0"), New TypedValue(1000, "0;0"), New TypedValue(1000, "DN " & Strdn0),
                             New TypedValue(1000, Tip_kan), New TypedValue(1000, Mat_kan), New TypedValue(1000, Pro_kan), New TypedValue(1000, "R45+L45"), New TypedValue(1000, "ISSOrg_"),
                             New TypedValue(1000, "0"), New TypedValue(1000, "IssObjekt"), New TypedValue(1000, "IssObjekt")}
                    Dim rbfXdata As New ResultBuffer(xdt)

                    brfBlocRef.XData = rbfXdata 'dodaje xdata

                    brfBlocRef.Position = New Point3d(brfBlocRef.Position.X, brfBlocRef.Position.Y, 0.0)

                    ' The order is the same as above: defaults first, then strLejer, so the chosen
                    ' layer is not overwritten.
                    brfBlocRef.SetDatabaseDefaults(db)
                    brfBlocRef.Layer = strLejer
                    ' Here the reference is appended to model space without setting the model
                    ' space Origin.
                    CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(brfBlocRef)
                    trans.AddNewlyCreatedDBObject(brfBlocRef, True)

                    rgtReg.Dispose()
                    ' Commit stores the reference and any new application registration together.
                    trans.Commit()
                    trans.Dispose()
                End If
            End If
        End Using
    End Sub


End Module
