Imports ACSM = Autodesk.AutoCAD.Runtime
Imports ACApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports ACCmd = Autodesk.AutoCAD.Runtime
Imports ACDbEnt = Autodesk.AutoCAD.DatabaseServices.Entity
Imports ACDbObj = Autodesk.AutoCAD.DatabaseServices.DBObject
Imports System.Math
Imports AcadLib
Imports System.Drawing.Font
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.SymbolUtilityServices
Imports Autodesk.AutoCAD.DatabaseServices.OrderedIdPair
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal.Utility

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices
Imports IntPtr = System.IntPtr
Imports System.Windows.Forms.VisualStyles
Imports Autodesk.AutoCAD.Runtime
Imports System
Imports System.ComponentModel
Imports System.Net.Mail

Partial Public Module Module1

#Region "AutoCAD komande"

    ''' <summary>
    ''' Prompts for a block reference and reads its ISSObjekt data. It accepts the block only when
    ''' field 12 is one of nine type codes, copies all 15 fields into the module fields, and then
    ''' opens Form6_g1. When the data is missing or the type code is not accepted, it calls
    ''' ponovo_grupa1 and opens no dialog.
    ''' </summary>
    Sub grupa1()
        ' Fifteen locals, one for each XData item after the application name. VB gives every name
        ' in this Dim the type String, and each one is filled, converted and then copied out
        ' below.
        Dim podatak1, podatak2, podatak3, podatak4, podatak5, podatak6, podatak7, podatak8, podatak9, podatak10, podatak11, podatak12, podatak13, podatak14, podatak15 As String
        ' "0" is the value a field keeps when the stored data has no item for it.
        podatak1 = "0"
        podatak2 = "0"
        podatak3 = "0"
        podatak4 = "0"
        podatak5 = "0"
        podatak6 = "0"
        podatak7 = "0"
        podatak8 = "0"
        podatak9 = "0"
        podatak10 = "0"
        podatak11 = "0"
        podatak12 = "0"
        podatak13 = "0"
        podatak14 = "0"
        podatak15 = "0"

        ' The command works on whichever drawing is active when it runs. The prompt, the
        ' transaction and the RegApp registration all go to that document's editor and database.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' The leading vbLf starts the prompt on a fresh command-line row.
        Dim Prompt1 As New PromptEntityOptions(vbLf & "Oznacite ISS objekat kojem zelite dodati odvod:")
        Dim ed As Editor = acDoc.Editor
        ' The reject message is set before AddAllowedClass, which PromptEntityOptions requires. It
        ' is printed whenever the user picks an entity of a class that is not allowed.
        Prompt1.SetRejectMessage("Niste oznacili dobar objekat:" + vbCrLf)
        ' True asks for an exact type match, so classes derived from BlockReference are refused at
        ' the prompt.
        Prompt1.AddAllowedClass(GetType(BlockReference), True)
        ' Result1 is typed Object, so status, objectid and getobject below are bound late at run
        ' time, which needs Option Strict Off. Their differing letter case does not matter to that
        ' binding.
        Dim Result1 As Object = ed.GetEntity(Prompt1)


        ' Cancel and Error fall through to the empty branches below, so nothing is read and no
        ' dialog opens.
        If Result1.status = PromptStatus.OK Then
            ' Holds every database access of this command. ObjectId.GetObject on the next line
            ' opens through this top transaction, so it has to run inside the Using.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                ' The entity is opened for write although this method only reads its XData. The
                ' open lasts until the transaction ends.
                Dim EntSelected As Entity = Result1.objectid.getobject(OpenMode.ForWrite)

                ' When this test fails, the Using ends with no commit, and the code after End
                ' Using still opens Form6_g1 with whatever the shared fields already hold.
                If TypeOf EntSelected Is BlockReference Then
                    ' Set before any check, so it holds the picked block even when the pick is
                    ' rejected below.
                    grupa1_id = EntSelected.ObjectId

                    ' Opened for read and upgraded only on the branch that has to add the record,
                    ' so a drawing that already has ISSObjekt never has its table opened for
                    ' write.
                    Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    ' The application name is registered only when missing, and the record is kept
                    ' only through the Commit on the accepted path.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        ' Write access is needed for the Add call two lines down.
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        ' Hands the new record to the transaction, so it is kept or dropped
                        ' together with the rest of this command's changes at Commit or abort.
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' Returns Nothing when the entity has no data under ISSObjekt. Otherwise the
                    ' buffer starts with the application-name item and then the stored values in
                    ' order.
                    Dim rb_ent As ResultBuffer = EntSelected.GetXDataForApplication("ISSObjekt")

                    ' With no ISSObjekt data, the transaction is disposed without a commit. This
                    ' also drops a RegApp record added just above, and no dialog opens.
                    If rb_ent Is Nothing Then
                        ' The Using block would also dispose these, but disposing here first means
                        ' the transaction is already aborted when ponovo_grupa1 runs.
                        acRegAppTbl.Dispose()
                        acTrans.Dispose()
                        ponovo_grupa1()
                        ' Exit Sub inside the Using still runs the Using's own disposal on the way
                        ' out, on a transaction that is already disposed here.
                        Exit Sub
                    End If

                    ' indeks starts at 0 as an Integer default, which is the index of the
                    ' application-name item.
                    Dim indeks As Integer
                    ' The buffer begins with the registered application name, so item 0 is
                    ' skipped. Items 1 to 15 go to podatak1 to podatak15, anything past item 15 is
                    ' ignored, and missing items keep "0".
                    For Each tv As TypedValue In rb_ent
                        ' For a block tagged by Elbow90, which writes the application name and
                        ' then fifteen strings, items 1 and 2 both hold the "length;width" pair
                        ' and items 3 to 6 hold "0;0". Item 7 holds the size label and item 12
                        ' holds "ISSOe90_", so grupa1 accepts such a block.
                        If indeks = 1 Then
                            ' ToString returns string items unchanged. A numeric item would be
                            ' formatted in the current culture, and the separator conversion below
                            ' then adjusts it.
                            podatak1 = tv.Value.ToString
                        End If
                        If indeks = 2 Then
                            podatak2 = tv.Value.ToString
                        End If
                        If indeks = 3 Then
                            podatak3 = tv.Value.ToString
                        End If
                        If indeks = 4 Then
                            podatak4 = tv.Value.ToString
                        End If
                        If indeks = 5 Then
                            podatak5 = tv.Value.ToString
                        End If
                        If indeks = 6 Then
                            podatak6 = tv.Value.ToString
                        End If
                        If indeks = 7 Then
                            podatak7 = tv.Value.ToString
                        End If
                        If indeks = 8 Then
                            podatak8 = tv.Value.ToString
                        End If
                        If indeks = 9 Then
                            podatak9 = tv.Value.ToString
                        End If
                        If indeks = 10 Then
                            podatak10 = tv.Value.ToString
                        End If
                        If indeks = 11 Then
                            podatak11 = tv.Value.ToString
                        End If
                        If indeks = 12 Then
                            podatak12 = tv.Value.ToString
                        End If
                        If indeks = 13 Then
                            podatak13 = tv.Value.ToString
                        End If
                        If indeks = 14 Then
                            podatak14 = tv.Value.ToString
                        End If
                        If indeks = 15 Then
                            podatak15 = tv.Value.ToString
                        End If
                        ' Counts every item, including item 0, so the n-th stored value lands in
                        ' podatakn and a missing or extra item shifts every later field.
                        indeks = indeks + 1
                    Next

                    ' The separator is found by formatting 0.6 in the current culture and taking
                    ' its second character: "0.6" gives "." and "0,6" gives ",". Under any other
                    ' separator neither block below changes a field.
                    Dim vrednost As Double = 0.6
                    ' Every comma in the field becomes a period, not only a decimal mark, so text
                    ' fields holding commas are changed too.
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak1 = podatak1.Replace(",", ".")
                    ' Each line evaluates the same Mid test again and gets the same character, so
                    ' either all fifteen replacements in this block run or none do.
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak2 = podatak2.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak3 = podatak3.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak4 = podatak4.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak5 = podatak5.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak6 = podatak6.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak7 = podatak7.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak8 = podatak8.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak9 = podatak9.Replace(",", ".")
                    ' Example under a "." culture: a field read as "64,4;28,8" becomes
                    ' "64.4;28.8". The ";" between length and width is never touched.
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak10 = podatak10.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak11 = podatak11.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak12 = podatak12.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak13 = podatak13.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak14 = podatak14.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak15 = podatak15.Replace(",", ".")

                    ' Only one of the two blocks can act, because the detected character cannot be
                    ' both "." and ",".
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak1 = podatak1.Replace(".", ",")
                    ' Example under a "," culture: "64.4;28.8", as written on a machine using ".",
                    ' becomes "64,4;28,8".
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak2 = podatak2.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak3 = podatak3.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak4 = podatak4.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak5 = podatak5.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak6 = podatak6.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak7 = podatak7.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak8 = podatak8.Replace(".", ",")
                    ' Fields 7 to 11 hold text labels in Elbow90 data, and any "." inside them is
                    ' turned into "," as well.
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak9 = podatak9.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak10 = podatak10.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak11 = podatak11.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak12 = podatak12.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak13 = podatak13.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak14 = podatak14.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak15 = podatak15.Replace(".", ",")

                    ' This test runs on the converted value. None of the nine codes contain "." or
                    ' ",", so the conversion leaves them unchanged. A buffer with fewer than 12
                    ' items leaves podatak12 at "0", which is rejected here.
                    If podatak12 <> "ISSOe90_" And podatak12 <> "ISSOe901_" And podatak12 <> "ISSOb90_" And podatak12 <> "ISSOb901_" And podatak12 <> "ISSOdiz_" And podatak12 <> "ISSOrt_" And podatak12 <> "ISSOb902_" And podatak12 <> "ISSOrg_" And podatak12 <> "ISSOrc1_" Then
                        ' The rejected path releases the entity and the table, then disposes the
                        ' transaction without a commit. That also drops a RegApp record added
                        ' above.
                        EntSelected.Dispose()
                        acRegAppTbl.Dispose()
                        acTrans.Dispose()
                        ponovo_grupa1()
                        ' Leaves before the dialog code that follows End Using.
                        Exit Sub
                    End If

                    ' The shared fields change only after the type check passes, so a rejected
                    ' pick leaves the values from the previous accepted command in place.
                    podatak1_form6_c = podatak1
                    ' These module-level fields keep the converted values after the method
                    ' returns. The same set of fields is written by grupa2 and text.
                    podatak2_form6_c = podatak2
                    podatak3_form6_c = podatak3
                    podatak4_form6_c = podatak4
                    podatak5_form6_c = podatak5
                    ' From an Elbow90 block, fields 3 to 6 arrive here as "0;0", and fields 1 and
                    ' 2 as the same length;width pair.
                    podatak6_form6_c = podatak6
                    podatak7_form6_c = podatak7
                    podatak8_form6_c = podatak8
                    podatak9_form6_c = podatak9
                    podatak10_form6_c = podatak10
                    podatak11_form6_c = podatak11
                    ' Once this line runs, the field holds one of the nine codes the check above
                    ' accepts.
                    podatak12_form6_c = podatak12
                    podatak13_form6_c = podatak13
                    podatak14_form6_c = podatak14
                    podatak15_form6_c = podatak15

                    ' Commit keeps a RegApp record added above. The explicit Dispose then ends the
                    ' transaction before End Using, and the dialog is created only after that.
                    acRegAppTbl.Dispose()
                    acTrans.Commit()
                    acTrans.Dispose()
                End If
            End Using

            ' The dialog is created after the Using block has ended, so this command's transaction
            ' is already closed when it shows.
            Dim dialog_form6_g1 As New Form6_g1
            ' ShowModalDialog blocks until the dialog closes.
            ACApp.ShowModalDialog(dialog_form6_g1)
        ElseIf Result1.Status = PromptStatus.Cancel Then
        ElseIf Result1.Status = PromptStatus.Error Then
        End If
    End Sub

    ''' <summary>
    ''' Same flow as grupa1 with a narrower type check. Only five type codes are accepted, and the
    ''' dialog opened is Form7_g2. A rejected pick calls ponovo_grupa2.
    ''' </summary>
    Sub grupa2()
        ' The same fifteen locals and "0" defaults as grupa1. The three commands each keep their
        ' own copy of these reading, conversion and copying steps, so they stay in step only when
        ' edited together.
        Dim podatak1, podatak2, podatak3, podatak4, podatak5, podatak6, podatak7, podatak8, podatak9, podatak10, podatak11, podatak12, podatak13, podatak14, podatak15 As String
        podatak1 = "0"
        podatak2 = "0"
        podatak3 = "0"
        podatak4 = "0"
        podatak5 = "0"
        podatak6 = "0"
        podatak7 = "0"
        podatak8 = "0"
        podatak9 = "0"
        podatak10 = "0"
        podatak11 = "0"
        podatak12 = "0"
        podatak13 = "0"
        podatak14 = "0"
        podatak15 = "0"

        ' Works on the active document, as grupa1 does.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' Only the prompt text, the accepted codes and the dialog differ from grupa1.
        Dim Prompt1 As New PromptEntityOptions(vbLf & "Oznacite objekat koji zelite postaviti kao vertikalnu grupu:")
        Dim ed As Editor = acDoc.Editor
        Prompt1.SetRejectMessage("Niste oznacili dobar objekat:" + vbCrLf)
        ' Exact match, as in grupa1, so only plain BlockReference entities can be picked.
        Prompt1.AddAllowedClass(GetType(BlockReference), True)
        Dim Result1 As Object = ed.GetEntity(Prompt1)


        ' Cancel and Error skip everything below, so no shared field changes and no dialog opens.
        If Result1.status = PromptStatus.OK Then
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                ' Opened for write inside the transaction, as in grupa1, although only its XData
                ' is read.
                Dim EntSelected As Entity = Result1.objectid.getobject(OpenMode.ForWrite)

                If TypeOf EntSelected Is BlockReference Then
                    ' grupa2 stores the pick in grupa1_id, the same field that grupa1 and text
                    ' set, so the last command to reach this point decides what it holds. A pick
                    ' rejected further down still overwrites it.
                    grupa1_id = EntSelected.ObjectId

                    ' Opened for read and upgraded only when the name has to be added.
                    Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' Nothing here means the block carries no ISSObjekt data at all.
                    Dim rb_ent As ResultBuffer = EntSelected.GetXDataForApplication("ISSObjekt")

                    ' With no ISSObjekt data, the transaction is disposed without a commit and
                    ' ponovo_grupa2 runs instead of the dialog.
                    If rb_ent Is Nothing Then
                        ' Releases the table and aborts the transaction before ponovo_grupa2 runs.
                        acRegAppTbl.Dispose()
                        acTrans.Dispose()
                        ponovo_grupa2()
                        Exit Sub
                    End If

                    ' Starts at 0, the application-name item, so stored values 1 to 15 map to
                    ' podatak1 to podatak15 as in grupa1.
                    Dim indeks As Integer
                    For Each tv As TypedValue In rb_ent
                        If indeks = 1 Then
                            podatak1 = tv.Value.ToString
                        End If
                        If indeks = 2 Then
                            podatak2 = tv.Value.ToString
                        End If
                        If indeks = 3 Then
                            podatak3 = tv.Value.ToString
                        End If
                        If indeks = 4 Then
                            podatak4 = tv.Value.ToString
                        End If
                        If indeks = 5 Then
                            podatak5 = tv.Value.ToString
                        End If
                        If indeks = 6 Then
                            podatak6 = tv.Value.ToString
                        End If
                        If indeks = 7 Then
                            podatak7 = tv.Value.ToString
                        End If
                        If indeks = 8 Then
                            podatak8 = tv.Value.ToString
                        End If
                        If indeks = 9 Then
                            podatak9 = tv.Value.ToString
                        End If
                        If indeks = 10 Then
                            podatak10 = tv.Value.ToString
                        End If
                        If indeks = 11 Then
                            podatak11 = tv.Value.ToString
                        End If
                        If indeks = 12 Then
                            podatak12 = tv.Value.ToString
                        End If
                        If indeks = 13 Then
                            podatak13 = tv.Value.ToString
                        End If
                        If indeks = 14 Then
                            podatak14 = tv.Value.ToString
                        End If
                        If indeks = 15 Then
                            podatak15 = tv.Value.ToString
                        End If
                        ' Incremented after every item, so a skipped or reordered item in the
                        ' stored data shifts every later field.
                        indeks = indeks + 1
                    Next

                    ' Formatting 0.6 in the current culture puts its decimal mark at character 2,
                    ' and that character picks one of the two replacement blocks.
                    Dim vrednost As Double = 0.6
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak1 = podatak1.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak2 = podatak2.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak3 = podatak3.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak4 = podatak4.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak5 = podatak5.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak6 = podatak6.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak7 = podatak7.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak8 = podatak8.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak9 = podatak9.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak10 = podatak10.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak11 = podatak11.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak12 = podatak12.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak13 = podatak13.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak14 = podatak14.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak15 = podatak15.Replace(",", ".")
                    ' Only one of the two blocks acts. A field such as "64.4;28.8" becomes
                    ' "64,4;28,8" when the culture uses ",".
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak1 = podatak1.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak2 = podatak2.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak3 = podatak3.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak4 = podatak4.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak5 = podatak5.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak6 = podatak6.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak7 = podatak7.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak8 = podatak8.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak9 = podatak9.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak10 = podatak10.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak11 = podatak11.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak12 = podatak12.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak13 = podatak13.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak14 = podatak14.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak15 = podatak15.Replace(".", ",")

                    ' All five codes accepted here are also in the grupa1 list. grupa1 accepts
                    ' ISSOe90_, ISSOe901_, ISSOb90_ and ISSOb901_, but this command refuses them.
                    If podatak12 <> "ISSOrc1_" And podatak12 <> "ISSOdiz_" And podatak12 <> "ISSOrt_" And podatak12 <> "ISSOb902_" And podatak12 <> "ISSOrg_" Then
                        ' Rejected codes end here, including the "0" left by a buffer too short to
                        ' reach item 12. The entity and table are released and the transaction is
                        ' aborted without a commit.
                        EntSelected.Dispose()
                        acRegAppTbl.Dispose()
                        acTrans.Dispose()
                        ' Followed by Exit Sub, so Form7_g2 is not opened for a rejected pick.
                        ponovo_grupa2()
                        Exit Sub
                    End If

                    ' Reached only after the type check, so a rejected pick keeps the previous
                    ' values.
                    podatak1_form6_c = podatak1
                    ' These are the same podatak*_form6_c fields that grupa1 fills, so an accepted
                    ' grupa2 pick replaces whatever grupa1 or text left there.
                    podatak2_form6_c = podatak2
                    podatak3_form6_c = podatak3
                    podatak4_form6_c = podatak4
                    podatak5_form6_c = podatak5
                    podatak6_form6_c = podatak6
                    podatak7_form6_c = podatak7
                    podatak8_form6_c = podatak8
                    podatak9_form6_c = podatak9
                    podatak10_form6_c = podatak10
                    podatak11_form6_c = podatak11
                    ' Once this line runs, the field holds one of the five codes the check above
                    ' accepts.
                    podatak12_form6_c = podatak12
                    podatak13_form6_c = podatak13
                    podatak14_form6_c = podatak14
                    podatak15_form6_c = podatak15

                    ' The commit keeps a newly registered ISSObjekt record.
                    acTrans.Commit()
                End If
            End Using

            ' Unlike grupa1, the commit is not followed by explicit Dispose calls, and End Using
            ' disposes the transaction before this dialog is created. A failed TypeOf test above
            ' also reaches this line.
            Dim dialog_form7_g2 As New Form7_g2
            ' Blocks until Form7_g2 closes, and the command ends after that.
            ACApp.ShowModalDialog(dialog_form7_g2)
        ElseIf Result1.Status = PromptStatus.Cancel Then
        ElseIf Result1.Status = PromptStatus.Error Then
        End If
    End Sub

    ''' <summary>
    ''' Same reading and conversion as grupa1, but with no type check. Any block reference that
    ''' carries ISSObjekt data is accepted, and its 15 fields go to the shared module fields before
    ''' frm_P is shown.
    ''' </summary>
    Sub text()
        ' The same locals and "0" defaults. Since text has no type check, fields missing from a
        ' short buffer reach the shared fields as "0".
        Dim podatak1, podatak2, podatak3, podatak4, podatak5, podatak6, podatak7, podatak8, podatak9, podatak10, podatak11, podatak12, podatak13, podatak14, podatak15 As String
        podatak1 = "0"
        podatak2 = "0"
        podatak3 = "0"
        podatak4 = "0"
        podatak5 = "0"
        podatak6 = "0"
        podatak7 = "0"
        podatak8 = "0"
        podatak9 = "0"
        podatak10 = "0"
        podatak11 = "0"
        podatak12 = "0"
        podatak13 = "0"
        podatak14 = "0"
        podatak15 = "0"

        ' Works on the active document, like the other two commands.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' The prompt is generic, since any block carrying ISSObjekt data is accepted.
        Dim Prompt1 As New PromptEntityOptions(vbLf & "Oznacite objekat:")
        Dim ed As Editor = acDoc.Editor
        Prompt1.SetRejectMessage("Niste oznacili dobar objekat:" + vbCrLf)
        Prompt1.AddAllowedClass(GetType(BlockReference), True)
        ' Result1 is late-bound here as in grupa1, so the member calls below resolve at run time.
        Dim Result1 As Object = ed.GetEntity(Prompt1)


        ' Cancel and Error leave the shared fields as they were and show no form.
        If Result1.status = PromptStatus.OK Then
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim EntSelected As Entity = Result1.objectid.getobject(OpenMode.ForWrite)

                If TypeOf EntSelected Is BlockReference Then
                    ' Written for every picked block reference before the XData check, so a pick
                    ' that ends in ponovo_text still changes grupa1_id.
                    grupa1_id = EntSelected.ObjectId

                    Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    ' ISSObjekt is registered only when missing, and the record survives only
                    ' through the commit further down.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' Nothing here is the only case in which this command turns a block down.
                    Dim rb_ent As ResultBuffer = EntSelected.GetXDataForApplication("ISSObjekt")

                    ' With no ISSObjekt data, the transaction is disposed without a commit and
                    ' ponovo_text runs instead of the dialog.
                    If rb_ent Is Nothing Then
                        ' Aborts the transaction, including any RegApp record just added, before
                        ' ponovo_text runs.
                        acRegAppTbl.Dispose()
                        acTrans.Dispose()
                        ponovo_text()
                        ' Exit Sub skips frm_P, so the form shows only for a block that has data.
                        Exit Sub
                    End If

                    ' Starts at 0, so item 0, the application name, is not stored.
                    Dim indeks As Integer
                    For Each tv As TypedValue In rb_ent
                        If indeks = 1 Then
                            podatak1 = tv.Value.ToString
                        End If
                        If indeks = 2 Then
                            podatak2 = tv.Value.ToString
                        End If
                        If indeks = 3 Then
                            podatak3 = tv.Value.ToString
                        End If
                        If indeks = 4 Then
                            podatak4 = tv.Value.ToString
                        End If
                        If indeks = 5 Then
                            podatak5 = tv.Value.ToString
                        End If
                        If indeks = 6 Then
                            podatak6 = tv.Value.ToString
                        End If
                        If indeks = 7 Then
                            podatak7 = tv.Value.ToString
                        End If
                        If indeks = 8 Then
                            podatak8 = tv.Value.ToString
                        End If
                        If indeks = 9 Then
                            podatak9 = tv.Value.ToString
                        End If
                        If indeks = 10 Then
                            podatak10 = tv.Value.ToString
                        End If
                        If indeks = 11 Then
                            podatak11 = tv.Value.ToString
                        End If
                        If indeks = 12 Then
                            podatak12 = tv.Value.ToString
                        End If
                        If indeks = 13 Then
                            podatak13 = tv.Value.ToString
                        End If
                        If indeks = 14 Then
                            podatak14 = tv.Value.ToString
                        End If
                        If indeks = 15 Then
                            podatak15 = tv.Value.ToString
                        End If
                        ' Counting every item keeps field n tied to the n-th stored value.
                        indeks = indeks + 1
                    Next

                    ' Same separator detection as grupa1 and grupa2, with the same fifteen
                    ' replacements.
                    Dim vrednost As Double = 0.6
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak1 = podatak1.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak2 = podatak2.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak3 = podatak3.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak4 = podatak4.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak5 = podatak5.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak6 = podatak6.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak7 = podatak7.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak8 = podatak8.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak9 = podatak9.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak10 = podatak10.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak11 = podatak11.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak12 = podatak12.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak13 = podatak13.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak14 = podatak14.Replace(",", ".")
                    If Mid(vrednost.ToString, 2, 1) = "." Then podatak15 = podatak15.Replace(",", ".")
                    ' Example under a "," culture: "0;0" stays "0;0", while "64.4;28.8" becomes
                    ' "64,4;28,8".
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak1 = podatak1.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak2 = podatak2.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak3 = podatak3.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak4 = podatak4.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak5 = podatak5.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak6 = podatak6.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak7 = podatak7.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak8 = podatak8.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak9 = podatak9.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak10 = podatak10.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak11 = podatak11.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak12 = podatak12.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak13 = podatak13.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak14 = podatak14.Replace(".", ",")
                    If Mid(vrednost.ToString, 2, 1) = "," Then podatak15 = podatak15.Replace(".", ",")

                    ' Field 12 is copied as read, whatever type code it holds.
                    podatak1_form6_c = podatak1
                    podatak2_form6_c = podatak2
                    podatak3_form6_c = podatak3
                    podatak4_form6_c = podatak4
                    podatak5_form6_c = podatak5
                    podatak6_form6_c = podatak6
                    podatak7_form6_c = podatak7
                    podatak8_form6_c = podatak8
                    podatak9_form6_c = podatak9
                    podatak10_form6_c = podatak10
                    podatak11_form6_c = podatak11
                    ' A buffer with fewer than 12 items passes "0" through here, since text does
                    ' not check this field.
                    podatak12_form6_c = podatak12
                    podatak13_form6_c = podatak13
                    podatak14_form6_c = podatak14
                    podatak15_form6_c = podatak15

                    ' Commit keeps a RegApp record added during this call, and the explicit
                    ' Dispose ends the transaction before frm_P is shown.
                    acRegAppTbl.Dispose()
                    acTrans.Commit()
                    acTrans.Dispose()
                End If
            End Using

            ' frm_P is a module field that this method never assigns, so every call shows the same
            ' form instance.
            ACApp.ShowModalDialog(frm_P)
        ElseIf Result1.Status = PromptStatus.Cancel Then
        ElseIf Result1.Status = PromptStatus.Error Then
        End If
    End Sub

#End Region

End Module
