' Moves one row of a palette list up or down and keeps the extended data of the drawing's circles
' in the same row order. Each command swaps the text of columns 1 and 2 between the selected row
' and its neighbour. It then finds every circle that carries ISScad_INFO extended data and swaps
' the same two positions inside each of that circle's eight semicolon-separated fields. ISSCADCOM3
' swaps with the row above (INDEX - 1), and ISSCADCOM4 swaps with the row below (INDEX + 1); apart
' from that the two follow the same steps. The ListView row index is the only link between the
' list and the stored fields, so entry N of every field must belong to row N of the list.
Imports System
Imports System.IO.Ports
Imports System.Math
Imports Microsoft.VisualBasic

Imports CalvoTor

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Imports ADb = Autodesk.AutoCAD.DatabaseServices
Imports AcGe = Autodesk.AutoCAD.Geometry
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports System.Runtime.InteropServices

Imports AcWindows = Autodesk.AutoCAD.Windows
Imports System.Windows
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.PlottingServices
Imports WinForms = System.Windows.Forms

Partial Module Module1_n

    ''' <summary>
    ''' Moves the selected row one place up. Nothing happens while the palette is hidden. When the
    ''' top row (INDEX = 0) is selected or the list has a single row, neither the list nor the
    ''' drawing is changed.
    ''' </summary>
    Public Sub ISSCADCOM3()
        If mypalleteWD.Visible Then


            ' Until the selection has been read, a runtime error does not stop the command;
            ' execution goes on with the next statement. The selection check below depends on this,
            ' since it reads Err.Number instead of catching an exception.
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()

            ' The circles that get rewritten are the ones in whichever document is active when the
            ' command runs.
            Dim acdoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acdb As Database = acdoc.Database
            Dim INDEX As Integer
            Dim a, b, c, d As String

            ' Err.Number is cleared here so that a leftover error from the two calls above is not
            ' mistaken for a failed read of the selection.
            Err.Number = 0
            ' With no row selected, SelectedItems(0) raises an error that Resume Next swallows.
            ' INDEX then stays at 0 and Err.Number becomes non-zero, which the next check uses to
            ' show the message and leave.
            INDEX = mypalleteWD.ListView1.SelectedItems(0).Index
            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", , Naziv_aplikacije)
                Exit Sub
            End If
            ' From here on, errors stop the command again. A field that is too short in the split
            ' below raises an exception instead of being skipped silently.
            On Error GoTo 0

            ' Example: with rows 0, 1 and 2 and row 2 selected, INDEX = 2 passes the test, and the
            ' data of row 2 trades places with row 1. With row 0 selected nothing happens, because
            ' there is no row above it.
            If mypalleteWD.ListView1.Items.Count > 1 And INDEX > 0 Then
                ' Columns 1 and 2 of both rows are saved before either is overwritten. Column 0,
                ' the item text, is never touched, so each row keeps its first-column label and
                ' only its data moves.
                a = mypalleteWD.ListView1.Items(INDEX - 1).SubItems(1).Text
                b = mypalleteWD.ListView1.Items(INDEX - 1).SubItems(2).Text
                c = mypalleteWD.ListView1.Items(INDEX).SubItems(1).Text
                d = mypalleteWD.ListView1.Items(INDEX).SubItems(2).Text
                mypalleteWD.ListView1.Items(INDEX - 1).SubItems(1).Text = c
                mypalleteWD.ListView1.Items(INDEX - 1).SubItems(2).Text = d
                mypalleteWD.ListView1.Items(INDEX).SubItems(1).Text = a
                mypalleteWD.ListView1.Items(INDEX).SubItems(2).Text = b
                ' Focusing the list and selecting the row above lets the selection follow the
                ' moved data. Running the command again therefore moves the same data one more
                ' place up.
                mypalleteWD.ListView1.Focus()
                mypalleteWD.ListView1.Items(INDEX - 1).Selected = True


                ' The document lock is needed to write to the database when the command runs from
                ' a modeless window such as a palette. All circles are updated in one transaction,
                ' so their changes are committed together.
                Using adoc As DocumentLock = acdoc.LockDocument()
                    Using Tra As Transaction = acdb.TransactionManager.StartTransaction
                        Dim acObjIdColl As New ObjectIdCollection
                        Dim aCoreTypValAr(1) As TypedValue
                        ' The filter matches only circles that carry extended data registered
                        ' under ISScad_INFO; no other entity is visited.
                        aCoreTypValAr.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        aCoreTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)
                        Dim aCoreSelFil As SelectionFilter = New SelectionFilter(aCoreTypValAr)
                        ' SelectAll scans the whole drawing without prompting the user. When no
                        ' circle matches, the status is not OK, and the transaction commits with
                        ' no changes.
                        Dim aCorePromptSelRes As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(aCoreSelFil)
                        If aCorePromptSelRes.Status = PromptStatus.OK Then
                            Dim aCoreSelSet As SelectionSet = aCorePromptSelRes.Value
                            acObjIdColl = New ObjectIdCollection(aCoreSelSet.GetObjectIds)

                            For Each acObjId In acObjIdColl
                                ' Each circle is first opened for read, only to fetch its extended
                                ' data.
                                Dim circleEnt As Entity = Tra.GetObject(acObjId, ADb.OpenMode.ForRead)


                                Dim COUNT As Integer = 0
                                Dim rbXdata As ResultBuffer
                                ' Only this application's extended data group is returned. Its
                                ' first value is the application name itself.
                                rbXdata = circleEnt.GetXDataForApplication("ISScad_INFO")


                                ' Disposing the transaction without Commit discards the changes
                                ' already made to earlier circles in this loop, while the palette
                                ' rows stay swapped.
                                If rbXdata Is Nothing Then
                                    Tra.Dispose()
                                    Exit Sub

                                End If

                                Dim RB1 As String = ""
                                Dim RB2 As String = ""
                                Dim RB3 As String = ""
                                Dim RB4 As String = ""
                                Dim RB5 As String = ""
                                Dim RB6 As String = ""
                                Dim RB7 As String = ""
                                Dim RB8 As String = ""

                                ' COUNT 0 is the application name and is skipped, and positions 1
                                ' to 8 go into RB1..RB8. Values after position 8 are not kept, and
                                ' fields missing from a shorter buffer stay as empty strings.
                                For Each trv As TypedValue In rbXdata
                                    If COUNT = 1 Then RB1 = trv.Value.ToString
                                    If COUNT = 2 Then RB2 = trv.Value.ToString
                                    If COUNT = 3 Then RB3 = trv.Value.ToString
                                    If COUNT = 4 Then RB4 = trv.Value.ToString
                                    If COUNT = 5 Then RB5 = trv.Value.ToString
                                    If COUNT = 6 Then RB6 = trv.Value.ToString
                                    If COUNT = 7 Then RB7 = trv.Value.ToString
                                    If COUNT = 8 Then RB8 = trv.Value.ToString


                                    COUNT += 1
                                Next


                                ' Formatting 0.6 under the current culture gives "0.6" or "0,6",
                                ' so the second character shows which decimal separator this
                                ' session uses.
                                Dim brojka As Double = 0.6
                                ' Under a "." culture every comma becomes a dot; for example,
                                ' "2,5;3,1" becomes "2.5;3.1". The ";" between entries is left
                                ' alone.
                                If Mid(brojka.ToString, 2, 1) = "." Then
                                    RB1 = RB1.Replace(",", ".")
                                    RB2 = RB2.Replace(",", ".")
                                    RB3 = RB3.Replace(",", ".")
                                    RB4 = RB4.Replace(",", ".")
                                    RB5 = RB5.Replace(",", ".")
                                    RB6 = RB6.Replace(",", ".")
                                    RB7 = RB7.Replace(",", ".")
                                    RB8 = RB8.Replace(",", ".")
                                End If


                                ' Under a "," culture the reverse happens, so values stored under
                                ' either culture are rewritten with the local separator. If the
                                ' second character is neither, the fields keep their text.
                                If Mid(brojka.ToString, 2, 1) = "," Then
                                    RB1 = RB1.Replace(".", ",")
                                    RB2 = RB2.Replace(".", ",")
                                    RB3 = RB3.Replace(".", ",")
                                    RB4 = RB4.Replace(".", ",")
                                    RB5 = RB5.Replace(".", ",")
                                    RB6 = RB6.Replace(".", ",")
                                    RB7 = RB7.Replace(".", ",")
                                    RB8 = RB8.Replace(".", ",")
                                End If


                                ' The same circle is opened again, this time for write, in the
                                ' same transaction so it can receive the new XData.
                                Dim CIRle1 As DBObject = Tra.GetObject(circleEnt.ObjectId, ADb.OpenMode.ForWrite)


                                ' Extended data can only be attached under a registered
                                ' application name. The name is therefore added to the RegApp
                                ' table if it is missing, and the table is upgraded to write only
                                ' in that case.
                                Dim regAppTbl As RegAppTable = Tra.GetObject(acdb.RegAppTableId, ADb.OpenMode.ForRead)
                                If Not regAppTbl.Has("ISScad_INFO") Then
                                    regAppTbl.UpgradeOpen()
                                    Dim regAppTableRcd As RegAppTableRecord = New RegAppTableRecord()
                                    regAppTableRcd.Name = "ISScad_INFO"
                                    regAppTbl.Add(regAppTableRcd)
                                    Tra.AddNewlyCreatedDBObject(regAppTableRcd, True)
                                End If

                                Dim niz As String()
                                Dim el1, el2 As String
                                ' Each field is a ";" list with one entry per list row, and the
                                ' entry at INDEX trades places with the one at INDEX - 1. Example:
                                ' "A;B;C" with INDEX = 2 becomes "A;C;B". A field with INDEX or
                                ' fewer entries, including an empty field, raises an index error
                                ' here, which stops the command.
                                niz = RB1.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                ' The loop rejoins the entries with ";" in their new order, which
                                ' gives the same text as String.Join(";", niz).
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB1 = niz(i)
                                    Else
                                        RB1 = RB1 & ";" & niz(i)
                                    End If
                                Next
                                ' RB2 through RB8 get the same swap as RB1, so all eight lists
                                ' stay in the same order as the palette rows.
                                niz = RB2.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB2 = niz(i)
                                    Else
                                        RB2 = RB2 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB3.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB3 = niz(i)
                                    Else
                                        RB3 = RB3 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB4.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB4 = niz(i)
                                    Else
                                        RB4 = RB4 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB5.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB5 = niz(i)
                                    Else
                                        RB5 = RB5 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB6.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB6 = niz(i)
                                    Else
                                        RB6 = RB6 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB7.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB7 = niz(i)
                                    Else
                                        RB7 = RB7 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB8.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX - 1)
                                niz(INDEX - 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB8 = niz(i)
                                    Else
                                        RB8 = RB8 & ";" & niz(i)
                                    End If
                                Next

                                ' The new buffer holds 16 values: the application name, the eight
                                ' updated fields, and seven "0" strings at positions 9 to 15.
                                ' Whatever the circle held after its eighth field is replaced by
                                ' those zeros.
                                Dim aCoreResBuf(15) As TypedValue
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 0)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB1), 1)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB2), 2)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB3), 3)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB4), 4)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB5), 5)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB6), 6)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB7), 7)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB8), 8)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)

                                Dim NewrbXdata As New ResultBuffer(aCoreResBuf)
                                ' Assigning XData replaces this application's group on the circle
                                ' with the new buffer.
                                CIRle1.XData = NewrbXdata


                            Next
                        End If
                        ' Commit writes every circle's new data at once. The Using blocks then
                        ' release the transaction and the document lock.
                        Tra.Commit()
                        Tra.Dispose()
                    End Using
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected row one place down, following the same steps as ISSCADCOM3 with INDEX + 1
    ''' in place of INDEX - 1. When the bottom row is selected or the list has a single row, nothing
    ''' is changed.
    ''' </summary>
    Public Sub ISSCADCOM4()
        If mypalleteWD.Visible Then



            ' As in ISSCADCOM3, errors are resumed until the selection has been read, so the
            ' Err.Number test below can detect an empty selection.
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()

            Dim acdoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acdb As Database = acdoc.Database
            Dim INDEX As Integer
            Dim a, b, c, d As String

            ' Cleared so that an error raised by the two setup calls is not taken as a missing
            ' selection.
            Err.Number = 0
            ' With nothing selected this line errors, INDEX stays 0, and the check below shows the
            ' message and exits.
            INDEX = mypalleteWD.ListView1.SelectedItems(0).Index
            If Err.Number <> 0 Then
                MsgBox("Označite etazu u izborniku prije pritiska na alat!", , Naziv_aplikacije)
                Exit Sub
            End If
            ' Error trapping is switched back on, so an index error in the field swaps below stops
            ' the command.
            On Error GoTo 0

            ' Example: with 3 rows, Count - 1 = 2, so rows 0 and 1 can move down and row 2 cannot.
            If mypalleteWD.ListView1.Items.Count > 1 And INDEX < (mypalleteWD.ListView1.Items.Count - 1) Then
                ' The row below is read first, then the two rows exchange columns 1 and 2. Column
                ' 0 stays in place.
                a = mypalleteWD.ListView1.Items(INDEX + 1).SubItems(1).Text
                b = mypalleteWD.ListView1.Items(INDEX + 1).SubItems(2).Text
                c = mypalleteWD.ListView1.Items(INDEX).SubItems(1).Text
                d = mypalleteWD.ListView1.Items(INDEX).SubItems(2).Text
                mypalleteWD.ListView1.Items(INDEX + 1).SubItems(1).Text = c
                mypalleteWD.ListView1.Items(INDEX + 1).SubItems(2).Text = d
                mypalleteWD.ListView1.Items(INDEX).SubItems(1).Text = a
                mypalleteWD.ListView1.Items(INDEX).SubItems(2).Text = b
                ' Selecting the row below keeps the selection on the moved data, so repeated runs
                ' keep moving it down.
                mypalleteWD.ListView1.Focus()
                mypalleteWD.ListView1.Items(INDEX + 1).Selected = True

                ' One lock and one transaction cover every circle, so either all their fields are
                ' rewritten or none are.
                Using adoc As DocumentLock = acdoc.LockDocument()
                    Using Tra As Transaction = acdb.TransactionManager.StartTransaction
                        Dim acObjIdColl As New ObjectIdCollection
                        Dim aCoreTypValAr(1) As TypedValue
                        ' Only circles with ISScad_INFO extended data are returned by this filter.
                        aCoreTypValAr.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        aCoreTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)
                        Dim aCoreSelFil As SelectionFilter = New SelectionFilter(aCoreTypValAr)
                        ' With no matching circle, the status is not OK and the command ends after
                        ' an empty commit.
                        Dim aCorePromptSelRes As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(aCoreSelFil)
                        If aCorePromptSelRes.Status = PromptStatus.OK Then
                            Dim aCoreSelSet As SelectionSet = aCorePromptSelRes.Value
                            acObjIdColl = New ObjectIdCollection(aCoreSelSet.GetObjectIds)

                            For Each acObjId In acObjIdColl
                                Dim circleEnt As Entity = Tra.GetObject(acObjId, ADb.OpenMode.ForRead)


                                Dim COUNT As Integer = 0
                                Dim rbXdata As ResultBuffer
                                ' The first value of this group is the application name, which the
                                ' read loop below skips.
                                rbXdata = circleEnt.GetXDataForApplication("ISScad_INFO")


                                ' Leaving here discards every circle change made earlier in this
                                ' loop, although the list rows have already been swapped.
                                If rbXdata Is Nothing Then
                                    Tra.Dispose()
                                    Exit Sub

                                End If

                                Dim RB1 As String = ""
                                Dim RB2 As String = ""
                                Dim RB3 As String = ""
                                Dim RB4 As String = ""
                                Dim RB5 As String = ""
                                Dim RB6 As String = ""
                                Dim RB7 As String = ""
                                Dim RB8 As String = ""

                                ' Positions 1 to 8 fill RB1..RB8. Anything after the eighth field
                                ' is dropped, and absent fields stay empty.
                                For Each trv As TypedValue In rbXdata
                                    If COUNT = 1 Then RB1 = trv.Value.ToString
                                    If COUNT = 2 Then RB2 = trv.Value.ToString
                                    If COUNT = 3 Then RB3 = trv.Value.ToString
                                    If COUNT = 4 Then RB4 = trv.Value.ToString
                                    If COUNT = 5 Then RB5 = trv.Value.ToString
                                    If COUNT = 6 Then RB6 = trv.Value.ToString
                                    If COUNT = 7 Then RB7 = trv.Value.ToString
                                    If COUNT = 8 Then RB8 = trv.Value.ToString


                                    COUNT += 1
                                Next


                                ' The second character of 0.6 formatted under the current culture
                                ' tells which decimal separator to convert to, as in ISSCADCOM3.
                                Dim brojka As Double = 0.6
                                If Mid(brojka.ToString, 2, 1) = "." Then
                                    RB1 = RB1.Replace(",", ".")
                                    RB2 = RB2.Replace(",", ".")
                                    RB3 = RB3.Replace(",", ".")
                                    RB4 = RB4.Replace(",", ".")
                                    RB5 = RB5.Replace(",", ".")
                                    RB6 = RB6.Replace(",", ".")
                                    RB7 = RB7.Replace(",", ".")
                                    RB8 = RB8.Replace(",", ".")
                                End If


                                ' Under a "," culture dots become commas; for example, "1.25"
                                ' becomes "1,25".
                                If Mid(brojka.ToString, 2, 1) = "," Then
                                    RB1 = RB1.Replace(".", ",")
                                    RB2 = RB2.Replace(".", ",")
                                    RB3 = RB3.Replace(".", ",")
                                    RB4 = RB4.Replace(".", ",")
                                    RB5 = RB5.Replace(".", ",")
                                    RB6 = RB6.Replace(".", ",")
                                    RB7 = RB7.Replace(".", ",")
                                    RB8 = RB8.Replace(".", ",")
                                End If


                                ' Reopened for write in the same transaction so the new XData can
                                ' be assigned.
                                Dim CIRle1 As DBObject = Tra.GetObject(circleEnt.ObjectId, ADb.OpenMode.ForWrite)


                                ' The application name must be registered before XData using it is
                                ' attached, so it is added here when the table lacks it.
                                Dim regAppTbl As RegAppTable = Tra.GetObject(acdb.RegAppTableId, ADb.OpenMode.ForRead)
                                If Not regAppTbl.Has("ISScad_INFO") Then
                                    regAppTbl.UpgradeOpen()
                                    Dim regAppTableRcd As RegAppTableRecord = New RegAppTableRecord()
                                    regAppTableRcd.Name = "ISScad_INFO"
                                    regAppTbl.Add(regAppTableRcd)
                                    Tra.AddNewlyCreatedDBObject(regAppTableRcd, True)
                                End If

                                Dim niz As String()
                                Dim el1, el2 As String
                                ' The entry at INDEX trades places with the one at INDEX + 1.
                                ' Example: "A;B;C" with INDEX = 0 becomes "B;A;C". A field with
                                ' fewer than INDEX + 2 entries raises an index error.
                                niz = RB1.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                ' Rejoins the entries with ";" in their new order.
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB1 = niz(i)
                                    Else
                                        RB1 = RB1 & ";" & niz(i)
                                    End If
                                Next
                                ' RB2 through RB8 are swapped the same way, keeping every field in
                                ' step with the list rows.
                                niz = RB2.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB2 = niz(i)
                                    Else
                                        RB2 = RB2 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB3.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB3 = niz(i)
                                    Else
                                        RB3 = RB3 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB4.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB4 = niz(i)
                                    Else
                                        RB4 = RB4 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB5.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB5 = niz(i)
                                    Else
                                        RB5 = RB5 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB6.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB6 = niz(i)
                                    Else
                                        RB6 = RB6 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB7.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB7 = niz(i)
                                    Else
                                        RB7 = RB7 & ";" & niz(i)
                                    End If
                                Next
                                niz = RB8.Split(";")
                                el1 = niz(INDEX)
                                el2 = niz(INDEX + 1)
                                niz(INDEX + 1) = el1
                                niz(INDEX) = el2
                                For i As Integer = 0 To UBound(niz, 1)
                                    If i = 0 Then
                                        RB8 = niz(i)
                                    Else
                                        RB8 = RB8 & ";" & niz(i)
                                    End If
                                Next

                                ' Sixteen values are written: the name, the eight fields, and
                                ' seven "0" strings at positions 9 to 15.
                                Dim aCoreResBuf(15) As TypedValue
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 0)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB1), 1)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB2), 2)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB3), 3)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB4), 4)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB5), 5)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB6), 6)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB7), 7)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, RB8), 8)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                                aCoreResBuf.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)

                                Dim NewrbXdata As New ResultBuffer(aCoreResBuf)
                                ' The circle's ISScad_INFO group is replaced by the new buffer.
                                CIRle1.XData = NewrbXdata


                            Next
                        End If
                        ' Committing saves all rewritten circles together; the Using blocks then
                        ' end the transaction and release the lock.
                        Tra.Commit()
                        Tra.Dispose()
                    End Using
                End Using

            End If
        End If
    End Sub

End Module
