Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module Module1_n

    ''' <summary>
    ''' Converts each picked 2D symbol that carries ISSObjekt data into a 3D object. Pipes become a
    ''' swept solid with sockets, built in this method. Every other recognised type becomes a block
    ''' inserted from a drawing file by Insert_blok_konverzija. Each insert is flattened to Z = 0,
    ''' its fifteen data fields are read and separator-normalised, and one branch chosen by ISSNaziv
    ''' builds the replacement. The symbol is erased when zamijenjen ends True, and everything runs
    ''' inside one outer transaction that commits at the end.
    ''' </summary>
    Sub konvert_3d()
        ' Declared once for the whole run and reset to "0" before each insert is read, so a field
        ' missing from an insert's data is "0". An ISSNaziv still at "0" matches no branch below.
        Dim Red_sifon_voda As String = "0"
        ' The fifteen fields are declared in the order they sit in the data: Red_sifon_voda is
        ' position 1, Line_layer 2, and so on down to PROFILss at 15. The first thirteen are
        ' handed on as text to the 3D object. Among all fifteen, only Red_sifon_voda, ISSProfil
        ' and ISSNaziv are also used by the conversion itself.
        Dim Line_layer As String = "0"
        ' Position 3. It is only carried to the 3D object, altered at most by the separator swap.
        Dim Red_sifon_otpad As String = "0"
        Dim Tocka As String = "0"
        Dim KotaVrha As String = "0"
        Dim KotaDna As String = "0"
        ' Position 7. Wherever it is used, its first three characters are dropped. What remains is
        ' one size such as "110", or two sizes joined by '/' such as "50/110" for the two-size
        ' fittings. The full value, prefix included, is still passed to the 3D object.
        Dim ISSProfil As String = "0"
        Dim Smjer As String = "0"
        ' Position 9. It is only passed on, so the separator swap changes only how it is stored on
        ' the 3D object.
        Dim Pad As String = "0"
        Dim ISSRefStajaliste As String = "0"
        Dim BBGNaziv As String = "0"
        ' Position 12, the type that selects the conversion branch. It is not changed after the
        ' separator swap, and each branch compares it with different literals, so at most one
        ' branch runs for an insert.
        Dim ISSNaziv As String = "0"
        Dim BBGProfil As String = "0"
        ' Position 14. Like PROFILss it is read and normalised, but every call below passes
        ' "IssObjekt" in its place.
        Dim NAZIVss As String = "0"
        Dim PROFILss As String = "0"


        ' The command works on whichever drawing is active when it starts.
        Dim dm As DocumentCollection = Acad.DocumentManager
        ' This document's Editor runs the selection prompt, and its Database receives every
        ' change.
        Dim doc As Document = dm.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Assigned only inside the transaction, after the pick has succeeded.
        Dim bt As BlockTable

        ' Only block inserts that carry data under "ISSObjekt" can be picked, so every id in the
        ' loop is a tagged insert.
        Dim tvs(1) As TypedValue
        ' DxfCode.Start matches the entity type name, so only block inserts pass.
        tvs.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        ' A regapp-name entry requires the entity to carry extended data under that application.
        ' Entries without a grouping operator are combined as AND, so both conditions must hold.
        tvs.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 1)
        Dim selFtr As New SelectionFilter(tvs)
        Dim sSetPrompt As PromptSelectionResult
        ' Objects that fail the filter are not added to the set, and Status tells whether a set
        ' came back at all.
        sSetPrompt = doc.Editor.GetSelection(selFtr)

        ' A cancelled or empty pick leaves the drawing untouched.
        If sSetPrompt.Status = PromptStatus.OK Then
            ' One outer transaction for the whole run. The helper entities, all the erasures and,
            ' through nesting, the solids become permanent only at its Commit.
            Dim acTrans As Transaction = db.TransactionManager.StartTransaction()
            ' Using disposes the transaction on every way out, including an exception thrown
            ' outside the inner Try blocks. Disposal without Commit discards the whole run.
            Using acTrans
                ' Opened read-only, since it is used only to look up model space.
                bt = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim btr As BlockTableRecord
                ' Model space is opened for write because the pipe's helper circles and lines are
                ' appended here.
                btr = acTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim sSet As SelectionSet
                ' Holds only inserts that passed both filter entries.
                sSet = sSetPrompt.Value

                ' The ids are copied into a fixed collection before the loop, so erasing symbols
                ' inside the loop does not change what is iterated.
                Dim ss As New ObjectIdCollection(sSet.GetObjectIds)

                ' Each pass handles one insert from start to finish: flatten, read data,
                ' normalise, convert, and erase when replaced.
                For Each id As ObjectId In ss

                    ' Opened for write: its position is changed and, once replaced, it is erased at
                    ' the end.
                    Dim ent As Entity = acTrans.GetObject(id, OpenMode.ForWrite)

                    ' The filter admits only inserts, so this test mainly guards the narrowing
                    ' assignment that follows. An entity of any other type is skipped unchanged.
                    If TypeOf ent Is BlockReference Then

                        ' With Option Strict Off this assigns the Entity through an implicit cast,
                        ' and the TypeOf check above makes that cast succeed.
                        Dim simbol_2d As BlockReference = ent
                        ' Flattens the insert to Z = 0. The pipe ends and every 3D block's
                        ' insertion point are taken from this position.
                        simbol_2d.Position = New Point3d(simbol_2d.Position.X, simbol_2d.Position.Y, 0)

                        ' The application name has to be in the RegApp table before data can be
                        ' stored under it. The table is upgraded for write only when the name is
                        ' missing, so the record is added at most once.
                        Dim rgTable As RegAppTable = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)

                        If rgTable.Has("ISSObjekt") = False Then

                            ' Switches the already open table to write mode without opening it
                            ' again.
                            rgTable.UpgradeOpen()
                            Dim rgName As New RegAppTableRecord

                            rgName.Name = "ISSObjekt"
                            ' Adding the record to the table gives it its ObjectId in this
                            ' database.
                            rgTable.Add(rgName)
                            ' Registers the record with the transaction, so it is committed or
                            ' rolled back together with the rest of the run.
                            acTrans.AddNewlyCreatedDBObject(rgName, True)

                        End If

                        ' Index of the current data entry, starting at 0 for the application-name
                        ' entry.
                        Dim i As Integer = 0
                        ' Set once this insert's 3D replacement is in the drawing.
                        Dim zamijenjen As Boolean = False
                        ' Without this reset, an insert carrying fewer fields would keep the
                        ' remaining values of the insert handled before it.
                        Red_sifon_voda = "0" : Line_layer = "0" : Red_sifon_otpad = "0" : Tocka = "0" : KotaVrha = "0" : KotaDna = "0" : ISSProfil = "0" : Smjer = "0" : Pad = "0" : ISSRefStajaliste = "0" : BBGNaziv = "0" : ISSNaziv = "0" : BBGProfil = "0" : NAZIVss = "0" : PROFILss = "0"
                        ' GetXDataForApplication returns the application-name entry first, so
                        ' position 0 is skipped and the data fields start at position 1. Positions
                        ' past 15 are read but ignored.
                        For Each xdataValue As TypedValue In simbol_2d.GetXDataForApplication("ISSObjekt")
                            ' Every test is checked for every entry, and only the one equal to i
                            ' assigns. For example, an insert with 13 entries (the name plus
                            ' twelve fields) fills positions 1 to 12, while BBGProfil, NAZIVss and
                            ' PROFILss stay "0".
                            If i = 1 Then
                                ' Value.ToString turns whatever type the entry holds into text. A
                                ' real stored as 1.5 prints as "1.5" or "1,5" depending on the
                                ' current culture, which is one reason the separators are
                                ' normalised afterwards.
                                Red_sifon_voda = xdataValue.Value.ToString
                            End If
                            If i = 2 Then
                                ' Position 2, a text field. The separator swap below still applies
                                ' to it.
                                Line_layer = xdataValue.Value.ToString
                            End If
                            If i = 3 Then
                                Red_sifon_otpad = xdataValue.Value.ToString
                            End If
                            If i = 4 Then
                                Tocka = xdataValue.Value.ToString
                            End If
                            If i = 5 Then
                                ' Position 5. It is kept as text and passed on, and the conversion
                                ' never computes with it.
                                KotaVrha = xdataValue.Value.ToString
                            End If
                            If i = 6 Then
                                ' Position 6, handled like KotaVrha.
                                KotaDna = xdataValue.Value.ToString
                            End If
                            If i = 7 Then
                                ISSProfil = xdataValue.Value.ToString
                            End If
                            If i = 8 Then
                                Smjer = xdataValue.Value.ToString
                            End If
                            If i = 9 Then
                                Pad = xdataValue.Value.ToString
                            End If
                            If i = 10 Then
                                ISSRefStajaliste = xdataValue.Value.ToString
                            End If
                            If i = 11 Then
                                BBGNaziv = xdataValue.Value.ToString
                            End If
                            If i = 12 Then
                                ' The type text is kept exactly as stored, with no trimming, so
                                ' any extra character stops it from matching a branch literal.
                                ISSNaziv = xdataValue.Value.ToString
                            End If
                            If i = 13 Then
                                BBGProfil = xdataValue.Value.ToString
                            End If
                            If i = 14 Then
                                NAZIVss = xdataValue.Value.ToString
                            End If
                            If i = 15 Then
                                PROFILss = xdataValue.Value.ToString
                            End If
                            ' Incremented after every entry, including the name entry, so i always
                            ' equals the position of the next entry.
                            i = i + 1
                        Next

                        Dim separator As Double
                        ' Mid counts from 1, so position 2 of "0.6" or "0,6" is the separator. The
                        ' leading "0" and the trailing "6" are the same in both forms.
                        separator = 0.6


                        ' separator is only a probe. Converted with the current culture, 0.6 becomes
                        ' "0.6" or "0,6", so its second character is the decimal separator that
                        ' the implicit string-to-Double conversions below will expect.
                        If Mid(separator.ToString, 2, 1) = "." Then
                            ' The separator is '.', so every field has ',' turned into '.' before
                            ' anything is parsed. With any other separator neither block runs and
                            ' the fields stay exactly as read.
                            Red_sifon_voda = Red_sifon_voda.Replace(",", ".")
                            ' Text fields are swapped too, so a ',' inside Line_layer becomes '.'
                            ' before it is carried on.
                            Line_layer = Line_layer.Replace(",", ".")
                            Red_sifon_otpad = Red_sifon_otpad.Replace(",", ".")
                            Tocka = Tocka.Replace(",", ".")
                            KotaVrha = KotaVrha.Replace(",", ".")

                            KotaDna = KotaDna.Replace(",", ".")
                            ' A decimal in the profile written with ',' is given this culture's
                            ' '.' before the size conversions below read it.
                            ISSProfil = ISSProfil.Replace(",", ".")
                            Smjer = Smjer.Replace(",", ".")

                            Pad = Pad.Replace(",", ".")
                            ISSRefStajaliste = ISSRefStajaliste.Replace(",", ".")
                            BBGNaziv = BBGNaziv.Replace(",", ".")

                            ' The type names tested below contain neither '.' nor ',', so this
                            ' swap never changes which branch ISSNaziv matches.
                            ISSNaziv = ISSNaziv.Replace(",", ".")
                            BBGProfil = BBGProfil.Replace(",", ".")

                            NAZIVss = NAZIVss.Replace(",", ".")
                            PROFILss = PROFILss.Replace(",", ".")

                        End If

                        ' The separator is ',', so '.' becomes ','. Text fields are rewritten too,
                        ' so a '.' or ',' inside a name is swapped before it is carried to the 3D
                        ' object.
                        If Mid(separator.ToString, 2, 1) = "," Then
                            ' Under a ',' culture a distance written "2.5" becomes "2,5", which
                            ' the Double conversion of Red_sifon_voda then reads as 2.5.
                            Red_sifon_voda = Red_sifon_voda.Replace(".", ",")
                            Line_layer = Line_layer.Replace(".", ",")
                            Red_sifon_otpad = Red_sifon_otpad.Replace(".", ",")
                            Tocka = Tocka.Replace(".", ",")
                            KotaVrha = KotaVrha.Replace(".", ",")

                            KotaDna = KotaDna.Replace(".", ",")
                            ' A two-size profile keeps its '/', and only its decimal marks change.
                            ISSProfil = ISSProfil.Replace(".", ",")
                            Smjer = Smjer.Replace(".", ",")

                            Pad = Pad.Replace(".", ",")
                            ISSRefStajaliste = ISSRefStajaliste.Replace(".", ",")
                            BBGNaziv = BBGNaziv.Replace(".", ",")

                            ' As in the other branch, the literal type names contain no '.' or
                            ' ',', so matching is unaffected.
                            ISSNaziv = ISSNaziv.Replace(".", ",")
                            BBGProfil = BBGProfil.Replace(".", ",")

                            NAZIVss = NAZIVss.Replace(".", ",")
                            PROFILss = PROFILss.Replace(".", ",")
                        End If

                        ' Pipes are built here as a swept solid, and every other type is replaced
                        ' by a block from the library below. Type names are matched exactly,
                        ' including the trailing underscore.
                        If ISSNaziv = "ISScijev_" Then

                            ' Only the part before the first ';' is used. Assigning it to a Double
                            ' converts with the current culture, which is why the separators were
                            ' normalised above. A non-numeric value throws here, outside any Try,
                            ' and ends the whole command with nothing committed.
                            Dim Rastojanje_tg As Double = Red_sifon_voda.Split(";")(0)
                            ' The symbol's rotation, in radians, gives the direction of the pipe
                            ' axis through PolarPoint.
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Drops the first three characters of ISSProfil and keeps the rest,
                            ' which must be a number such as "110". A profile shorter than three
                            ' characters gives Right a negative length and it throws.
                            Dim Ent_red_sifon_vodaProfil As String = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3)
                            ' The string is divided by 20 through an implicit conversion. For
                            ' example, "110" gives radius 5.5, so the pipe's diameter is the
                            ' profile value divided by 10.
                            Dim Poluprecnik_Ent_red_sifon_vodaProfil As Double = Ent_red_sifon_vodaProfil / 20

                            ' Pipe ends, each Rastojanje_tg from the insertion point: the upper
                            ' one along rotat and the lower one along rotat - kut180.
                            Dim ToockaGornja3d As Point3d = PolarPoint(simbol_2d.Position, rotat, Rastojanje_tg)
                            ' Both ends use the same distance from the same flattened position;
                            ' only the angle differs.
                            Dim ToockaDonja3d As Point3d = PolarPoint(simbol_2d.Position, rotat - kut180, Rastojanje_tg)

                            ' Components of the vector from the upper end to the lower end. With
                            ' the upper end at (0,0,0) and the lower at (300,400,0), dX = 300, dY
                            ' = 400 and dZ = 0.
                            Dim dX As Double = ToockaDonja3d.X - ToockaGornja3d.X
                            Dim dY As Double = ToockaDonja3d.Y - ToockaGornja3d.Y
                            Dim dZ As Double = ToockaDonja3d.Z - ToockaGornja3d.Z

                            ' Exponent for Math.Pow, so each component below is squared: 300 gives
                            ' 90000 and 400 gives 160000.
                            Dim po As Double = 2.0
                            Dim dX_tok As Double = Math.Pow(dX, po)
                            Dim dY_tok As Double = Math.Pow(dY, po)
                            Dim dZ_tok As Double = Math.Pow(dZ, po)

                            ' Distance between the two ends. For example, ends at (0,0,0) and
                            ' (300,400,0) give 500. It scales the end vector to each socket
                            ' segment's length below. Two coinciding ends give 0, and that scaling
                            ' then yields non-numeric coordinates.
                            Dim Duljina_vektora As Double = Math.Sqrt(dX_tok + dY_tok + dZ_tok)

                            ' Profile circle at the upper end. It is added through the outer
                            ' transaction so it has an ObjectId that the sweep transaction can
                            ' open, and it is erased once the solid exists.
                            Dim Krug_ISSCijevglava As New Circle
                            ' Takes layer, colour and the other properties from the drawing's
                            ' current settings. The circle only lives until the sweep is done.
                            Krug_ISSCijevglava.SetDatabaseDefaults(db)
                            ' Centring the profile on the upper end puts it at the start of the
                            ' sweep path.
                            Krug_ISSCijevglava.Center = ToockaGornja3d
                            ' For "110" this is 5.5.
                            Krug_ISSCijevglava.Radius = Poluprecnik_Ent_red_sifon_vodaProfil
                            Krug_ISSCijevglava.Visible = True
                            ' Appended to model space, which was opened for write above.
                            btr.AppendEntity(Krug_ISSCijevglava)
                            ' Registering the circle with the outer transaction gives it a valid
                            ' ObjectId from here on.
                            acTrans.AddNewlyCreatedDBObject(Krug_ISSCijevglava, True)

                            ' Sweep path from the upper end to the lower end. Its start point
                            ' becomes the sweep base point.
                            Dim linija_ISSCijev_koma As New Line(ToockaGornja3d, ToockaDonja3d)
                            ' Uses the current drawing defaults, as the circle does.
                            linija_ISSCijev_koma.SetDatabaseDefaults(db)
                            btr.AppendEntity(linija_ISSCijev_koma)
                            ' Registered with the outer transaction, so the nested one can open it
                            ' by id.
                            acTrans.AddNewlyCreatedDBObject(linija_ISSCijev_koma, True)

                            ' Midpoint of the two ends. The swept pipe solid's centroid is moved
                            ' onto this point.
                            Dim Ref_Tocka As New Point3d((ToockaGornja3d.X + ToockaDonja3d.X) / 2, (ToockaGornja3d.Y + ToockaDonja3d.Y) / 2, (ToockaGornja3d.Z + ToockaDonja3d.Z) / 2)
                            ' Vector from the lower end to the upper end, held in a Point3d.
                            ' Scaled, it steps outward past the upper end; negated, it steps
                            ' outward past the lower end.
                            Dim Smjer_pruzanja_3d As New Point3d((ToockaGornja3d.X - ToockaDonja3d.X), (ToockaGornja3d.Y - ToockaDonja3d.Y), (ToockaGornja3d.Z - ToockaDonja3d.Z))

                            ' Multiplier on every socket segment length. At 1.0 each segment is
                            ' exactly its table length; changing it scales all four segments
                            ' together.
                            Dim pomak_zaglavlja_cijevi As Double = 1.0

                            ' The same active document as doc. Its Editor reports a failure to
                            ' open the helpers.
                            Dim doc_model As Document
                            doc_model = Acad.DocumentManager.MdiActiveDocument
                            Dim db_model As Database = doc_model.Database
                            ' Both the pipe sweep and the segment sweeps report their failures
                            ' through this Editor on the command line.
                            Dim Ed As Editor = doc_model.Editor
                            ' Read after the circle was added to the database, so the id is valid
                            ' for the nested transaction's GetObject.
                            Dim id_krug As ObjectId = Krug_ISSCijevglava.ObjectId
                            ' The path line's id. Both id variables are overwritten later with
                            ' each socket segment's helpers.
                            Dim id_konture_krug As ObjectId = linija_ISSCijev_koma.ObjectId
                            ' Started while acTrans is still open, so this transaction is nested
                            ' inside it. Its Commit becomes permanent only when acTrans commits,
                            ' and leaving it without Commit rolls back only the work done inside
                            ' it.
                            Dim acTrans_cijev_sweep As Transaction = db_model.TransactionManager.StartTransaction
                            Using acTrans_cijev_sweep
                                ' Any exception in here writes a message and ends the sweep
                                ' transaction without Commit, so the pipe solid and its data are
                                ' rolled back. The command then carries on: it erases the helper
                                ' circle and line, and later the 2D symbol itself.
                                Try
                                    ' Opened read-only: the sweep reads the circle as its profile
                                    ' and does not change it.
                                    Dim krug_face As Entity = TryCast(acTrans_cijev_sweep.GetObject(id_krug, OpenMode.ForRead), Entity)
                                    ' TryCast yields Nothing instead of throwing when an id opens
                                    ' as another type, and the check below relies on that.
                                    Dim konture As Curve = TryCast(acTrans_cijev_sweep.GetObject(id_konture_krug, OpenMode.ForRead), Curve)
                                    If krug_face Is Nothing OrElse konture Is Nothing Then
                                        Ed.WriteMessage(vbLf & "Problem opening the selected entities.")
                                        ' Exit Sub leaves the whole command. acTrans is then
                                        ' disposed without Commit, so every change made in this
                                        ' run, including earlier inserts, is rolled back.
                                        Exit Sub
                                    End If
                                    ' Turns the circle to lie across the path and sweeps it from
                                    ' the path's start.
                                    Dim sob As New SweepOptionsBuilder()
                                    sob.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                                    ' The line starts at the upper end, where the circle is
                                    ' centred, so the base point equals the circle's centre and
                                    ' the solid begins at the upper end.
                                    sob.BasePoint = konture.StartPoint
                                    sob.Bank = True
                                    ' A new solid that is not yet in any database. The next call
                                    ' gives it its body.
                                    Dim solid_sibanje As New Solid3d()
                                    ' Builds the pipe body from the circle and the line. If it
                                    ' throws, the Catch below leaves the sweep transaction
                                    ' uncommitted.
                                    solid_sibanje.CreateSweptSolid(krug_face, konture, sob.ToSweepOptions())

                                    ' The same axes on both sides make this matrix a pure
                                    ' translation, from the swept solid's centroid to Ref_Tocka.
                                    ' The orientation stays as the sweep produced it, and the pipe
                                    ' ends up centred between its two ends.
                                    Dim vektor_X As New Vector3d(1.0, 0.0, 0.0)
                                    Dim vektor_Y As New Vector3d(0.0, 1.0, 0.0)
                                    Dim vektor_Z As New Vector3d(0.0, 0.0, 1.0)
                                    Dim moveMatrix3d As Matrix3d
                                    ' Centroid of the solid as swept, before any move.
                                    Dim mp_2 As Solid3dMassProperties = solid_sibanje.MassProperties
                                    ' For example, a centroid at (150.1, 200, 0) and Ref_Tocka at
                                    ' (150, 200, 0) give a matrix that moves the solid by (-0.1,
                                    ' 0, 0).
                                    moveMatrix3d = Matrix3d.AlignCoordinateSystem(mp_2.Centroid, vektor_Y, vektor_X, vektor_Z,
                                                                  Ref_Tocka, vektor_Y, vektor_X, vektor_Z)
                                    ' Applied while the solid is still only in memory, before it
                                    ' is added to model space.
                                    solid_sibanje.TransformBy(moveMatrix3d)

                                    Dim acBlkTbl As BlockTable
                                    ' Opened through the sweep transaction, so objects appended
                                    ' here belong to it.
                                    acBlkTbl = acTrans_cijev_sweep.GetObject(db_model.BlockTableId, OpenMode.ForRead)
                                    Dim acBlkTblRec As BlockTableRecord
                                    ' Model space again, but opened in the nested transaction, so
                                    ' adding the pipe solid can be rolled back on its own.
                                    acBlkTblRec = acTrans_cijev_sweep.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                    ' The solid belongs to the sweep transaction. It is the body
                                    ' the socket segments are united into.
                                    acBlkTblRec.AppendEntity(solid_sibanje)
                                    ' From here on the solid has an ObjectId, which the data write
                                    ' below needs.
                                    acTrans_cijev_sweep.AddNewlyCreatedDBObject(solid_sibanje, True)

                                    ' Only a starting value. It is set to the upper end before the
                                    ' first segment is built.
                                    Dim Ref_Tocka_odstojanja As Point3d = ToockaDonja3d
                                    ' All six stay 0 for a profile not listed below, so every
                                    ' socket segment then has zero length.
                                    Dim Razlika_koordV_X_zatv, Razlika_koordV_Y_zatv, Razlika_koordV_Z_zatv, Razlika_koordH_X_zatv, Razlika_koordH_Y_zatv, Razlika_koordH_Z_zatv As Double
                                    Razlika_koordH_X_zatv = 0.0
                                    Razlika_koordH_Y_zatv = 0.0
                                    Razlika_koordH_Z_zatv = 0.0
                                    Razlika_koordV_X_zatv = 0.0
                                    Razlika_koordV_Y_zatv = 0.0
                                    Razlika_koordV_Z_zatv = 0.0

                                    ' Axial length of socket segment 0, the first step outward
                                    ' from the upper end. Sizes share rows as 50/56, 70/75/80,
                                    ' 100/110 and 150/160, the same grouping the block-size
                                    ' mapping below uses.
                                    If Ent_red_sifon_vodaProfil = "32" Then
                                        ' For "32", segment 0 is 0.4 long, one ninth of its 3.6
                                        ' diameter. The same one-to-nine ratio holds exactly in
                                        ' the rows up to 125.
                                        Razlika_koordV_X_zatv = 0.4
                                    End If
                                    If Ent_red_sifon_vodaProfil = "50" Then
                                        ' Compared as text, so "50" matches while "50.0" or " 50"
                                        ' matches no row and leaves the value at 0.
                                        Razlika_koordV_X_zatv = 0.625
                                    End If
                                    If Ent_red_sifon_vodaProfil = "56" Then
                                        ' 56 takes the same value as 50.
                                        Razlika_koordV_X_zatv = 0.625
                                    End If
                                    If Ent_red_sifon_vodaProfil = "70" Then
                                        ' 70, 75 and 80 all take 0.9375.
                                        Razlika_koordV_X_zatv = 0.9375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "75" Then
                                        Razlika_koordV_X_zatv = 0.9375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "80" Then
                                        Razlika_koordV_X_zatv = 0.9375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "110" Then
                                        ' For "110" the table gives 1.375, which is 11 × 0.125.
                                        ' The rows up to 125 follow the same size / 10 × 0.125
                                        ' rule, counting 56 as 50, 70 and 80 as 75, and 100 as
                                        ' 110.
                                        Razlika_koordV_X_zatv = 1.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "100" Then
                                        Razlika_koordV_X_zatv = 1.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "125" Then
                                        ' 125 has a row of its own in every table here, and the
                                        ' block-size mapping also keeps it unchanged.
                                        Razlika_koordV_X_zatv = 1.5625
                                    End If
                                    If Ent_red_sifon_vodaProfil = "160" Then
                                        Razlika_koordV_X_zatv = 2.0001
                                    End If
                                    If Ent_red_sifon_vodaProfil = "150" Then
                                        Razlika_koordV_X_zatv = 2.0001
                                    End If
                                    If Ent_red_sifon_vodaProfil = "200" Then
                                        Razlika_koordV_X_zatv = 2.5001
                                    End If
                                    If Ent_red_sifon_vodaProfil = "250" Then
                                        Razlika_koordV_X_zatv = 3.1251
                                    End If

                                    ' Axial length of segment 1, which follows directly after
                                    ' segment 0.
                                    If Ent_red_sifon_vodaProfil = "32" Then
                                        ' For "32", segment 1 is 3.0 long. In every row, segment 1
                                        ' is the longest of the three upper segments.
                                        Razlika_koordV_Y_zatv = 3.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "50" Then
                                        Razlika_koordV_Y_zatv = 3.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "56" Then
                                        Razlika_koordV_Y_zatv = 3.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "70" Then
                                        Razlika_koordV_Y_zatv = 3.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "75" Then
                                        Razlika_koordV_Y_zatv = 3.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "80" Then
                                        Razlika_koordV_Y_zatv = 3.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "110" Then
                                        ' For "110", segment 1 spans 4.125, so the upper socket
                                        ' reaches 1.375 + 4.125 = 5.5 from the upper end before
                                        ' segment 2 starts.
                                        Razlika_koordV_Y_zatv = 4.125
                                    End If
                                    If Ent_red_sifon_vodaProfil = "100" Then
                                        Razlika_koordV_Y_zatv = 4.125
                                    End If
                                    If Ent_red_sifon_vodaProfil = "125" Then
                                        Razlika_koordV_Y_zatv = 4.6875
                                    End If
                                    If Ent_red_sifon_vodaProfil = "160" Then
                                        ' For 150 and 160, segment 1 is 6.0 long, and the three
                                        ' upper lengths sum to 2.0001 + 6.0 + 1.2 = 9.2001, which
                                        ' is also segment 3's length.
                                        Razlika_koordV_Y_zatv = 6.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "150" Then
                                        Razlika_koordV_Y_zatv = 6.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "200" Then
                                        Razlika_koordV_Y_zatv = 7.5
                                    End If
                                    If Ent_red_sifon_vodaProfil = "250" Then
                                        Razlika_koordV_Y_zatv = 9.375
                                    End If

                                    ' Axial length of segment 2, the outermost step at the upper
                                    ' end. Segment 3 at the lower end is as long as segments 0, 1
                                    ' and 2 together, e.g. 1.375 + 4.125 + 0.825 = 6.325 for
                                    ' "110".
                                    If Ent_red_sifon_vodaProfil = "32" Then
                                        ' For "32", segment 2 is 0.6 long, so the three upper
                                        ' segments reach 0.4 + 3.0 + 0.6 = 4.0 beyond the upper
                                        ' end, and segment 3 at the lower end is 4.0 long too.
                                        Razlika_koordV_Z_zatv = 0.6
                                    End If
                                    If Ent_red_sifon_vodaProfil = "50" Then
                                        ' For 50 and 56 the upper socket totals 0.625 + 3.375 +
                                        ' 0.675 = 4.675.
                                        Razlika_koordV_Z_zatv = 0.675
                                    End If
                                    If Ent_red_sifon_vodaProfil = "56" Then
                                        Razlika_koordV_Z_zatv = 0.675
                                    End If
                                    If Ent_red_sifon_vodaProfil = "70" Then
                                        ' For 70, 75 and 80 the total is 0.9375 + 3.75 + 0.75 =
                                        ' 5.4375.
                                        Razlika_koordV_Z_zatv = 0.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "75" Then
                                        Razlika_koordV_Z_zatv = 0.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "80" Then
                                        Razlika_koordV_Z_zatv = 0.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "110" Then
                                        Razlika_koordV_Z_zatv = 0.825
                                    End If
                                    If Ent_red_sifon_vodaProfil = "100" Then
                                        Razlika_koordV_Z_zatv = 0.825
                                    End If
                                    If Ent_red_sifon_vodaProfil = "125" Then
                                        ' For 125 the total is 1.5625 + 4.6875 + 0.9375 = 7.1875.
                                        Razlika_koordV_Z_zatv = 0.9375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "160" Then
                                        Razlika_koordV_Z_zatv = 1.2
                                    End If
                                    If Ent_red_sifon_vodaProfil = "150" Then
                                        Razlika_koordV_Z_zatv = 1.2
                                    End If
                                    If Ent_red_sifon_vodaProfil = "200" Then
                                        ' For 200 the total is 2.5001 + 7.5 + 1.5 = 11.5001.
                                        Razlika_koordV_Z_zatv = 1.5
                                    End If
                                    If Ent_red_sifon_vodaProfil = "250" Then
                                        ' For 250 the total is 3.1251 + 9.375 + 1.875 = 14.3751.
                                        Razlika_koordV_Z_zatv = 1.875
                                    End If

                                    ' Outer diameter of segment 0. The circle's radius is half of
                                    ' it, e.g. 12.375 / 2 = 6.1875 for "110".
                                    If Ent_red_sifon_vodaProfil = "32" Then
                                        ' Segment 0's diameter is size / 10 × 1.125, so 3.2 ×
                                        ' 1.125 = 3.6 for "32". This holds exactly in the rows up
                                        ' to 125.
                                        Razlika_koordH_X_zatv = 3.6
                                    End If
                                    If Ent_red_sifon_vodaProfil = "50" Then
                                        Razlika_koordH_X_zatv = 5.625
                                    End If
                                    If Ent_red_sifon_vodaProfil = "56" Then
                                        Razlika_koordH_X_zatv = 5.625
                                    End If
                                    If Ent_red_sifon_vodaProfil = "70" Then
                                        Razlika_koordH_X_zatv = 8.4375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "75" Then
                                        Razlika_koordH_X_zatv = 8.4375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "80" Then
                                        Razlika_koordH_X_zatv = 8.4375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "110" Then
                                        ' Against the pipe's own diameter of 11, the value 12.375
                                        ' makes segment 0 stand out (12.375 - 11) / 2 = 0.6875
                                        ' beyond the pipe wall for "110".
                                        Razlika_koordH_X_zatv = 12.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "100" Then
                                        Razlika_koordH_X_zatv = 12.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "125" Then
                                        Razlika_koordH_X_zatv = 14.0625
                                    End If
                                    If Ent_red_sifon_vodaProfil = "160" Then
                                        Razlika_koordH_X_zatv = 17.9999
                                    End If
                                    If Ent_red_sifon_vodaProfil = "150" Then
                                        Razlika_koordH_X_zatv = 17.9999
                                    End If
                                    If Ent_red_sifon_vodaProfil = "200" Then
                                        Razlika_koordH_X_zatv = 22.4999
                                    End If
                                    If Ent_red_sifon_vodaProfil = "250" Then
                                        Razlika_koordH_X_zatv = 28.1249
                                    End If

                                    ' Outer diameter of segment 1, e.g. 13.75 for "110".
                                    If Ent_red_sifon_vodaProfil = "32" Then
                                        ' Segment 1's diameter is size / 10 × 1.25 in every row:
                                        ' 3.2 × 1.25 = 4.0 here, and 16 × 1.25 = 20.0 for 150 and
                                        ' 160.
                                        Razlika_koordH_Y_zatv = 4.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "50" Then
                                        Razlika_koordH_Y_zatv = 6.25
                                    End If
                                    If Ent_red_sifon_vodaProfil = "56" Then
                                        Razlika_koordH_Y_zatv = 6.25
                                    End If
                                    If Ent_red_sifon_vodaProfil = "70" Then
                                        Razlika_koordH_Y_zatv = 9.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "75" Then
                                        Razlika_koordH_Y_zatv = 9.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "80" Then
                                        Razlika_koordH_Y_zatv = 9.375
                                    End If
                                    If Ent_red_sifon_vodaProfil = "110" Then
                                        Razlika_koordH_Y_zatv = 13.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "100" Then
                                        Razlika_koordH_Y_zatv = 13.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "125" Then
                                        Razlika_koordH_Y_zatv = 15.625
                                    End If
                                    If Ent_red_sifon_vodaProfil = "160" Then
                                        Razlika_koordH_Y_zatv = 20.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "150" Then
                                        Razlika_koordH_Y_zatv = 20.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "200" Then
                                        Razlika_koordH_Y_zatv = 25.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "250" Then
                                        Razlika_koordH_Y_zatv = 31.25
                                    End If

                                    ' Outer diameter of segment 2, e.g. 15.8125 for "110". Segment
                                    ' 3 uses the pipe's own diameter instead.
                                    If Ent_red_sifon_vodaProfil = "32" Then
                                        ' Segment 2's diameter is size / 10 × 1.4375, for example
                                        ' 3.2 × 1.4375 = 4.6 and 11 × 1.4375 = 15.8125. The rows
                                        ' for 70, 75, 80 and 125 hold that product rounded to four
                                        ' decimal places, such as 10.7813 for 7.5 × 1.4375.
                                        Razlika_koordH_Z_zatv = 4.6
                                    End If
                                    If Ent_red_sifon_vodaProfil = "50" Then
                                        Razlika_koordH_Z_zatv = 7.1875
                                    End If
                                    If Ent_red_sifon_vodaProfil = "56" Then
                                        Razlika_koordH_Z_zatv = 7.1875
                                    End If
                                    If Ent_red_sifon_vodaProfil = "70" Then
                                        Razlika_koordH_Z_zatv = 10.7813
                                    End If
                                    If Ent_red_sifon_vodaProfil = "75" Then
                                        Razlika_koordH_Z_zatv = 10.7813
                                    End If
                                    If Ent_red_sifon_vodaProfil = "80" Then
                                        Razlika_koordH_Z_zatv = 10.7813
                                    End If
                                    If Ent_red_sifon_vodaProfil = "110" Then
                                        Razlika_koordH_Z_zatv = 15.8125
                                    End If
                                    If Ent_red_sifon_vodaProfil = "100" Then
                                        Razlika_koordH_Z_zatv = 15.8125
                                    End If
                                    If Ent_red_sifon_vodaProfil = "125" Then
                                        Razlika_koordH_Z_zatv = 17.9688
                                    End If
                                    If Ent_red_sifon_vodaProfil = "160" Then
                                        Razlika_koordH_Z_zatv = 23.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "150" Then
                                        Razlika_koordH_Z_zatv = 23.0
                                    End If
                                    If Ent_red_sifon_vodaProfil = "200" Then
                                        Razlika_koordH_Z_zatv = 28.75
                                    End If
                                    If Ent_red_sifon_vodaProfil = "250" Then
                                        Razlika_koordH_Z_zatv = 35.9375
                                    End If

                                    ' Runs once. Ref_Tocka_odstojanja starts at the upper end.
                                    For Plocnost_zatv = 0 To 0 Step 1
                                        ' Plocnost_zatv is 0 on the only pass, so the chain of
                                        ' segments starts at the upper end.
                                        If Plocnost_zatv = 0 Then Ref_Tocka_odstojanja = ToockaGornja3d

                                        ' Segments 0, 1 and 2 are stacked outward from the upper
                                        ' end, each starting where the previous one ended. Segment
                                        ' 3 starts at the lower end, runs outward from it, and has
                                        ' the pipe's own diameter.
                                        For cijev_zatv = 0 To 3 Step 1
                                            ' These two have initialisers, so they restart at 0 on
                                            ' every pass.
                                            Dim Razlika_koordV_Y_tekuci_zatv As Double = 0.0
                                            ' Diameter of the circle swept on this pass.
                                            Dim Razlika_koordH_Z_tekuci_zatv As Double = 0.0
                                            ' Declared without an initialiser inside the loop
                                            ' body, so VB keeps its value from the previous pass.
                                            ' Segments 1 and 2 rely on that to start exactly where
                                            ' the previous segment ended.
                                            Dim ToockaDonja3d_tekuci As Point3d
                                            ' Midpoint of this pass's segment, which becomes the
                                            ' target of its centroid move.
                                            Dim Ref_Tocka_tekuci As Point3d

                                            ' Each pass takes one column of the tables: the V_X,
                                            ' V_Y and V_Z lengths for segments 0, 1 and 2.
                                            If cijev_zatv = 0 Then Razlika_koordV_Y_tekuci_zatv = Razlika_koordV_X_zatv
                                            If cijev_zatv = 1 Then Razlika_koordV_Y_tekuci_zatv = Razlika_koordV_Y_zatv
                                            If cijev_zatv = 2 Then Razlika_koordV_Y_tekuci_zatv = Razlika_koordV_Z_zatv
                                            ' Segment 3 spans the whole socket depth of segments
                                            ' 0, 1 and 2.
                                            If cijev_zatv = 3 Then Razlika_koordV_Y_tekuci_zatv = Razlika_koordV_Z_zatv + Razlika_koordV_Y_zatv + Razlika_koordV_X_zatv
                                            ' The diameters follow the same pattern, using the
                                            ' H_X, H_Y and H_Z columns for segments 0, 1 and 2.
                                            If cijev_zatv = 0 Then Razlika_koordH_Z_tekuci_zatv = Razlika_koordH_X_zatv
                                            If cijev_zatv = 1 Then Razlika_koordH_Z_tekuci_zatv = Razlika_koordH_Y_zatv
                                            If cijev_zatv = 2 Then Razlika_koordH_Z_tekuci_zatv = Razlika_koordH_Z_zatv
                                            ' Segment 3 has the pipe's diameter: 2 × 5.5 = 11 for
                                            ' "110".
                                            If cijev_zatv = 3 Then Razlika_koordH_Z_tekuci_zatv = Poluprecnik_Ent_red_sifon_vodaProfil * 2

                                            ' Scale factor from the full end vector down to this
                                            ' segment's length. A 500-long pipe and a 1.375
                                            ' segment give 500 / 1.375 ≈ 363.6, so the step vector
                                            ' below is 1.375 long. A segment length of 0 (a
                                            ' profile not in the tables) makes this infinite and
                                            ' the step vector zero, so the path line has no
                                            ' length.
                                            Dim dY_duzina_cijev_zatv As Double = Duljina_vektora / Razlika_koordV_Y_tekuci_zatv
                                            ' With the upper end at (0,0,0), the lower end at
                                            ' (300,400,0) and segment 0 of "110", the vector
                                            ' (-300,-400,0) is multiplied by 1 / 363.64. This
                                            ' gives (-0.825,-1.1,0), which is 1.375 long.
                                            Dim Smjer_pruzanja_3d_jedin As New Point3d(Smjer_pruzanja_3d.X * (1 / dY_duzina_cijev_zatv), Smjer_pruzanja_3d.Y * (1 / dY_duzina_cijev_zatv), Smjer_pruzanja_3d.Z * (1 / dY_duzina_cijev_zatv))

                                            ' Segment 0 starts where the chain starts, at the
                                            ' upper end.
                                            If cijev_zatv = 0 Then
                                                Ref_Tocka_odstojanja = Ref_Tocka_odstojanja
                                                ' Segment 0 starts at the upper end and runs
                                                ' outward, away from the lower end.
                                                ToockaDonja3d_tekuci = New Point3d((Ref_Tocka_odstojanja.X + Smjer_pruzanja_3d_jedin.X * pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Y + Smjer_pruzanja_3d_jedin.Y * pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Z + Smjer_pruzanja_3d_jedin.Z * pomak_zaglavlja_cijevi))
                                                ' Midpoint of the segment. The segment solid's
                                                ' centroid is moved onto it after the sweep.
                                                Ref_Tocka_tekuci = New Point3d((Ref_Tocka_odstojanja.X + ToockaDonja3d_tekuci.X) / 2, (Ref_Tocka_odstojanja.Y + ToockaDonja3d_tekuci.Y) / 2, (Ref_Tocka_odstojanja.Z + ToockaDonja3d_tekuci.Z) / 2)
                                            End If

                                            ' With the numbers above, segment 1 of "110" steps
                                            ' (-2.475,-3.3,0) from (-0.825,-1.1,0) and ends at
                                            ' (-3.3,-4.4,0).
                                            If cijev_zatv = 1 Then
                                                ' Starts at the end of segment 0, value kept from
                                                ' the previous pass.
                                                Ref_Tocka_odstojanja = ToockaDonja3d_tekuci
                                                ' With pomak_zaglavlja_cijevi at 1.0, the step stays
                                                ' exactly the table length.
                                                ToockaDonja3d_tekuci = New Point3d((Ref_Tocka_odstojanja.X + Smjer_pruzanja_3d_jedin.X * pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Y + Smjer_pruzanja_3d_jedin.Y * pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Z + Smjer_pruzanja_3d_jedin.Z * pomak_zaglavlja_cijevi))
                                                Ref_Tocka_tekuci = New Point3d((Ref_Tocka_odstojanja.X + ToockaDonja3d_tekuci.X) / 2, (Ref_Tocka_odstojanja.Y + ToockaDonja3d_tekuci.Y) / 2, (Ref_Tocka_odstojanja.Z + ToockaDonja3d_tekuci.Z) / 2)
                                            End If

                                            ' For "110", segment 2 steps (-0.495,-0.66,0) and ends
                                            ' at (-3.795,-5.06,0), which is 6.325 from the upper
                                            ' end.
                                            If cijev_zatv = 2 Then
                                                ' Starts at the end of segment 1.
                                                Ref_Tocka_odstojanja = ToockaDonja3d_tekuci
                                                ToockaDonja3d_tekuci = New Point3d((Ref_Tocka_odstojanja.X + Smjer_pruzanja_3d_jedin.X * pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Y + Smjer_pruzanja_3d_jedin.Y * pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Z + Smjer_pruzanja_3d_jedin.Z * pomak_zaglavlja_cijevi))
                                                Ref_Tocka_tekuci = New Point3d((Ref_Tocka_odstojanja.X + ToockaDonja3d_tekuci.X) / 2, (Ref_Tocka_odstojanja.Y + ToockaDonja3d_tekuci.Y) / 2, (Ref_Tocka_odstojanja.Z + ToockaDonja3d_tekuci.Z) / 2)
                                            End If

                                            If cijev_zatv = 3 Then
                                                ' Segment 3 does not continue the chain: it restarts
                                                ' from the lower end.
                                                Ref_Tocka_odstojanja = ToockaDonja3d
                                                ' Negated step: from the lower end outward, away
                                                ' from the upper end.
                                                ToockaDonja3d_tekuci = New Point3d((Ref_Tocka_odstojanja.X + Smjer_pruzanja_3d_jedin.X * -pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Y + Smjer_pruzanja_3d_jedin.Y * -pomak_zaglavlja_cijevi), (Ref_Tocka_odstojanja.Z + Smjer_pruzanja_3d_jedin.Z * -pomak_zaglavlja_cijevi))
                                                ' For "110" and the example ends, segment 3 runs
                                                ' from (300,400,0) to (303.795,405.06,0), so its
                                                ' midpoint is (301.8975,402.53,0).
                                                Ref_Tocka_tekuci = New Point3d((Ref_Tocka_odstojanja.X + ToockaDonja3d_tekuci.X) / 2, (Ref_Tocka_odstojanja.Y + ToockaDonja3d_tekuci.Y) / 2, (Ref_Tocka_odstojanja.Z + ToockaDonja3d_tekuci.Z) / 2)
                                            End If

                                            ' Helper circle centred on the segment start, added
                                            ' through the outer transaction like the pipe's own
                                            ' circle. It is erased after this pass.
                                            Dim Krug_ISSCijevglava_tekuci As New Circle
                                            Krug_ISSCijevglava_tekuci.SetDatabaseDefaults(db)
                                            Krug_ISSCijevglava_tekuci.Center = Ref_Tocka_odstojanja
                                            ' For segment 3 this gives back the pipe's own radius.
                                            Krug_ISSCijevglava_tekuci.Radius = Razlika_koordH_Z_tekuci_zatv / 2
                                            Krug_ISSCijevglava_tekuci.Visible = True
                                            btr.AppendEntity(Krug_ISSCijevglava_tekuci)
                                            ' Added through the outer transaction, so a rollback
                                            ' of the segment's nested transaction leaves it in
                                            ' place until the erase after this pass.
                                            acTrans.AddNewlyCreatedDBObject(Krug_ISSCijevglava_tekuci, True)

                                            ' Path of this segment, from its start point outward.
                                            Dim linija_ISSCijev_koma_tekuci As New Line(Ref_Tocka_odstojanja, ToockaDonja3d_tekuci)
                                            linija_ISSCijev_koma_tekuci.SetDatabaseDefaults(db)
                                            btr.AppendEntity(linija_ISSCijev_koma_tekuci)
                                            acTrans.AddNewlyCreatedDBObject(linija_ISSCijev_koma_tekuci, True)

                                            ' The id variables are reused so the nested
                                            ' transaction opens this pass's helper circle and
                                            ' line.
                                            id_krug = Krug_ISSCijevglava_tekuci.ObjectId
                                            ' The next transaction opens the helpers through these
                                            ' two ids.
                                            id_konture_krug = linija_ISSCijev_koma_tekuci.ObjectId

                                            ' Nested inside the sweep transaction. A failure here
                                            ' rolls back only this segment, including its union,
                                            ' and the pipe solid carries on without it.
                                            Dim acTrans_cijev_sweep_tekuci As Transaction = db_model.TransactionManager.StartTransaction
                                            ' Ends at End Using on every path, so the next pass
                                            ' starts with no segment transaction open.
                                            Using acTrans_cijev_sweep_tekuci

                                                Try
                                                    ' If either helper opens as another type, its next
                                                    ' use throws, the Catch below reports it, and this
                                                    ' segment is skipped.
                                                    krug_face = TryCast(acTrans_cijev_sweep_tekuci.GetObject(id_krug, OpenMode.ForRead), Entity)
                                                    konture = TryCast(acTrans_cijev_sweep_tekuci.GetObject(id_konture_krug, OpenMode.ForRead), Curve)
                                                    Dim sob_tekuci As New SweepOptionsBuilder()
                                                    sob_tekuci.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                                                    ' The segment's start, which is also the helper
                                                    ' circle's centre.
                                                    sob_tekuci.BasePoint = konture.StartPoint
                                                    sob_tekuci.Bank = True
                                                    Dim solid_sibanje_tekuci As New Solid3d()
                                                    ' Same options as for the pipe, applied to this
                                                    ' segment's circle and path.
                                                    solid_sibanje_tekuci.CreateSweptSolid(krug_face, konture, sob_tekuci.ToSweepOptions())

                                                    Dim vektor_X_tekuci As New Vector3d(1.0, 0.0, 0.0)
                                                    Dim vektor_Y_tekuci As New Vector3d(0.0, 1.0, 0.0)
                                                    Dim vektor_Z_tekuci As New Vector3d(0.0, 0.0, 1.0)

                                                    ' mp_2 is reused and now holds the segment's
                                                    ' properties.
                                                    mp_2 = solid_sibanje_tekuci.MassProperties
                                                    ' Again a pure translation, moving the segment's
                                                    ' centroid onto its midpoint Ref_Tocka_tekuci.
                                                    Dim moveMatrix3d_tekuci As Matrix3d = Matrix3d.AlignCoordinateSystem(mp_2.Centroid, vektor_Y_tekuci, vektor_X_tekuci, vektor_Z_tekuci,
                                                                          Ref_Tocka_tekuci, vektor_Y_tekuci, vektor_X_tekuci, vektor_Z_tekuci)
                                                    solid_sibanje_tekuci.TransformBy(moveMatrix3d_tekuci)

                                                    ' Reopened through the innermost transaction, so
                                                    ' adding the segment and the union both belong to
                                                    ' it.
                                                    acBlkTbl = acTrans_cijev_sweep_tekuci.GetObject(db_model.BlockTableId, OpenMode.ForRead)
                                                    acBlkTblRec = acTrans_cijev_sweep_tekuci.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                                    acBlkTblRec.AppendEntity(solid_sibanje_tekuci)
                                                    acTrans_cijev_sweep_tekuci.AddNewlyCreatedDBObject(solid_sibanje_tekuci, True)
                                                    ' Merges the segment into solid_sibanje, so each
                                                    ' pipe ends up as a single solid with its sockets.
                                                    ' The segment was first added to model space in this
                                                    ' transaction.
                                                    solid_sibanje.BooleanOperation(BooleanOperationType.BoolUnite, solid_sibanje_tekuci)
                                                    ' Once merged, the segment solid is not needed.
                                                    ' Erasing it leaves only the united pipe in model
                                                    ' space.
                                                    solid_sibanje_tekuci.Erase()

                                                    ' Commits into the sweep transaction, so the segment
                                                    ' still depends on the pipe's commit and on the
                                                    ' outer one.
                                                    acTrans_cijev_sweep_tekuci.Commit()
                                                Catch ex As Exception
                                                    ' After this message, the loop continues with the
                                                    ' next segment.
                                                    Ed.WriteMessage(vbLf & "A segment was not added to the pipe: " & ex.Message)
                                                End Try

                                            End Using

                                            ' Set on every pass. The pipe solid ends up on the 2D
                                            ' symbol's layer.
                                            solid_sibanje.Layer = simbol_2d.Layer
                                            ' The helpers are erased whether or not the segment
                                            ' was merged.
                                            Krug_ISSCijevglava_tekuci.Erase()
                                            ' Both helpers are erased through the outer
                                            ' transaction in the same pass they were made.
                                            linija_ISSCijev_koma_tekuci.Erase()

                                        Next

                                    Next

                                    ' Passes "ISSObjekt3D" and the carried fields for the pipe
                                    ' solid. NAZIVss and PROFILss, read from positions 14 and 15,
                                    ' are not passed; both of those slots get "IssObjekt".
                                    XDATA_upisi_u_objekt_konverzija(solid_sibanje.ObjectId, "ISSObjekt3D", Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha,
                                                       KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv,
                                                       BBGProfil, "IssObjekt", "IssObjekt")
                                    ' Reached only when every step above succeeded. The commit
                                    ' still depends on acTrans committing at the end.
                                    acTrans_cijev_sweep.Commit()
                                    ' Set only after the pipe's data was written and its
                                    ' transaction committed, so a failed pipe leaves the symbol in
                                    ' place.
                                    zamijenjen = True
                                Catch ex As Exception
                                    ' zamijenjen is still False, so the symbol stays and the run
                                    ' continues with the next insert.
                                    Ed.WriteMessage(vbLf & "The pipe could not be created: " & ex.Message)
                                End Try

                            End Using

                            ' Erased through the outer transaction whether or not the sweep
                            ' succeeded.
                            Krug_ISSCijevglava.Erase()
                            ' These helpers were added before the sweep transaction started, so
                            ' its rollback does not remove them, and they need this explicit
                            ' erase.
                            linija_ISSCijev_koma.Erase()

                        End If

                        ' These two types share one profile mapping and differ only in the block
                        ' file.
                        If ISSNaziv = "ISSOe45_" Or ISSNaziv = "ISSOe451_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Keeps all but the first three characters, so a six-character profile
                            ' ending in "110" gives "110".
                            Dim Profil_luk As String = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3)

                            ' Maps the profile to a size the block library holds: 56→50, 70 and
                            ' 80→75, 100→110, 150→160. Listed sizes stay as they are, and any
                            ' other value passes unchanged into the file name. The Ifs run in
                            ' sequence, so a mapped value is tested again by the lines after it;
                            ' this gives a single step only while no target size maps onward.
                            If Profil_luk = "32" Then Profil_luk = "32"
                            If Profil_luk = "50" Then Profil_luk = "50"
                            ' A "56" profile becomes "50", and the following tests keep "50".
                            If Profil_luk = "56" Then Profil_luk = "50"
                            If Profil_luk = "70" Then Profil_luk = "75"
                            If Profil_luk = "75" Then Profil_luk = "75"
                            If Profil_luk = "80" Then Profil_luk = "75"
                            ' "100" becomes "110", the following test keeps it, and the file name
                            ' ends in _110.
                            If Profil_luk = "100" Then Profil_luk = "110"
                            If Profil_luk = "110" Then Profil_luk = "110"
                            If Profil_luk = "125" Then Profil_luk = "125"
                            If Profil_luk = "150" Then Profil_luk = "160"
                            If Profil_luk = "160" Then Profil_luk = "160"
                            If Profil_luk = "200" Then Profil_luk = "200"
                            If Profil_luk = "250" Then Profil_luk = "250"

                            If ISSNaziv = "ISSOe45_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                ' Base name. The mapped size and ".dwg" are appended at the call.
                                Dim ime_bloka3d As String = "Luk_451"
                                ' For example, profile "110" gives
                                ' 3D_Blokovi\Blokovi\Horizontalni_objekti\Luk_451_110.dwg under
                                ' Putanja_Glavnog_Foldera.
                                Dim putanja_bloka_ISSOe45_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' Inserted at the flattened position, on the symbol's layer and
                                ' with its rotation, passing the same fields as the pipe. NAZIVss
                                ' and PROFILss are again replaced by "IssObjekt".
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOe45_ & "_" & Profil_luk & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If
                            ' The second type of the pair; only the base name differs.
                            If ISSNaziv = "ISSOe451_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                Dim ime_bloka3d As String = "Luk_452"
                                Dim putanja_bloka_ISSOe45_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' For "70" this asks for Luk_452_75.dwg, the same file as for "75"
                                ' and "80". The call's result, converted to Boolean, decides
                                ' whether the symbol is erased at the end of the pass.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOe45_ & "_" & Profil_luk & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If


                        End If

                        ' Two-size fitting: the profile after its first three characters holds two
                        ' sizes separated by '/'.
                        If ISSNaziv = "ISSOred_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Without a '/' the array has one element, so index 1 throws. That is
                            ' outside any Try and rolls back the whole run.
                            Dim Profili_reduk As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")

                            ' Held as a Double. The string comparisons and assignments below
                            ' convert implicitly, and concatenating into the file name prints
                            ' whole numbers without a decimal part, so 50 becomes "50". A
                            ' non-numeric part throws here.
                            Dim Profil_manji_reduk As Double = Profili_reduk(0)
                            ' The part after the first '/'. "50/110" gives 50 here and 110 in the
                            ' smaller-part variable above. A third part after another '/' is
                            ' ignored.
                            Dim Profil_veci_reduk As Double = Profili_reduk(1)

                            ' Same size mapping as for the single-size fittings, applied to each
                            ' size independently.
                            If Profil_veci_reduk = "32" Then Profil_veci_reduk = "32"
                            If Profil_veci_reduk = "50" Then Profil_veci_reduk = "50"
                            If Profil_veci_reduk = "56" Then Profil_veci_reduk = "50"
                            If Profil_veci_reduk = "70" Then Profil_veci_reduk = "75"
                            If Profil_veci_reduk = "75" Then Profil_veci_reduk = "75"
                            If Profil_veci_reduk = "80" Then Profil_veci_reduk = "75"
                            If Profil_veci_reduk = "100" Then Profil_veci_reduk = "110"
                            If Profil_veci_reduk = "110" Then Profil_veci_reduk = "110"
                            If Profil_veci_reduk = "125" Then Profil_veci_reduk = "125"
                            If Profil_veci_reduk = "150" Then Profil_veci_reduk = "160"
                            If Profil_veci_reduk = "160" Then Profil_veci_reduk = "160"
                            If Profil_veci_reduk = "200" Then Profil_veci_reduk = "200"
                            If Profil_veci_reduk = "250" Then Profil_veci_reduk = "250"

                            If Profil_manji_reduk = "32" Then Profil_manji_reduk = "32"
                            If Profil_manji_reduk = "50" Then Profil_manji_reduk = "50"
                            ' For "56/110" the first part becomes 50 and the second stays 110.
                            If Profil_manji_reduk = "56" Then Profil_manji_reduk = "50"
                            If Profil_manji_reduk = "70" Then Profil_manji_reduk = "75"
                            If Profil_manji_reduk = "75" Then Profil_manji_reduk = "75"
                            If Profil_manji_reduk = "80" Then Profil_manji_reduk = "75"
                            If Profil_manji_reduk = "100" Then Profil_manji_reduk = "110"
                            If Profil_manji_reduk = "110" Then Profil_manji_reduk = "110"
                            If Profil_manji_reduk = "125" Then Profil_manji_reduk = "125"
                            If Profil_manji_reduk = "150" Then Profil_manji_reduk = "160"
                            If Profil_manji_reduk = "160" Then Profil_manji_reduk = "160"
                            If Profil_manji_reduk = "200" Then Profil_manji_reduk = "200"
                            If Profil_manji_reduk = "250" Then Profil_manji_reduk = "250"

                            Dim gl As String = "Horizontalni_objekti"
                            Dim ime_bloka3d As String = "Redukcija"
                            ' Built from the main folder, the horizontal subfolder and the
                            ' Redukcija base name, without a size yet.
                            Dim putanja_bloka_ISSOred_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' The first size comes before the second in the file name, e.g.
                            ' "50/110" gives Redukcija_50_110.dwg.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOred_ & "_" & Profil_manji_reduk & "_" & Profil_veci_reduk & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Same scheme as the ISSOe45_ pair, with the Luk_901 and Luk_902 blocks.
                        If ISSNaziv = "ISSOe90_" Or ISSNaziv = "ISSOe901_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Same extraction as for the ISSOe45_ pair.
                            Dim Profil_luk902 As String = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3)

                            If Profil_luk902 = "32" Then Profil_luk902 = "32"
                            If Profil_luk902 = "50" Then Profil_luk902 = "50"
                            If Profil_luk902 = "56" Then Profil_luk902 = "50"
                            ' "70" becomes "75", and so does "80" two tests further on.
                            If Profil_luk902 = "70" Then Profil_luk902 = "75"
                            If Profil_luk902 = "75" Then Profil_luk902 = "75"
                            If Profil_luk902 = "80" Then Profil_luk902 = "75"
                            If Profil_luk902 = "100" Then Profil_luk902 = "110"
                            If Profil_luk902 = "110" Then Profil_luk902 = "110"
                            If Profil_luk902 = "125" Then Profil_luk902 = "125"
                            If Profil_luk902 = "150" Then Profil_luk902 = "160"
                            If Profil_luk902 = "160" Then Profil_luk902 = "160"
                            If Profil_luk902 = "200" Then Profil_luk902 = "200"
                            If Profil_luk902 = "250" Then Profil_luk902 = "250"
                            If ISSNaziv = "ISSOe90_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                ' Used for ISSOe90_. ISSOe901_ uses Luk_902 instead.
                                Dim ime_bloka3d As String = "Luk_901"
                                Dim putanja_bloka_ISSOe90_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' For "100" this asks for Luk_901_110.dwg.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOe90_ & "_" & Profil_luk902 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If
                            If ISSNaziv = "ISSOe901_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                Dim ime_bloka3d As String = "Luk_902"
                                Dim putanja_bloka_ISSOe901_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' Same call as above, with the Luk_902 base name.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOe901_ & "_" & Profil_luk902 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If

                        End If

                        ' Two-size types. A block file has to exist for the exact pair of mapped
                        ' sizes.
                        If ISSNaziv = "ISSOb45_" Or ISSNaziv = "ISSOb451_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' For a profile whose part after the first three characters is
                            ' "75/110", this gives the array {"75", "110"}.
                            Dim Profili_racva As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")


                            ' "75" becomes 75.0, which prints as "75" in the file name below.
                            Dim Profil_manji_racva As Double = Profili_racva(0)
                            Dim Profil_veci_racva As Double = Profili_racva(1)

                            If Profil_veci_racva = "32" Then Profil_veci_racva = "32"
                            If Profil_veci_racva = "50" Then Profil_veci_racva = "50"
                            If Profil_veci_racva = "56" Then Profil_veci_racva = "50"
                            If Profil_veci_racva = "70" Then Profil_veci_racva = "75"
                            If Profil_veci_racva = "75" Then Profil_veci_racva = "75"
                            If Profil_veci_racva = "80" Then Profil_veci_racva = "75"
                            If Profil_veci_racva = "100" Then Profil_veci_racva = "110"
                            If Profil_veci_racva = "110" Then Profil_veci_racva = "110"
                            If Profil_veci_racva = "125" Then Profil_veci_racva = "125"
                            If Profil_veci_racva = "150" Then Profil_veci_racva = "160"
                            If Profil_veci_racva = "160" Then Profil_veci_racva = "160"
                            If Profil_veci_racva = "200" Then Profil_veci_racva = "200"
                            If Profil_veci_racva = "250" Then Profil_veci_racva = "250"

                            If Profil_manji_racva = "32" Then Profil_manji_racva = "32"
                            If Profil_manji_racva = "50" Then Profil_manji_racva = "50"
                            If Profil_manji_racva = "56" Then Profil_manji_racva = "50"
                            If Profil_manji_racva = "70" Then Profil_manji_racva = "75"
                            If Profil_manji_racva = "75" Then Profil_manji_racva = "75"
                            If Profil_manji_racva = "80" Then Profil_manji_racva = "75"
                            If Profil_manji_racva = "100" Then Profil_manji_racva = "110"
                            If Profil_manji_racva = "110" Then Profil_manji_racva = "110"
                            If Profil_manji_racva = "125" Then Profil_manji_racva = "125"
                            If Profil_manji_racva = "150" Then Profil_manji_racva = "160"
                            If Profil_manji_racva = "160" Then Profil_manji_racva = "160"
                            If Profil_manji_racva = "200" Then Profil_manji_racva = "200"
                            If Profil_manji_racva = "250" Then Profil_manji_racva = "250"
                            If ISSNaziv = "ISSOb45_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                Dim ime_bloka3d As String = "Racva_451"
                                Dim putanja_bloka_ISSOb45_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' For "56/100" the two sizes map to 50 and 110, and the file is
                                ' Racva_451_50_110.dwg.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOb45_ & "_" & Profil_manji_racva & "_" & Profil_veci_racva & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If
                            If ISSNaziv = "ISSOb451_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                Dim ime_bloka3d As String = "Racva_452"
                                Dim putanja_bloka_ISSOb451_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' Racva_452 with the same size pair.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOb451_ & "_" & Profil_manji_racva & "_" & Profil_veci_racva & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If

                        End If

                        ' Two-size pair using the Racva_901 and Racva_902 blocks.
                        If ISSNaziv = "ISSOb90_" Or ISSNaziv = "ISSOb901_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Split the same way as in the ISSOb45_ pair.
                            Dim Profili_racva901902 As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")


                            Dim Profil_manji_racva901902 As Double = Profili_racva901902(0)
                            Dim Profil_veci_racva901902 As Double = Profili_racva901902(1)

                            If Profil_veci_racva901902 = "32" Then Profil_veci_racva901902 = "32"
                            If Profil_veci_racva901902 = "50" Then Profil_veci_racva901902 = "50"
                            If Profil_veci_racva901902 = "56" Then Profil_veci_racva901902 = "50"
                            If Profil_veci_racva901902 = "70" Then Profil_veci_racva901902 = "75"
                            If Profil_veci_racva901902 = "75" Then Profil_veci_racva901902 = "75"
                            If Profil_veci_racva901902 = "80" Then Profil_veci_racva901902 = "75"
                            If Profil_veci_racva901902 = "100" Then Profil_veci_racva901902 = "110"
                            If Profil_veci_racva901902 = "110" Then Profil_veci_racva901902 = "110"
                            If Profil_veci_racva901902 = "125" Then Profil_veci_racva901902 = "125"
                            If Profil_veci_racva901902 = "150" Then Profil_veci_racva901902 = "160"
                            If Profil_veci_racva901902 = "160" Then Profil_veci_racva901902 = "160"
                            If Profil_veci_racva901902 = "200" Then Profil_veci_racva901902 = "200"
                            If Profil_veci_racva901902 = "250" Then Profil_veci_racva901902 = "250"

                            If Profil_manji_racva901902 = "32" Then Profil_manji_racva901902 = "32"
                            If Profil_manji_racva901902 = "50" Then Profil_manji_racva901902 = "50"
                            If Profil_manji_racva901902 = "56" Then Profil_manji_racva901902 = "50"
                            If Profil_manji_racva901902 = "70" Then Profil_manji_racva901902 = "75"
                            If Profil_manji_racva901902 = "75" Then Profil_manji_racva901902 = "75"
                            If Profil_manji_racva901902 = "80" Then Profil_manji_racva901902 = "75"
                            If Profil_manji_racva901902 = "100" Then Profil_manji_racva901902 = "110"
                            If Profil_manji_racva901902 = "110" Then Profil_manji_racva901902 = "110"
                            If Profil_manji_racva901902 = "125" Then Profil_manji_racva901902 = "125"
                            If Profil_manji_racva901902 = "150" Then Profil_manji_racva901902 = "160"
                            If Profil_manji_racva901902 = "160" Then Profil_manji_racva901902 = "160"
                            If Profil_manji_racva901902 = "200" Then Profil_manji_racva901902 = "200"
                            If Profil_manji_racva901902 = "250" Then Profil_manji_racva901902 = "250"
                            If ISSNaziv = "ISSOb90_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                Dim ime_bloka3d As String = "Racva_901"
                                Dim putanja_bloka_ISSOb90_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' For "80/160" this asks for Racva_901_75_160.dwg.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOb90_ & "_" & Profil_manji_racva901902 & "_" & Profil_veci_racva901902 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If
                            If ISSNaziv = "ISSOb901_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                Dim ime_bloka3d As String = "Racva_902"
                                Dim putanja_bloka_ISSOb901_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' Racva_902 with the same size pair.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOb901_ & "_" & Profil_manji_racva901902 & "_" & Profil_veci_racva901902 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If

                        End If

                        ' Single type with two sizes, using the DRacva_90 block.
                        If ISSNaziv = "ISSOdb90_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Two sizes split at '/', as for the other two-size types.
                            Dim Profili_dvostruke_racve As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")

                            Dim Profil_manji_dvostruke_racve As Double = Profili_dvostruke_racve(0)
                            Dim Profil_veci_dvostruke_racve As Double = Profili_dvostruke_racve(1)

                            If Profil_veci_dvostruke_racve = "32" Then Profil_veci_dvostruke_racve = "32"
                            If Profil_veci_dvostruke_racve = "50" Then Profil_veci_dvostruke_racve = "50"
                            If Profil_veci_dvostruke_racve = "56" Then Profil_veci_dvostruke_racve = "50"
                            If Profil_veci_dvostruke_racve = "70" Then Profil_veci_dvostruke_racve = "75"
                            If Profil_veci_dvostruke_racve = "75" Then Profil_veci_dvostruke_racve = "75"
                            If Profil_veci_dvostruke_racve = "80" Then Profil_veci_dvostruke_racve = "75"
                            If Profil_veci_dvostruke_racve = "100" Then Profil_veci_dvostruke_racve = "110"
                            If Profil_veci_dvostruke_racve = "110" Then Profil_veci_dvostruke_racve = "110"
                            If Profil_veci_dvostruke_racve = "125" Then Profil_veci_dvostruke_racve = "125"
                            If Profil_veci_dvostruke_racve = "150" Then Profil_veci_dvostruke_racve = "160"
                            If Profil_veci_dvostruke_racve = "160" Then Profil_veci_dvostruke_racve = "160"
                            If Profil_veci_dvostruke_racve = "200" Then Profil_veci_dvostruke_racve = "200"
                            If Profil_veci_dvostruke_racve = "250" Then Profil_veci_dvostruke_racve = "250"

                            If Profil_manji_dvostruke_racve = "32" Then Profil_manji_dvostruke_racve = "32"
                            If Profil_manji_dvostruke_racve = "50" Then Profil_manji_dvostruke_racve = "50"
                            If Profil_manji_dvostruke_racve = "56" Then Profil_manji_dvostruke_racve = "50"
                            If Profil_manji_dvostruke_racve = "70" Then Profil_manji_dvostruke_racve = "75"
                            If Profil_manji_dvostruke_racve = "75" Then Profil_manji_dvostruke_racve = "75"
                            If Profil_manji_dvostruke_racve = "80" Then Profil_manji_dvostruke_racve = "75"
                            If Profil_manji_dvostruke_racve = "100" Then Profil_manji_dvostruke_racve = "110"
                            If Profil_manji_dvostruke_racve = "110" Then Profil_manji_dvostruke_racve = "110"
                            If Profil_manji_dvostruke_racve = "125" Then Profil_manji_dvostruke_racve = "125"
                            If Profil_manji_dvostruke_racve = "150" Then Profil_manji_dvostruke_racve = "160"
                            If Profil_manji_dvostruke_racve = "160" Then Profil_manji_dvostruke_racve = "160"
                            If Profil_manji_dvostruke_racve = "200" Then Profil_manji_dvostruke_racve = "200"
                            If Profil_manji_dvostruke_racve = "250" Then Profil_manji_dvostruke_racve = "250"

                            Dim gl As String = "Horizontalni_objekti"
                            Dim ime_bloka3d As String = "DRacva_90"
                            Dim putanja_bloka_ISSOdb90_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' For "110/110" this is DRacva_90_110_110.dwg. The parts keep the
                            ' order in which they were written, first part first.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOdb90_ & "_" & Profil_manji_dvostruke_racve & "_" & Profil_veci_dvostruke_racve & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If
                        ' Single type with two sizes, using the DRacva_45 block.
                        If ISSNaziv = "ISSOdb45_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Split at '/', as in the ISSOdb90_ branch.
                            Dim Profili_db85 As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")

                            Dim Profil_manji_db85 As Double = Profili_db85(0)
                            Dim Profil_veci_db85 As Double = Profili_db85(1)

                            If Profil_veci_db85 = "32" Then Profil_veci_db85 = "32"
                            If Profil_veci_db85 = "50" Then Profil_veci_db85 = "50"
                            If Profil_veci_db85 = "56" Then Profil_veci_db85 = "50"
                            If Profil_veci_db85 = "70" Then Profil_veci_db85 = "75"
                            If Profil_veci_db85 = "75" Then Profil_veci_db85 = "75"
                            If Profil_veci_db85 = "80" Then Profil_veci_db85 = "75"
                            If Profil_veci_db85 = "100" Then Profil_veci_db85 = "110"
                            If Profil_veci_db85 = "110" Then Profil_veci_db85 = "110"
                            If Profil_veci_db85 = "125" Then Profil_veci_db85 = "125"
                            If Profil_veci_db85 = "150" Then Profil_veci_db85 = "160"
                            If Profil_veci_db85 = "160" Then Profil_veci_db85 = "160"
                            If Profil_veci_db85 = "200" Then Profil_veci_db85 = "200"
                            If Profil_veci_db85 = "250" Then Profil_veci_db85 = "250"

                            If Profil_manji_db85 = "32" Then Profil_manji_db85 = "32"
                            If Profil_manji_db85 = "50" Then Profil_manji_db85 = "50"
                            If Profil_manji_db85 = "56" Then Profil_manji_db85 = "50"
                            If Profil_manji_db85 = "70" Then Profil_manji_db85 = "75"
                            If Profil_manji_db85 = "75" Then Profil_manji_db85 = "75"
                            If Profil_manji_db85 = "80" Then Profil_manji_db85 = "75"
                            If Profil_manji_db85 = "100" Then Profil_manji_db85 = "110"
                            If Profil_manji_db85 = "110" Then Profil_manji_db85 = "110"
                            If Profil_manji_db85 = "125" Then Profil_manji_db85 = "125"
                            If Profil_manji_db85 = "150" Then Profil_manji_db85 = "160"
                            If Profil_manji_db85 = "160" Then Profil_manji_db85 = "160"
                            If Profil_manji_db85 = "200" Then Profil_manji_db85 = "200"
                            If Profil_manji_db85 = "250" Then Profil_manji_db85 = "250"

                            Dim gl As String = "Horizontalni_objekti"
                            Dim ime_bloka3d As String = "DRacva_45"
                            Dim putanja_bloka_ISSOdb45_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' DRacva_45 with both mapped sizes, first part first.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOdb45_ & "_" & Profil_manji_db85 & "_" & Profil_veci_db85 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' No size in the file name, so one block serves every profile of this
                        ' type.
                        If ISSNaziv = "ISSOsif_" Then
                            Dim gl As String = "Horizontalni_objekti"
                            Dim ime_bloka3d As String = "Sifon_1"
                            Dim putanja_bloka_ISSOsif_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' The same Sifon_1.dwg is inserted for any profile, and ISSProfil is
                            ' still passed on with the other fields.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOsif_ & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Fixed block, chosen by type only.
                        If ISSNaziv = "ISSOsif1_" Then
                            Dim gl As String = "Horizontalni_objekti"
                            Dim ime_bloka3d As String = "Sifon_2"
                            Dim putanja_bloka_ISSOsif1_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' Sifon_2.dwg for every insert of this type, with the symbol's
                            ' position, layer and rotation.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOsif1_ & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Fixed blocks, chosen by type only.
                        If ISSNaziv = "ISSOsif2_" Or ISSNaziv = "ISSOsif3_" Then
                            Dim rotat As Double = simbol_2d.Rotation

                            Dim rotat90_itotalis As Double = rotat + kut90
                            If ISSNaziv = "ISSOsif2_" Then
                                Dim gl As String = "Horizontalni_objekti"

                                Dim ime_bloka3d As String = "Sifon_4"
                                Dim putanja_bloka_ISSOsif2_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' Sifon_4 for ISSOsif2_, inserted with the symbol's own rotation.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOsif2_ & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If
                            If ISSNaziv = "ISSOsif3_" Then
                                Dim gl As String = "Horizontalni_objekti"
                                Dim ime_bloka3d As String = "Sifon_3"
                                Dim putanja_bloka_ISSOsif3_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                                ' Sifon_3 for ISSOsif3_.
                                zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOsif3_ & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                            End If
                        End If

                        ' Fixed block, chosen by type only.
                        If ISSNaziv = "ISSOsif4_" Then
                            Dim gl As String = "Horizontalni_objekti"
                            Dim ime_bloka3d As String = "Sifon_5"
                            ' The variable reuses a name from the ISSOsif_ branch. Each If block
                            ' has its own scope, so the two never meet.
                            Dim putanja_bloka_ISSOsif_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' Sifon_5.dwg, with no size in the name.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOsif_ & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Block taken from the Vertikalni_objekti folder, by mapped size.
                        If ISSNaziv = "ISSOdiz_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Single size, taken the same way as for the bend types.
                            Dim Profil_objekt As String = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3)

                            If Profil_objekt = "32" Then Profil_objekt = "32"
                            If Profil_objekt = "50" Then Profil_objekt = "50"
                            If Profil_objekt = "56" Then Profil_objekt = "50"
                            If Profil_objekt = "70" Then Profil_objekt = "75"
                            If Profil_objekt = "75" Then Profil_objekt = "75"
                            If Profil_objekt = "80" Then Profil_objekt = "75"
                            If Profil_objekt = "100" Then Profil_objekt = "110"
                            If Profil_objekt = "110" Then Profil_objekt = "110"
                            If Profil_objekt = "125" Then Profil_objekt = "125"
                            If Profil_objekt = "150" Then Profil_objekt = "160"
                            If Profil_objekt = "160" Then Profil_objekt = "160"
                            If Profil_objekt = "200" Then Profil_objekt = "200"
                            If Profil_objekt = "250" Then Profil_objekt = "250"

                            ' Unlike the branches above, the block comes from Vertikalni_objekti.
                            Dim gl As String = "Vertikalni_objekti"
                            Dim ime_bloka3d As String = "V1_Luk_902"
                            Dim putanja_bloka_ISSOdiz_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' For "150" this is V1_Luk_902_160.dwg.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOdiz_ & "_" & Profil_objekt & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Horizontal folder, single mapped size.
                        If ISSNaziv = "ISSOrev_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Single size after the first three characters.
                            Dim Profil_revizija As String = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3)

                            If Profil_revizija = "32" Then Profil_revizija = "32"
                            If Profil_revizija = "50" Then Profil_revizija = "50"
                            If Profil_revizija = "56" Then Profil_revizija = "50"
                            If Profil_revizija = "70" Then Profil_revizija = "75"
                            If Profil_revizija = "75" Then Profil_revizija = "75"
                            If Profil_revizija = "80" Then Profil_revizija = "75"
                            If Profil_revizija = "100" Then Profil_revizija = "110"
                            If Profil_revizija = "110" Then Profil_revizija = "110"
                            If Profil_revizija = "125" Then Profil_revizija = "125"
                            If Profil_revizija = "150" Then Profil_revizija = "160"
                            If Profil_revizija = "160" Then Profil_revizija = "160"
                            If Profil_revizija = "200" Then Profil_revizija = "200"
                            If Profil_revizija = "250" Then Profil_revizija = "250"

                            Dim gl As String = "Horizontalni_objekti"
                            Dim ime_bloka3d As String = "Revizija"
                            Dim putanja_bloka_ISSOrev_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' For "80" this asks for Revizija_75.dwg.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOrev_ & "_" & Profil_revizija & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Vertical folder, single mapped size.
                        If ISSNaziv = "ISSOrc1_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Same name as in the ISSOrev_ branch, but in its own scope.
                            Dim Profil_revizija As String = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3)

                            If Profil_revizija = "32" Then Profil_revizija = "32"
                            If Profil_revizija = "50" Then Profil_revizija = "50"
                            If Profil_revizija = "56" Then Profil_revizija = "50"
                            If Profil_revizija = "70" Then Profil_revizija = "75"
                            If Profil_revizija = "75" Then Profil_revizija = "75"
                            If Profil_revizija = "80" Then Profil_revizija = "75"
                            If Profil_revizija = "100" Then Profil_revizija = "110"
                            If Profil_revizija = "110" Then Profil_revizija = "110"
                            If Profil_revizija = "125" Then Profil_revizija = "125"
                            If Profil_revizija = "150" Then Profil_revizija = "160"
                            If Profil_revizija = "160" Then Profil_revizija = "160"
                            If Profil_revizija = "200" Then Profil_revizija = "200"
                            If Profil_revizija = "250" Then Profil_revizija = "250"

                            Dim gl As String = "Vertikalni_objekti"
                            Dim ime_bloka3d As String = "V1_Luk_901"
                            Dim putanja_bloka_ISSOrc1_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' Vertikalni_objekti\V1_Luk_901_ plus the mapped size, for example
                            ' V1_Luk_901_50.dwg for "56".
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOrc1_ & "_" & Profil_revizija & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")

                        End If

                        ' Two sizes, vertical folder.
                        If ISSNaziv = "ISSOrt_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Two sizes split at '/', as for the horizontal two-size types.
                            Dim Profili_dvostruke_racve_2 As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")

                            Dim Profil_manji_dvostruke_racve_2 As Double = Profili_dvostruke_racve_2(0)
                            Dim Profil_veci_dvostruke_racve_2 As Double = Profili_dvostruke_racve_2(1)

                            If Profil_veci_dvostruke_racve_2 = "32" Then Profil_veci_dvostruke_racve_2 = "32"
                            If Profil_veci_dvostruke_racve_2 = "50" Then Profil_veci_dvostruke_racve_2 = "50"
                            If Profil_veci_dvostruke_racve_2 = "56" Then Profil_veci_dvostruke_racve_2 = "50"
                            If Profil_veci_dvostruke_racve_2 = "70" Then Profil_veci_dvostruke_racve_2 = "75"
                            If Profil_veci_dvostruke_racve_2 = "75" Then Profil_veci_dvostruke_racve_2 = "75"
                            If Profil_veci_dvostruke_racve_2 = "80" Then Profil_veci_dvostruke_racve_2 = "75"
                            If Profil_veci_dvostruke_racve_2 = "100" Then Profil_veci_dvostruke_racve_2 = "110"
                            If Profil_veci_dvostruke_racve_2 = "110" Then Profil_veci_dvostruke_racve_2 = "110"
                            If Profil_veci_dvostruke_racve_2 = "125" Then Profil_veci_dvostruke_racve_2 = "125"
                            If Profil_veci_dvostruke_racve_2 = "150" Then Profil_veci_dvostruke_racve_2 = "160"
                            If Profil_veci_dvostruke_racve_2 = "160" Then Profil_veci_dvostruke_racve_2 = "160"
                            If Profil_veci_dvostruke_racve_2 = "200" Then Profil_veci_dvostruke_racve_2 = "200"
                            If Profil_veci_dvostruke_racve_2 = "250" Then Profil_veci_dvostruke_racve_2 = "250"

                            If Profil_manji_dvostruke_racve_2 = "32" Then Profil_manji_dvostruke_racve_2 = "32"
                            If Profil_manji_dvostruke_racve_2 = "50" Then Profil_manji_dvostruke_racve_2 = "50"
                            If Profil_manji_dvostruke_racve_2 = "56" Then Profil_manji_dvostruke_racve_2 = "50"
                            If Profil_manji_dvostruke_racve_2 = "70" Then Profil_manji_dvostruke_racve_2 = "75"
                            If Profil_manji_dvostruke_racve_2 = "75" Then Profil_manji_dvostruke_racve_2 = "75"
                            If Profil_manji_dvostruke_racve_2 = "80" Then Profil_manji_dvostruke_racve_2 = "75"
                            If Profil_manji_dvostruke_racve_2 = "100" Then Profil_manji_dvostruke_racve_2 = "110"
                            If Profil_manji_dvostruke_racve_2 = "110" Then Profil_manji_dvostruke_racve_2 = "110"
                            If Profil_manji_dvostruke_racve_2 = "125" Then Profil_manji_dvostruke_racve_2 = "125"
                            If Profil_manji_dvostruke_racve_2 = "150" Then Profil_manji_dvostruke_racve_2 = "160"
                            If Profil_manji_dvostruke_racve_2 = "160" Then Profil_manji_dvostruke_racve_2 = "160"
                            If Profil_manji_dvostruke_racve_2 = "200" Then Profil_manji_dvostruke_racve_2 = "200"
                            If Profil_manji_dvostruke_racve_2 = "250" Then Profil_manji_dvostruke_racve_2 = "250"

                            Dim gl As String = "Vertikalni_objekti"
                            Dim ime_bloka3d As String = "V1_Racva_901"
                            Dim putanja_bloka_ISSOrt_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' For "100/125" this asks for V1_Racva_901_110_125.dwg.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOrt_ & "_" & Profil_manji_dvostruke_racve_2 & "_" & Profil_veci_dvostruke_racve_2 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Two sizes, vertical folder, using the V1_R_Luk_451 block.
                        If ISSNaziv = "ISSOrg_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Same split and conversion as in the ISSOrt_ branch.
                            Dim Profili_dvostruke_racve_3 As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")

                            Dim Profil_manji_dvostruke_racve_3 As Double = Profili_dvostruke_racve_3(0)
                            Dim Profil_veci_dvostruke_racve_3 As Double = Profili_dvostruke_racve_3(1)

                            If Profil_veci_dvostruke_racve_3 = "32" Then Profil_veci_dvostruke_racve_3 = "32"
                            If Profil_veci_dvostruke_racve_3 = "50" Then Profil_veci_dvostruke_racve_3 = "50"
                            If Profil_veci_dvostruke_racve_3 = "56" Then Profil_veci_dvostruke_racve_3 = "50"
                            If Profil_veci_dvostruke_racve_3 = "70" Then Profil_veci_dvostruke_racve_3 = "75"
                            If Profil_veci_dvostruke_racve_3 = "75" Then Profil_veci_dvostruke_racve_3 = "75"
                            If Profil_veci_dvostruke_racve_3 = "80" Then Profil_veci_dvostruke_racve_3 = "75"
                            If Profil_veci_dvostruke_racve_3 = "100" Then Profil_veci_dvostruke_racve_3 = "110"
                            If Profil_veci_dvostruke_racve_3 = "110" Then Profil_veci_dvostruke_racve_3 = "110"
                            If Profil_veci_dvostruke_racve_3 = "125" Then Profil_veci_dvostruke_racve_3 = "125"
                            If Profil_veci_dvostruke_racve_3 = "150" Then Profil_veci_dvostruke_racve_3 = "160"
                            If Profil_veci_dvostruke_racve_3 = "160" Then Profil_veci_dvostruke_racve_3 = "160"
                            If Profil_veci_dvostruke_racve_3 = "200" Then Profil_veci_dvostruke_racve_3 = "200"
                            If Profil_veci_dvostruke_racve_3 = "250" Then Profil_veci_dvostruke_racve_3 = "250"

                            If Profil_manji_dvostruke_racve_3 = "32" Then Profil_manji_dvostruke_racve_3 = "32"
                            If Profil_manji_dvostruke_racve_3 = "50" Then Profil_manji_dvostruke_racve_3 = "50"
                            If Profil_manji_dvostruke_racve_3 = "56" Then Profil_manji_dvostruke_racve_3 = "50"
                            If Profil_manji_dvostruke_racve_3 = "70" Then Profil_manji_dvostruke_racve_3 = "75"
                            If Profil_manji_dvostruke_racve_3 = "75" Then Profil_manji_dvostruke_racve_3 = "75"
                            If Profil_manji_dvostruke_racve_3 = "80" Then Profil_manji_dvostruke_racve_3 = "75"
                            If Profil_manji_dvostruke_racve_3 = "100" Then Profil_manji_dvostruke_racve_3 = "110"
                            If Profil_manji_dvostruke_racve_3 = "110" Then Profil_manji_dvostruke_racve_3 = "110"
                            If Profil_manji_dvostruke_racve_3 = "125" Then Profil_manji_dvostruke_racve_3 = "125"
                            If Profil_manji_dvostruke_racve_3 = "150" Then Profil_manji_dvostruke_racve_3 = "160"
                            If Profil_manji_dvostruke_racve_3 = "160" Then Profil_manji_dvostruke_racve_3 = "160"
                            If Profil_manji_dvostruke_racve_3 = "200" Then Profil_manji_dvostruke_racve_3 = "200"
                            If Profil_manji_dvostruke_racve_3 = "250" Then Profil_manji_dvostruke_racve_3 = "250"

                            Dim gl As String = "Vertikalni_objekti"
                            Dim ime_bloka3d As String = "V1_R_Luk_451"
                            Dim putanja_bloka_ISSOrg_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' V1_R_Luk_451 with the size pair, for example V1_R_Luk_451_75_110.dwg
                            ' for "70/110".
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOrg_ & "_" & Profil_manji_dvostruke_racve_3 & "_" & Profil_veci_dvostruke_racve_3 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Two sizes, vertical folder, using the V1_Racva_902 block.
                        If ISSNaziv = "ISSOb902_" Then
                            Dim rotat As Double = simbol_2d.Rotation
                            ' Same split and conversion as the other vertical two-size types.
                            Dim Profili_dvostruke_racve_4 As String() = Microsoft.VisualBasic.Right(ISSProfil, ISSProfil.Length - 3).Split("/")

                            Dim Profil_manji_dvostruke_racve_4 As Double = Profili_dvostruke_racve_4(0)
                            Dim Profil_veci_dvostruke_racve_4 As Double = Profili_dvostruke_racve_4(1)

                            If Profil_veci_dvostruke_racve_4 = "32" Then Profil_veci_dvostruke_racve_4 = "32"
                            If Profil_veci_dvostruke_racve_4 = "50" Then Profil_veci_dvostruke_racve_4 = "50"
                            If Profil_veci_dvostruke_racve_4 = "56" Then Profil_veci_dvostruke_racve_4 = "50"
                            If Profil_veci_dvostruke_racve_4 = "70" Then Profil_veci_dvostruke_racve_4 = "75"
                            If Profil_veci_dvostruke_racve_4 = "75" Then Profil_veci_dvostruke_racve_4 = "75"
                            If Profil_veci_dvostruke_racve_4 = "80" Then Profil_veci_dvostruke_racve_4 = "75"
                            If Profil_veci_dvostruke_racve_4 = "100" Then Profil_veci_dvostruke_racve_4 = "110"
                            If Profil_veci_dvostruke_racve_4 = "110" Then Profil_veci_dvostruke_racve_4 = "110"
                            If Profil_veci_dvostruke_racve_4 = "125" Then Profil_veci_dvostruke_racve_4 = "125"
                            If Profil_veci_dvostruke_racve_4 = "150" Then Profil_veci_dvostruke_racve_4 = "160"
                            If Profil_veci_dvostruke_racve_4 = "160" Then Profil_veci_dvostruke_racve_4 = "160"
                            If Profil_veci_dvostruke_racve_4 = "200" Then Profil_veci_dvostruke_racve_4 = "200"
                            If Profil_veci_dvostruke_racve_4 = "250" Then Profil_veci_dvostruke_racve_4 = "250"

                            If Profil_manji_dvostruke_racve_4 = "32" Then Profil_manji_dvostruke_racve_4 = "32"
                            If Profil_manji_dvostruke_racve_4 = "50" Then Profil_manji_dvostruke_racve_4 = "50"
                            If Profil_manji_dvostruke_racve_4 = "56" Then Profil_manji_dvostruke_racve_4 = "50"
                            If Profil_manji_dvostruke_racve_4 = "70" Then Profil_manji_dvostruke_racve_4 = "75"
                            If Profil_manji_dvostruke_racve_4 = "75" Then Profil_manji_dvostruke_racve_4 = "75"
                            If Profil_manji_dvostruke_racve_4 = "80" Then Profil_manji_dvostruke_racve_4 = "75"
                            If Profil_manji_dvostruke_racve_4 = "100" Then Profil_manji_dvostruke_racve_4 = "110"
                            If Profil_manji_dvostruke_racve_4 = "110" Then Profil_manji_dvostruke_racve_4 = "110"
                            If Profil_manji_dvostruke_racve_4 = "125" Then Profil_manji_dvostruke_racve_4 = "125"
                            If Profil_manji_dvostruke_racve_4 = "150" Then Profil_manji_dvostruke_racve_4 = "160"
                            If Profil_manji_dvostruke_racve_4 = "160" Then Profil_manji_dvostruke_racve_4 = "160"
                            If Profil_manji_dvostruke_racve_4 = "200" Then Profil_manji_dvostruke_racve_4 = "200"
                            If Profil_manji_dvostruke_racve_4 = "250" Then Profil_manji_dvostruke_racve_4 = "250"

                            Dim gl As String = "Vertikalni_objekti"
                            Dim ime_bloka3d As String = "V1_Racva_902"
                            ' The variable name matches the one in the ISSOrg_ branch but holds
                            ' the V1_Racva_902 path.
                            Dim putanja_bloka_ISSOrg_ As String = Putanja_Glavnog_Foldera & "3D_Blokovi\Blokovi\" & gl & "\" & ime_bloka3d
                            ' For "160/200" this asks for V1_Racva_902_160_200.dwg. As in every
                            ' block branch, the call receives the flattened position.
                            zamijenjen = Insert_blok_konverzija(putanja_bloka_ISSOrg_ & "_" & Profil_manji_dvostruke_racve_4 & "_" & Profil_veci_dvostruke_racve_4 & ".dwg", simbol_2d.Position, simbol_2d.Layer, simbol_2d.Rotation,
                                                                Red_sifon_voda, Line_layer, Red_sifon_otpad, Tocka, KotaVrha, KotaDna, ISSProfil, Smjer, Pad, ISSRefStajaliste, BBGNaziv, ISSNaziv, BBGProfil,
                                                                "IssObjekt", "IssObjekt")
                        End If

                        ' Erased only when its 3D replacement was made, and only after its
                        ' position and data were used above. An insert whose type matched no
                        ' branch, or whose 3D object failed, stays as it was.
                        If zamijenjen Then simbol_2d.Erase()

                    End If
                Next

                ' Makes the whole run permanent, including what the nested sweep transactions
                ' committed.
                acTrans.Commit()

            End Using
        End If

    End Sub

End Module
