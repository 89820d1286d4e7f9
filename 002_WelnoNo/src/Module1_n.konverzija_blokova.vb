' Places a 3D block from a DWG file into the current drawing's active space and tags it with
' extended entity data, and also provides helpers that relayer entities, fit a top view to the
' drawing and fill three string settings with fallbacks. Insert_blok_konverzija reads the file
' into a side database, defines a block named after the file and the target layer, and inserts a
' reference. It then passes that reference's ObjectId to XDATA_upisi_u_objekt_konverzija, whose
' nested transaction writes the XData before the outer transaction commits. The relayering
' routines take the layer name from the shared strLejer, and provjeri_materijal fills Mat_kan,
' Tip_kan and Pro_kan. INSUNITS is switched to millimetres for the insert and set back before the
' function returns.
Imports System.IO
Imports Autodesk
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD
Imports Newtonsoft.Json

Partial Module Module1_n

    ''' <summary>
    ''' Both early exits leave the default return value False. Because On Error Resume Next is
    ''' active, only the file read and the Insert result are checked; any other failing step simply
    ''' continues with the next line.
    ''' </summary>
    Public Function Insert_blok_konverzija(ByVal ime_bloka As String, ByVal insertna_tocka As Point3d, ByVal postavljeni_lejer As String, ByVal rotacija As Double,
                             ByVal podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String, ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String,
                             ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String, ByVal podatak10 As String, ByVal podatak11 As String,
                             ByVal podatak12 As String, ByVal podatak13 As String, ByVal podatak14 As String, ByVal podatak15 As String) As Boolean

        On Error Resume Next
        Dim proslo_insunits = Application.GetSystemVariable("INSUNITS") 'pamtimo sto ima pa cemo se vratiti tu nakon sto zavrsimo
        Application.SetSystemVariable("INSUNITS", 4) 'postavljamo insunits na milimetre zbog svega

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acEd As Editor = acDoc.Editor

        'import bloka u trenutni crtez
        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            'ubacujemo blok u blok tabelu trenutnog citeza
            Using acPDB As Database = New Database(False, True)
                ' Clearing first makes Err.Number reflect only ReadDwgFile, so an error left over
                ' from the INSUNITS calls cannot abort the insert.
                Err.Clear()
                ' The side database is built without a default drawing and opens the file for
                ' shared reading; a missing or unreadable file sets Err and takes the exit below.
                acPDB.ReadDwgFile(ime_bloka, IO.FileShare.Read, True, vbNullString)
                If Err.Number <> 0 Then
                    Application.SetSystemVariable("INSUNITS", proslo_insunits) 'vracamo jedinice crtanja kakve su bile
                    Exit Function
                End If

                Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                    Dim blok_ime As String = ""
                    If blok_ime = "" Then
                        ' The name is the last backslash-separated segment minus its final four
                        ' characters, plus the layer: for C:\lib\ventil.dwg on layer K1 it becomes
                        ' ventil_K1, so the same file placed on different layers gets differently
                        ' named block definitions.
                        Dim listaslova() As String = ime_bloka.Split("\"c)
                        blok_ime = listaslova(UBound(listaslova))
                        blok_ime = Left(blok_ime, blok_ime.Length - 4) 'izbacujemo: .dwg 
                        blok_ime = blok_ime & "_" & postavljeni_lejer
                    End If

                    ' Copies the side database's model space into the current drawing as a block
                    ' definition named blok_ime; True keeps acPDB intact so its Using block can
                    ' still dispose it. A null id means no definition was made.
                    Dim objBtr_ID As ObjectId = acCurDb.Insert(blok_ime, acPDB, True)
                    If objBtr_ID.IsNull Then
                        Application.SetSystemVariable("INSUNITS", proslo_insunits) 'vracamo jedinice crtanja kakve su bile
                        Exit Function
                    End If

                    Dim acBlkTblRec As BlockTableRecord
                    ' The reference goes into whichever space is current, model or paper.
                    acBlkTblRec = TryCast(acTrans.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    Dim acBlkRef As BlockReference
                    acBlkRef = New BlockReference(insertna_tocka, objBtr_ID)

                    ' Add the block reference... 
                    acBlkTblRec.AppendEntity(acBlkRef)

                    ' ... and notify everyone 
                    acBlkRef.SetDatabaseDefaults()
                    ' Rotation (radians, about the insertion point) and layer are assigned after
                    ' SetDatabaseDefaults, which would otherwise reset them to the drawing's
                    ' current settings.
                    acBlkRef.Rotation = rotacija
                    acBlkRef.Layer = postavljeni_lejer
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    ' Runs while this transaction is still open, so the callee's own transaction
                    ' nests inside it and the XData only becomes permanent when the Commit below
                    ' runs. Slots 14 and 15 receive the fixed string IssObjekt.
                    XDATA_upisi_u_objekt_konverzija(acBlkRef.ObjectId, "ISSObjekt3D", podatak1, podatak2, podatak3, podatak4, podatak5, podatak6,
                              podatak7, podatak8, podatak9, podatak10, podatak11, podatak12, podatak13, "IssObjekt", "IssObjekt")

                    acTrans.Commit()
                    ' The caller removes the 2D symbol only when the 3D block was put in.
                    Insert_blok_konverzija = True
                End Using
            End Using
        End Using
        'vracamo unite crtanja kakve su bile
        Application.SetSystemVariable("INSUNITS", proslo_insunits) 'vracamo jedinice crtanja kakve su bile

    End Function

    ''' <summary>
    ''' Writes one XData group on the object: podatak0 as the code 1001 application name followed by
    ''' fifteen code 1000 strings in argument order. Assigning XData replaces whatever the object
    ''' held earlier under that same application name. The function locks the document itself and
    ''' returns True.
    ''' </summary>
    Public Function XDATA_upisi_u_objekt_konverzija(ByVal ID_objekta As ObjectId, ByVal podatak0 As String, podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String,
                    ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String,
                    ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String,
                    ByVal podatak10 As String, ByVal podatak11 As String, ByVal podatak12 As String,
                    ByVal podatak13 As String, podatak14 As String, ByVal podatak15 As String)


        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim obj_ent As DBObject = acTrans.GetObject(ID_objekta, OpenMode.ForWrite)

                Dim obj_regapptable As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                ' XData can only be attached under a registered application name, so the name is
                ' added when missing; upgrading the table to write is needed only in that case,
                ' and an existing name is reused.
                If obj_regapptable.Has(podatak0) = False Then
                    obj_regapptable.UpgradeOpen()
                    Dim obj_regapptablerec As New RegAppTableRecord
                    obj_regapptablerec.Name = podatak0
                    obj_regapptable.Add(obj_regapptablerec)
                    acTrans.AddNewlyCreatedDBObject(obj_regapptablerec, True)
                End If

                ' The bound 15 gives sixteen elements, indices 0 to 15, one per argument; index 0
                ' must be the 1001 name so the strings after it belong to that application.
                Dim rb_konstr(15) As TypedValue
                rb_konstr.SetValue(New TypedValue(1001, podatak0), 0) 'ISSObjekt3D, konstrukcija
                rb_konstr.SetValue(New TypedValue(1000, podatak1), 1) 'podatak o modelu
                rb_konstr.SetValue(New TypedValue(1000, podatak2), 2) 'sifra cijevi
                rb_konstr.SetValue(New TypedValue(1000, podatak3), 3) 'ime cijevi
                rb_konstr.SetValue(New TypedValue(1000, podatak4), 4) 'sifra bloka
                rb_konstr.SetValue(New TypedValue(1000, podatak5), 5) 'ime bloka
                rb_konstr.SetValue(New TypedValue(1000, podatak6), 6)
                rb_konstr.SetValue(New TypedValue(1000, podatak7), 7)
                rb_konstr.SetValue(New TypedValue(1000, podatak8), 8)
                rb_konstr.SetValue(New TypedValue(1000, podatak9), 9)
                rb_konstr.SetValue(New TypedValue(1000, podatak10), 10)
                rb_konstr.SetValue(New TypedValue(1000, podatak11), 11)
                rb_konstr.SetValue(New TypedValue(1000, podatak12), 12)
                rb_konstr.SetValue(New TypedValue(1000, podatak13), 13)
                rb_konstr.SetValue(New TypedValue(1000, podatak14), 14)
                rb_konstr.SetValue(New TypedValue(1000, podatak15), 15)
                Dim xData_konstrukcija As New ResultBuffer(rb_konstr)

                obj_ent.XData = xData_konstrukcija
                acTrans.Commit()
                obj_regapptable.Dispose()
                xData_konstrukcija.Dispose()
                acTrans.Dispose()
            End Using

        End Using

        Return True
    End Function

    ''' <summary>
    ''' Turns the current view to look straight down the Z axis and sizes it to the drawing extents:
    ''' model-space extents when TileMode is on or a layout viewport is active, paper-space extents
    ''' otherwise.
    ''' </summary>
    Private Sub SetViewTop()
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acEd As Editor = acDoc.Editor

        Dim acExts As Extents3d

        If acCurDb.TileMode = True Then ' True if in Model Space 
            acExts = New Extents3d(acCurDb.Extmin, acCurDb.Extmax)
        Else
            ' CVPORT 1 is the paper-space viewport itself; any other number means model space is
            ' being worked in through a layout viewport.
            If CShort(Application.GetSystemVariable("CVPORT")) = 1 Then
                acExts = New Extents3d(
                    acCurDb.Pextmin, acCurDb.Pextmax)
            Else
                acExts = New Extents3d(
                    acCurDb.Extmin, acCurDb.Extmax)
            End If
        End If
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Using acView As ViewTableRecord = acEd.GetCurrentView

                ' This moves the extents from world coordinates into the coordinates of the
                ' top view, so that width, height and centre are measured in the view plane.
                acExts.TransformBy((Matrix3d.Rotation(
                            -acView.ViewTwist,
                            Vector3d.ZAxis,
                            acView.Target) *
                            Matrix3d.Displacement(
                            acView.Target -
                            Point3d.Origin)).Inverse())
                acView.ViewDirection = Vector3d.ZAxis
                ' With extents (10,20) to (110,70) in view coordinates, the view becomes 100 wide
                ' and 50 high, centred at (60,45).
                acView.Width = acExts.MaxPoint.X - acExts.MinPoint.X
                acView.Height = acExts.MaxPoint.Y - acExts.MinPoint.Y

                acView.CenterPoint = New Point2d(
                    (acExts.MinPoint.X + acExts.MaxPoint.X) / 2.0,
                    (acExts.MinPoint.Y + acExts.MaxPoint.Y) / 2.0)


                ' Nothing is written to the database here; the change takes effect through
                ' SetCurrentView, and the transaction only frames the call.
                acEd.SetCurrentView(acView)

                acTrans.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Moves every entity inside the definition of the given block reference onto strLejer. Because
    ''' the definition is shared, every reference to that block changes too, while the reference
    ''' entity's own layer stays as it is. Other entity types and a null id leave the drawing
    ''' unchanged. object_id is untyped, so the comparison and GetObject rely on late binding, and
    ''' no document lock is taken here.
    ''' </summary>
    Sub izmjena_lejera_u_objektu(ByVal object_id)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        If object_id <> ObjectId.Null Then
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim acEnt As Entity = acTrans.GetObject(object_id, OpenMode.ForWrite)
                If TypeOf acEnt Is BlockReference Then
                    Dim acBlockRef As BlockReference = acEnt
                    Dim acBlockTableRec As BlockTableRecord = acTrans.GetObject(acBlockRef.BlockTableRecord, OpenMode.ForWrite)
                    ' Children include nested block references, but their own definitions are not
                    ' visited, so entities inside them keep their layers.
                    For Each objectID_Child As ObjectId In acBlockTableRec
                        Dim Child As Entity = acTrans.GetObject(objectID_Child, OpenMode.ForWrite)
                        Child.Layer = strLejer
                    Next
                End If
                acTrans.Commit()
                acTrans.Dispose()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Puts only the entity itself on strLejer, whatever its type; a null id does nothing. Like
    ''' izmjena_lejera_u_objektu, it takes no document lock.
    ''' </summary>
    Sub izmjena_lejer_solida(ByVal object_id)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        If object_id <> ObjectId.Null Then
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim acEnt As Entity = acTrans.GetObject(object_id, OpenMode.ForWrite)
                acEnt.Layer = strLejer
                acTrans.Commit()
                acTrans.Dispose()
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Carries out the same application registration and the same sixteen-slot XData write as
    ''' XDATA_upisi_u_objekt_konverzija, step for step, and returns True.
    ''' </summary>
    Public Function XDATA_(ByVal ID_objekta As ObjectId, ByVal podatak0 As String, podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String,
                    ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String,
                    ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String,
                    ByVal podatak10 As String, ByVal podatak11 As String, ByVal podatak12 As String,
                    ByVal podatak13 As String, podatak14 As String, ByVal podatak15 As String)


        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acLckDoc As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim obj_ent As DBObject = acTrans.GetObject(ID_objekta, OpenMode.ForWrite)

                Dim obj_regapptable As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                If obj_regapptable.Has(podatak0) = False Then
                    obj_regapptable.UpgradeOpen()
                    Dim obj_regapptablerec As New RegAppTableRecord
                    obj_regapptablerec.Name = podatak0
                    obj_regapptable.Add(obj_regapptablerec)
                    acTrans.AddNewlyCreatedDBObject(obj_regapptablerec, True)
                End If

                Dim rb_konstr(15) As TypedValue
                rb_konstr.SetValue(New TypedValue(1001, podatak0), 0) 'ISSObjekt3D, konstrukcija
                rb_konstr.SetValue(New TypedValue(1000, podatak1), 1) 'podatak o modelu
                rb_konstr.SetValue(New TypedValue(1000, podatak2), 2) 'sifra cijevi
                rb_konstr.SetValue(New TypedValue(1000, podatak3), 3) 'ime cijevi
                rb_konstr.SetValue(New TypedValue(1000, podatak4), 4) 'sifra bloka
                rb_konstr.SetValue(New TypedValue(1000, podatak5), 5) 'ime bloka
                rb_konstr.SetValue(New TypedValue(1000, podatak6), 6)
                rb_konstr.SetValue(New TypedValue(1000, podatak7), 7)
                rb_konstr.SetValue(New TypedValue(1000, podatak8), 8)
                rb_konstr.SetValue(New TypedValue(1000, podatak9), 9)
                rb_konstr.SetValue(New TypedValue(1000, podatak10), 10)
                rb_konstr.SetValue(New TypedValue(1000, podatak11), 11)
                rb_konstr.SetValue(New TypedValue(1000, podatak12), 12)
                rb_konstr.SetValue(New TypedValue(1000, podatak13), 13)
                rb_konstr.SetValue(New TypedValue(1000, podatak14), 14)
                rb_konstr.SetValue(New TypedValue(1000, podatak15), 15)
                Dim xData_konstrukcija As New ResultBuffer(rb_konstr)

                obj_ent.XData = xData_konstrukcija
                acTrans.Commit()
                obj_regapptable.Dispose()
                xData_konstrukcija.Dispose()
                acTrans.Dispose()
            End Using

        End Using

        Return True
    End Function


    ''' <summary>
    ''' Each value first gets its default and is then replaced by the value read from
    ''' CalvoTor.ISSdllv17. If a read raises an error, the default stays.
    ''' </summary>
    Public Sub provjeri_materijal()
        ' Resume Next lets a failed read fall through to the Err check that follows it instead of
        ' leaving the routine.
        On Error Resume Next
        Mat_kan = "PVC"

        Dim Mat_kan_IZ_TOKA As String = CalvoTor.ISSdllv17.ocitaj_materijal
        ' Resetting Err.Number to 0 after a failure keeps one failed read from being taken as a
        ' failure of the next one.
        If Err.Number <> 0 Then
            Err.Number = 0
        Else
            Mat_kan = Mat_kan_IZ_TOKA
        End If

        Tip_kan = "Netlacna"

        ' If ocitaj_tip_kan fails but the other two reads succeed, Tip_kan ends as Netlacna while
        ' Mat_kan and Pro_kan hold the values that were read.
        Dim Tip_kan_IZ_TOKA As String = CalvoTor.ISSdllv17.ocitaj_tip_kan
        If Err.Number <> 0 Then
            Err.Number = 0
        Else
            Tip_kan = Tip_kan_IZ_TOKA
        End If

        Pro_kan = "Vargon"

        Dim Pro_kan_IZ_TOKA As String = CalvoTor.ISSdllv17.ocitaj_pro_kan
        If Err.Number <> 0 Then
            Err.Number = 0
        Else
            Pro_kan = Pro_kan_IZ_TOKA
        End If

    End Sub
End Module
