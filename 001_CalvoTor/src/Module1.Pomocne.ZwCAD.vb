' Collects helper routines for the ZwCAD plug-in: drawing a line from two picked points, counting
' and tagging entities with "ISSObjekt" XData, checking a licence against a web service, and
' sizing button images. XDATA_upisi_u_objekt writes the sixteen-slot XData layout that the tooltip
' handler reads by index. Each drawing routine opens its own transaction on the active document.
' prov_lic queries the same server endpoint twice, first with one identifier and then with the
' value from GetDriveSerialNumber, before giving up.
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.ApplicationServices

Partial Public Module Module1


    ''' <summary>
    ''' Draws one line in model space between two picked points and does nothing if either prompt is
    ''' cancelled.
    ''' </summary>
    Public Sub linija()

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acBlkTbl As BlockTable 'Block table
        Dim p As Point3d
        Dim pi As Point3d
        Dim pf As Point3d

        'Biranje prve tocke
        Dim opt As PromptPointOptions = New PromptPointOptions("")
        opt.Message = vbLf & "Oznaci prvu tocku: "
        Dim res As PromptPointResult = acDoc.Editor.GetPoint(opt)
        p = res.Value
        ' Z is forced to 0 so the line always lies in the XY plane, whatever elevation the picked
        ' point has.
        pi = New Point3d(p.X, p.Y, 0)

        'Biranje druge tocke
        If res.Status = PromptStatus.OK Then 'if a point was picked then...

            opt.Message = vbLf & "Oznaci drugu tocku: "
            ' Using the first point as base point gives the user a rubber-band line from it while
            ' picking the second.
            opt.UseBasePoint = True
            opt.BasePoint = pi
            res = acDoc.Editor.GetPoint(opt)

            p = res.Value
            pf = New Point3d(p.X, p.Y, 0)

            If res.Status = PromptStatus.OK Then
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId,
                                         OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                               OpenMode.ForWrite)

                    Dim acLine As Line = New Line(pi, pf)
                    acLine.SetDatabaseDefaults(acCurDb)

                    acLine.Visible = True

                    acBlkTblRec.AppendEntity(acLine)
                    acTrans.AddNewlyCreatedDBObject(acLine, True)

                    acTrans.Commit()

                    acTrans.Dispose()

                End Using

            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts every entity in the drawing that carries XData for "ISSObjekt"; SelectAll with the
    ''' DXF 1001 filter needs no user input.
    ''' </summary>
    Public Function broj_objekta_ISS()

        'dohvat svih objekata ISSObjekt

        ' Build filter list so that only ISSObjekt entities are selected
        Dim filList(0) As TypedValue
        filList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)

        Dim filter As SelectionFilter = New SelectionFilter(filList)

        ' Request for objects to be selected in the drawing area
        Dim lay_objekta As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)

        'Broj objekata
        If lay_objekta.Status = PromptStatus.OK Then
            ' A status other than OK, including an empty selection, yields 0 rather than an error.
            Return lay_objekta.Value.Count
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Stores sixteen strings as XData on the given object: podatak0 is the registered application
    ''' name and podatak1 to podatak15 become ASCII string entries.
    ''' </summary>
    Public Function XDATA_upisi_u_objekt(ByVal ID_objekta As ObjectId, ByVal podatak0 As String, ByVal podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String, ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String, ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String, ByVal podatak10 As String, ByVal podatak11 As String, ByVal podatak12 As String, ByVal podatak13 As String, ByVal podatak14 As String, ByVal podatak15 As String)

        'Podatak0=Naziv_app

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' The document is locked because the routine may be called outside a command context.
        Using acDoc.LockDocument()

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                Dim acEnt As DBObject = acTrans.GetObject(ID_objekta, OpenMode.ForWrite)

                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId,
                                OpenMode.ForRead)

                ' XData can only be attached for a registered application, so the name is added to
                ' the RegApp table first if it is missing.
                If Not acRegAppTbl.Has(podatak0) Then

                    ' The table was opened for read; UpgradeOpen switches it to write only when a
                    ' new record is actually needed.
                    acRegAppTbl.UpgradeOpen()

                    Dim acRegAppTblRec As New RegAppTableRecord

                    acRegAppTblRec.Name = podatak0

                    acRegAppTbl.Add(acRegAppTblRec)

                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                End If

                ' The slot order matters: the tooltip handler reads indexes 1, 7, 9, 11 and 15 of
                ' this array by position.
                Dim xData(15) As TypedValue
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, podatak0), 0)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak1), 1)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak2), 2)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak3), 3)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak4), 4)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak5), 5)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak6), 6)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak7), 7)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak8), 8)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak9), 9)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak10), 10)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak11), 11)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak12), 12)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak13), 13)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak14), 14)
                xData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak15), 15)



                Dim rb As New ResultBuffer(xData)

                acEnt.XData = rb

                'Commit the transaction
                acTrans.Commit()

                acRegAppTbl.Dispose()

                rb.Dispose()

                acTrans.Dispose()

            End Using
        End Using
        ' True is returned whenever no exception was thrown.
        Return True

    End Function

    ''' <summary>
    ''' Returns "0" when the licence server lists at least one entry for either identifier,
    ''' otherwise "XXX".
    ''' </summary>
    Public Function prov_lic() As String
        Dim BCI As String
        Dim users As LicenseInfo()
        ' Resets the legacy Err object before the checks run.
        Err.Number = 0

        Dim bc_read As String = ISSdllv17.racunanje_bc1()
        BCI = bc_read

        Dim selectedEmail = POM_SERVER_EMAIL  ' primjer
        Dim product = "isscad"


        ' The URL is the server prefix, then the identifier, then "/isscad", then an emailFilter
        ' query with the configured address.
        Dim apiUrl As New Uri(POM_SERVER_TEKST & BCI & "/" & product & "?emailFilter=" & selectedEmail)

        Dim client As New WebClient() With {.Encoding = Encoding.UTF8}
        client.Headers.Add("Accept: application/json")
        Dim json = client.DownloadString(apiUrl)
        ' The response must be a JSON array of LicenseInfo objects; an empty array means no
        ' licence for this identifier.
        users = JsonConvert.DeserializeObject(Of LicenseInfo())(json)

        ' Provjera: mora postojati barem jedan objekt
        If users.Length >= 1 Then
            prov_lic = "0"
        Else
            ' Zamijena sa MAC provjerom
            Dim MACI As String
            ' The fallback query uses the same endpoint, with the identifier taken from
            ' GetDriveSerialNumber instead.
            MACI = GetDriveSerialNumber()

            Dim selectedEmail1 = POM_SERVER_EMAIL  ' primjer
            Dim product1 = "isscad"
            Dim apiUrl1 As New Uri(POM_SERVER_TEKST & MACI & "/" & product1 & "?emailFilter=" & selectedEmail1)
            Dim users1 As LicenseInfo()
            Dim client1 As New WebClient() With {.Encoding = Encoding.UTF8}
            client1.Headers.Add("Accept: application/json")
            Dim json1 = client1.DownloadString(apiUrl1)
            users1 = JsonConvert.DeserializeObject(Of LicenseInfo())(json1)

            If users1.Length >= 1 Then
                prov_lic = "0"
            Else
                prov_lic = "XXX"
            End If
        End If
    End Function

    ''' <summary>
    ''' Simply returns LicencaHelper.RegistracijskiBroj(); prov_lic uses it as the second licence
    ''' identifier.
    ''' </summary>
    Public Function GetDriveSerialNumber() As String

        Dim serial As String
        serial = LicencaHelper.RegistracijskiBroj()
        Return serial

    End Function

    ''' <summary>
    ''' Produces a square image whose side equals the button height minus padding, e.g. height 60
    ''' with the default padding 30 gives 30×30; it returns Nothing when either argument is Nothing.
    ''' </summary>
    Public Function ResizeImageForButton(original As Image,
                                         button As Button,
                                         Optional padding As Integer = 30) As Image
        If original Is Nothing OrElse button Is Nothing Then Return Nothing

        Dim targetH As Integer = button.Height - padding
        Dim targetW As Integer = targetH

        ' The Bitmap constructor scales the original into the new size, ignoring its aspect ratio.
        Return New Bitmap(original, New Size(targetW, targetH))
    End Function


End Module
