' Inserts a 3D fitting block from a DWG file on disk into the current space. The user places it by
' dragging, and the fitting is then tagged with extended data. crtaj_blok first reads the duct
' material, type and manufacturer through ISSdllv17, and calls lejer to capture and unhide the
' current layer. It then temporarily switches INSUNITS to 4 (millimetres) and restores the saved
' value on each exit shown. The insertion point and drag outcome come back through the
' module-level ins_TOCKA and identifikator, which the insertBlock5 jig is expected to set.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports CalvoTor.ISSdllv17
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.Runtime


Imports System.IO
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module Module1_n


    Public Sub crtaj_blok(ime_bloka As String, ime_foldera As String)

        ' On Error Resume Next stays in force for the whole sub, so any later statement that
        ' raises is skipped and execution continues with the next one.
        On Error Resume Next

        Dim id_objekta As ObjectId
        Mat_kan = "PVC"
        Mat_kan = CalvoTor.ISSdllv17.ocitaj_materijal()
        ' Clearing Err after each library read stops an earlier failure from being seen by the
        ' next check; on failure the default assigned just before is kept.
        If Err.Number <> 0 Then
            Err.Number = 0
        End If
        ''*******TIP KANALA************
        Tip_kan = "Netlacna"
        On Error Resume Next
        Tip_kan = CalvoTor.ISSdllv17.ocitaj_tip_kan()
        If Err.Number <> 0 Then
            Err.Number = 0
        End If

        ''*******Proizvodjac kanala************
        Pro_kan = "Vargon"
        On Error Resume Next
        Pro_kan = CalvoTor.ISSdllv17.ocitaj_pro_kan()
        If Err.Number <> 0 Then
            Err.Number = 0
        End If

        ' Sets strLejer to the current layer's name and makes that layer visible, unlocked and on
        ' before anything is inserted.
        lejer()


        Dim insunits As Object = Application.GetSystemVariable("INSUNITS")

        Application.SetSystemVariable("INSUNITS", 4)




        ' ime_bloka is the file name including its extension, e.g. "Luk_451.dwg" inside the chosen
        ' subfolder of 3D_Blokovi\Blokovi.
        Dim file_path As String = Putanja_Glavnog_Foldera & "3D_Blokovi\" & "Blokovi\" & ime_foldera & "\" & ime_bloka

        ' Dropping the last four characters strips a ".dwg" extension: "Luk_451.dwg" with layer
        ' "K1" gives ime_bez_4 "Luk_451" and ime_uneseno "Luk_451_K1".
        Dim bez_4 As Integer = ime_bloka.Length - 4
        Dim ime_bez_4 As String = Left(ime_bloka, bez_4)
        Dim ime_uneseno As String = ime_bez_4 & "_" & strLejer

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' A side database with no default contents holds the source drawing only long enough to
        ' copy it in as a block definition.
        Using otherDb As New Database(False, True)
            otherDb.ReadDwgFile(file_path, FileShare.Read, True, Nothing)

            Using tr As Transaction = doc.TransactionManager.StartTransaction()

                Dim blockName As String = SymbolUtilityServices.GetBlockNameFromInsertPathName(file_path)

                ' Insert copies the whole side database into a block definition named after the
                ' file; passing True keeps the source database unchanged.
                Dim ObjBTRId As ObjectId = db.Insert(blockName, otherDb, True)

                ' A null id means no definition was created, so INSUNITS is restored before
                ' leaving.
                If (ObjBTRId.IsNull) Then

                    ed.WriteMessage(vbLf + "Failed to insert block")
                    Application.SetSystemVariable("INSUNITS", insunits)
                    Return
                End If

                Dim ms As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

                ' Open the block table record in the current database

                ' Create block reference
                Dim br As New BlockReference(New Point3d(0, 0, 0), ObjBTRId)

                Dim m As Matrix3d = Matrix3d.Identity

                br.TransformBy(m)

                ' Define scale and rotation
                br.ScaleFactors = New Scale3d(1, 1, 1)
                br.Rotation = 0

                ' The checkbox picks between two module-level angles, KUT_H when checked and KUT_V
                ' otherwise; the same choice is repeated after the drag.
                If mypalleteWD.CheckBox1.Checked = True Then
                    br.Rotation = KUT_H

                Else
                    br.Rotation = KUT_V

                End If

                ' The reference is added to the current space before dragging so the jig works on
                ' a database-resident entity with a valid ObjectId.
                ms.AppendEntity(br)
                br.SetDatabaseDefaults()

                tr.AddNewlyCreatedDBObject(br, True)

                ' Reset before the drag; the code treats identifikator still being 0 afterwards as
                ' the user not having picked a point.
                identifikator = 0

                Dim myinsert As insertBlock5 = New insertBlock5(br)

                doc.Editor.Drag(myinsert)


                If identifikator = 0 Then

                    ' Disposing without Commit aborts the transaction, so the reference appended
                    ' above is discarded.
                    tr.Dispose()

                    Application.SetSystemVariable("INSUNITS", insunits)

                    Exit Sub

                End If

                ' The final position comes from ins_TOCKA, and the rotation is set again from the
                ' checkbox rather than taken from whatever the drag left on the entity.
                br.Position = ins_TOCKA

                br.Rotation = 0

                If mypalleteWD.CheckBox1.Checked = True Then
                    br.Rotation = KUT_H

                Else
                    br.Rotation = KUT_V

                End If

                id_objekta = br.ObjectId


                ' Layer handling for the placed reference is delegated here before its extended
                ' data is written.
                izmjena_lejera_u_objektu(id_objekta)

                ' Each If below is independent rather than ElseIf, so every matching test writes
                ' data; IME_OBJEKTA_3D and IME_OBJEKTA_3D_2 are checked separately, and if nothing
                ' matches no extended data is attached.
                If IME_OBJEKTA_3D = "Luk_451" Or IME_OBJEKTA_3D = "Luk_452" Or IME_OBJEKTA_3D_2 = "V1_Luk_451" Or IME_OBJEKTA_3D_2 = "V1_Luk_452" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "L45", "ISSOe45_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "Luk_901" Or IME_OBJEKTA_3D = "Luk_902" Or IME_OBJEKTA_3D_2 = "V1_Luk_901" Or IME_OBJEKTA_3D_2 = "V1_Luk_902" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "L90", "ISSOe90_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "Racva_451" Or IME_OBJEKTA_3D = "Racva_452" Or IME_OBJEKTA_3D_2 = "V1_Racva_451" Or IME_OBJEKTA_3D_2 = "V1_Racva_452" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "R45", "ISSOb45_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "Racva_901" Or IME_OBJEKTA_3D = "Racva_902" Or IME_OBJEKTA_3D_2 = "V1_Racva_901" Or IME_OBJEKTA_3D_2 = "V1_Racva_902" Then

                    ' Worked case: IME_OBJEKTA_3D "Racva_902" with PROFIL_PUBLIC "110" writes "DN
                    ' 110", the fitting code "R90" and prefix "ISSOb90_", plus the three values
                    ' read at the start.
                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "R90", "ISSOb90_", "0", "IssObjekt", "IssObjekt")

                End If

                ' The siphon variants test only IME_OBJEKTA_3D, so a "V1_" name in
                ' IME_OBJEKTA_3D_2 never selects them.
                If IME_OBJEKTA_3D = "Sifon_1" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "SS", "ISSOsif_", "0", "IssObjekt", "IssObjekt")

                End If


                If IME_OBJEKTA_3D = "Sifon_2" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "S", "ISSOsif1_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "Sifon_3" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "S", "ISSOsif2_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "Sifon_4" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "S", "ISSOsif3_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "Sifon_5" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "S", "ISSOsif4_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "DRacva_90" Or IME_OBJEKTA_3D_2 = "V1_DRacva_90" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "DR90", "ISSOdb90_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "DRacva_45" Or IME_OBJEKTA_3D_2 = "V1_DRacva_45" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "DR45", "ISSOdb45_", "0", "IssObjekt", "IssObjekt")

                End If


                If IME_OBJEKTA_3D = "R_Luk_451" Or IME_OBJEKTA_3D = "R_Luk_452" Or IME_OBJEKTA_3D_2 = "V1_R_Luk_451" Or IME_OBJEKTA_3D_2 = "V1_R_Luk_452" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "R45+L45", "ISSOrg_", "0", "IssObjekt", "IssObjekt")

                End If

                'Revizija
                If IME_OBJEKTA_3D = "Revizija" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "R", "ISSOrev_", "0", "IssObjekt", "IssObjekt")

                End If

                If IME_OBJEKTA_3D = "Redukcija" Then

                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "Red", "ISSOred_", "0", "IssObjekt", "IssObjekt")

                End If


                If IME_OBJEKTA_3D = "DLuk_451" Or IME_OBJEKTA_3D = "DLuk_452" Or IME_OBJEKTA_3D_2 = "V1_DLuk_451" Or IME_OBJEKTA_3D_2 = "V1_DLuk_452" Then

                    ' Shares the "ISSOe45_" prefix with the single 45° bend and differs only in
                    ' the code "L45+L45".
                    XDATA_(id_objekta, "ISSObjekt3D", "0", "0", "0", "0", "0", "0", "DN " + PROFIL_PUBLIC, Tip_kan, Mat_kan, Pro_kan, "L45+L45", "ISSOe45_", "0", "IssObjekt", "IssObjekt")

                End If

                tr.Commit()

                tr.Dispose()
            End Using


        End Using


        ' Regenerating redraws the drawing so the committed reference shows with its final
        ' position and rotation.
        Application.DocumentManager.MdiActiveDocument.Editor.Regen()

        Application.SetSystemVariable("INSUNITS", insunits)

        Exit Sub

    End Sub




    Function lejer() As String

        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database

        Dim layerTbl As LayerTable


        ' Clayer is the ObjectId of the current layer and is compared against each entry of the
        ' layer table below.
        Dim current_layer As Object = db.Clayer
        Using trX As Transaction = db.TransactionManager.StartTransaction()
            layerTbl = CType(trX.GetObject(db.LayerTableId, OpenMode.ForRead),
                LayerTable)


            For Each layerId As ObjectId In layerTbl
                Dim layerTblRec As LayerTableRecord =
                    CType(trX.GetObject(layerId, OpenMode.ForWrite), LayerTableRecord)



                ' Only the current layer is changed. Committing inside the loop makes its
                ' visibility, lock and on/off changes permanent, and the function stops at the
                ' first match.
                If layerId = CType(current_layer, ObjectId) Then
                    strLejer = layerTblRec.Name

                    layerTblRec.IsHidden = False
                    layerTblRec.IsLocked = False

                    layerTblRec.IsOff = False

                    trX.Commit()

                    Return True


                End If

            Next
        End Using

        ' When no entry matches the current layer, strLejer keeps its previous value and the
        ' uncommitted transaction is rolled back when the Using block ends.
        Return False

    End Function




End Module
