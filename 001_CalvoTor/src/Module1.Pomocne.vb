' Helpers for an AutoCAD plug-in. They draw a line between two picked points, write extended data
' (xdata) onto an entity under a registered application name, and count entities that carry
' "ISSObjekt" xdata. They also send a notification mail, check a license against a web service
' using two keys in turn, and size images for buttons. Each drawing change opens a transaction,
' gets the table it needs, adds the new objects to the transaction and commits. broj_objekta_ISS
' counts what XDATA_upisi_u_objekt writes when that method is called with "ISSObjekt" as its first
' value. ResourceBitmapLoader always hands back a fresh Bitmap, whether the resource is stored as
' an image or as bytes.
Imports System.Resources
Imports Microsoft.VisualBasic.CompilerServices
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports ISSdllv17.clsMetKriv
Imports Newtonsoft.Json
Imports System.IO.Ports
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Colors
Imports System.Net.Mail


Partial Public Module Module1

    ''' <summary>
    ''' Asks for two points and appends a Line between them to model space, with Z forced to 0 so
    ''' the line lies in the XY plane; for example, picks (10,5,3) and (20,5,7) give a line from
    ''' (10,5,0) to (20,5,0). Cancelling either prompt leaves the drawing unchanged.
    ''' </summary>
    Public Sub linija()
        'Za crtanje linije
        Dim dok As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim baza As Database = dok.Database
        Dim tablica_simbola_blokova As BlockTable
        Dim opt As PromptPointOptions = New PromptPointOptions("")
        opt.Message = vbLf & "Oznaci prvu tocku: "
        Dim result As PromptPointResult = dok.Editor.GetPoint(opt)
        Dim tmp As Point3d = result.Value
        Dim T1 As New Point3d(tmp.X, tmp.Y, 0)
        If result.Status <> PromptStatus.OK Then Exit Sub
        opt.Message = vbLf & "Oznaci drugu tocku: "
        ' Using the first point as the base point makes the second prompt show a rubber-band line
        ' from T1.
        opt.UseBasePoint = True
        opt.BasePoint = T1
        Dim result2 As PromptPointResult = dok.Editor.GetPoint(opt)
        tmp = result2.Value
        Dim T2 As New Point3d(tmp.X, tmp.Y, 0)
        If result2.Status <> PromptStatus.OK Then Exit Sub

        Using transakcija As Transaction = baza.TransactionManager.StartTransaction()

            tablica_simbola_blokova = transakcija.GetObject(baza.BlockTableId, OpenMode.ForRead)
            ' Model space is opened for write because AppendEntity changes it, while the block
            ' table is only read to find it.
            Dim tablica_model_space As BlockTableRecord = transakcija.GetObject(tablica_simbola_blokova(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim nova_linija As New Line(T1, T2)

            ' Gives the line the drawing's current layer, color and linetype before it is added.
            nova_linija.SetDatabaseDefaults(baza)
            nova_linija.Visible = True
            tablica_model_space.AppendEntity(nova_linija)
            ' Registers the new entity with the transaction so that the commit keeps it.
            transakcija.AddNewlyCreatedDBObject(nova_linija, True)
            ' Without this commit, ending the transaction would abort it and the line would not be
            ' added.
            transakcija.Commit()
            transakcija.Dispose()

        End Using
    End Sub

    ''' <summary>
    ''' Sends tekstporuke as the body of a message with a fixed subject and recipient, over SMTP on
    ''' port 587 with SSL.
    ''' </summary>
    Public Sub slati_mail(ByVal tekstporuke As String)
        ' Any error, such as a failed connection or login, moves on to the next statement, so the
        ' caller gets no report of a failed send.
        On Error Resume Next
        'Slanje maila o aktivaciji
        Dim Smtp_Server As New SmtpClient
        Dim e_mail As New MailMessage()
        Smtp_Server.Credentials = New Net.NetworkCredential("xyz@gmail.com", "password")
        Smtp_Server.Port = 587
        Smtp_Server.Host = "smtp.gmail.com"
        Smtp_Server.EnableSsl = True

        e_mail = New MailMessage()
        Dim adresa As String = "activation@mail.example"
        e_mail.From = New MailAddress("activation@mail.example", "Aktivacija ISS", System.Text.Encoding.UTF8)
        e_mail.To.Add(adresa)
        e_mail.Subject = "Aktivacija ISS"
        e_mail.Body = tekstporuke
        ' Asks the server to notify the sender only when delivery fails.
        e_mail.DeliveryNotificationOptions = DeliveryNotificationOptions.OnFailure

        Smtp_Server.Send(e_mail)
        e_mail.Dispose()
    End Sub

    ''' <summary>
    ''' Returns how many entities in the active drawing have xdata under the "ISSObjekt" application
    ''' name, or 0 when the selection finds nothing or is not OK.
    ''' </summary>
    Function broj_objekta_ISS()
        'broji broj objekata na raport
        Dim typedValues(0) As TypedValue
        ' Filtering on the xdata application-name code matches any entity that has a group for
        ' that application, whatever its values are.
        typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "ISSObjekt"), 0)
        Dim filter As SelectionFilter = New SelectionFilter(typedValues)
        Dim psr As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter)
        If psr.Status = PromptStatus.OK Then
            Return psr.Value.Count
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Stores sixteen values on one entity: podatak0 as the xdata application name and podatak1 to
    ''' podatak15 as ASCII strings. Assigning XData replaces whatever was stored under that
    ''' application name. It returns True once committed, and exceptions reach the caller.
    ''' </summary>
    Function XDATA_upisi_u_objekt(ByVal ID_objekta As ObjectId, ByVal podatak0 As String, ByVal podatak1 As String, ByVal podatak2 As String, ByVal podatak3 As String, ByVal podatak4 As String, ByVal podatak5 As String, ByVal podatak6 As String, ByVal podatak7 As String, ByVal podatak8 As String, ByVal podatak9 As String, ByVal podatak10 As String, ByVal podatak11 As String, ByVal podatak12 As String, ByVal podatak13 As String, ByVal podatak14 As String, ByVal podatak15 As String)
        'Upisivanje Xdata dijela da drawing database
        Dim dok As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim baza As Database = dok.Database
        ' The document lock lets the database be changed when this is called from outside a
        ' command, for example from a form.
        Using lock As DocumentLock = dok.LockDocument
            Using transakcija As Transaction = baza.TransactionManager.StartTransaction
                'izmjene u bazi lock-a, samo jednoga usera za ovog drawinga
                Dim tablica_simbola_blokova As BlockTable
                tablica_simbola_blokova = transakcija.GetObject(baza.BlockTableId, OpenMode.ForRead)
                Dim brojobjobjekta As DBObject
                brojobjobjekta = transakcija.GetObject(ID_objekta, OpenMode.ForWrite)

                'Dodaj kodnu listu u Registered applications ako ne postoji
                Dim tablicaregapp As RegAppTable = transakcija.GetObject(baza.RegAppTableId, OpenMode.ForRead)
                ' AutoCAD rejects xdata whose application name is not in the RegAppTable, so the
                ' name is registered on first use; UpgradeOpen switches the table to write only in
                ' that case.
                If tablicaregapp.Has(podatak0) = False Then
                    tablicaregapp.UpgradeOpen()
                    Dim tablicaregapptrans As New RegAppTableRecord
                    tablicaregapptrans.Name = podatak0
                    tablicaregapp.Add(tablicaregapptrans)
                    transakcija.AddNewlyCreatedDBObject(tablicaregapptrans, True)
                End If

                ' Index 0 must hold the application name, because an xdata group starts with that
                ' name and its values follow it.
                Dim typedValues(15) As TypedValue
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), podatak0), 0)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak1), 1)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak2), 2)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak3), 3)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak4), 4)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak5), 5)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak6), 6)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak7), 7)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak8), 8)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak9), 9)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak10), 10)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak11), 11)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak12), 12)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak13), 13)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak14), 14)
                typedValues.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), podatak15), 15)

                Dim zapisi As New ResultBuffer(typedValues)
                'postavi xdata na objekt  na index 0

                brojobjobjekta.XData = zapisi
                transakcija.Commit()
                tablicaregapp.Dispose()
                zapisi.Dispose()
                transakcija.Dispose()
            End Using
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Queries the license server with the key from ISSdllv17.racunanje_bc1 and, if no license
    ''' comes back, repeats the query with GetDriveSerialNumber. It returns "0" when either answer
    ''' holds at least one LicenseInfo and "XXX" when neither does. Network and JSON errors
    ''' propagate to the caller.
    ''' </summary>
    Function prov_lic() As String

        Dim aktStringCloud As String

        Err.Number = 0

        aktStringCloud = ISSdllv17.racunanje_bc1()

        Dim emailFilter As String = POM_SERVER_EMAIL
        Dim productNameFilter As String = "isscad"

        ' The URL is POM_SERVER_TEKST, then the key, then "/isscad?emailFilter=" and
        ' POM_SERVER_EMAIL.
        Dim url1 = New Uri(POM_SERVER_TEKST & aktStringCloud & "/" & productNameFilter & "?emailFilter=" & emailFilter)

        ' Set the WebClient to use UTF8 encoding
        Dim wc = New WebClient() With {.Encoding = Encoding.UTF8}

        ' Add the Accept header to request JSON data
        wc.Headers.Add("Accept: application/json")

        ' Download the filtered license information using the GET method
        Dim filteredJsonContent = wc.DownloadString(url1)

        ' Deserialize the filtered JSON data into an array of LicenseInfo objects
        Dim filteredLicenses = JsonConvert.DeserializeObject(Of LicenseInfo())(filteredJsonContent)

        ' Get the total number of licenses after filtering
        Dim numLicenses = filteredLicenses.Length

        ' Any non-empty array counts as licensed; the fields of the returned LicenseInfo objects
        ' are not inspected.
        If numLicenses >= 1 Then
            ' Do something if there are one or more licenses that match the criteria
            Return "0"
        Else
            ' Do something if there are no licenses that match the criteria

            'ovdje probaj matching sa serijskim brojem

            'serijski broj
            aktStringCloud = GetDriveSerialNumber()

            ' Same request as the first one, with the second key in the key position.
            Dim url = New Uri(POM_SERVER_TEKST & aktStringCloud & "/" & productNameFilter & "?emailFilter=" & emailFilter)

            ' Set the WebClient to use UTF8 encoding
            Dim wc2 = New WebClient() With {.Encoding = Encoding.UTF8}

            ' Add the Accept header to request JSON data
            wc2.Headers.Add("Accept: application/json")

            ' Download the filtered license information using the GET method
            Dim filteredJsonContent2 = wc2.DownloadString(url)

            ' Deserialize the filtered JSON data into an array of LicenseInfo objects
            Dim filteredLicenses2 = JsonConvert.DeserializeObject(Of LicenseInfo())(filteredJsonContent2)

            ' Get the total number of licenses after filtering
            Dim numLicenses2 = filteredLicenses2.Length

            ' Reached only after the first key found nothing, so "XXX" means both lookups came
            ' back empty.
            If numLicenses2 >= 1 Then
                ' Do something if there are one or more licenses that match the criteria
                Return "0"
            Else
                ' Do something if there are no licenses that match the criteria
                Return "XXX"
            End If


        End If

    End Function

    ''' <summary>
    ''' Gives prov_lic its fallback key, which is whatever LicencaHelper.RegistracijskiBroj returns.
    ''' </summary>
    Function GetDriveSerialNumber() As String
        Dim serialnumber As String
        serialnumber = LicencaHelper.RegistracijskiBroj()
        Return serialnumber
    End Function



    ''' <summary>
    ''' Returns a square copy of the image whose side is the button height minus padding, without
    ''' keeping the aspect ratio; a 50-pixel-high button with the default padding of 30 gives a
    ''' 20×20 bitmap. When the height is not above the padding, the size is zero or negative and the
    ''' Bitmap constructor throws.
    ''' </summary>
    Function ResizeImageForButton(ByVal original As Image, ByVal button As Button, Optional ByVal padding As Integer = 30) As Image
        ' Ensure parameters are valid
        If original Is Nothing OrElse button Is Nothing Then Return Nothing

        Dim newHeight = button.Height - padding
        Dim newWidth = newHeight

        ' Resize the image to the new dimensions
        Return New Bitmap(original, New Size(newWidth, newHeight))
    End Function

End Module

Friend Module ResourceBitmapLoader
    ''' <summary>
    ''' Accepts a resource stored either as a Bitmap or as encoded image bytes, and in both cases
    ''' returns a new Bitmap that the caller owns and should dispose, separate from the
    ''' ResourceManager's object.
    ''' </summary>
    Friend Function LoadBitmap(ByVal manager As ResourceManager, ByVal resourceName As String) As Bitmap

        Dim resourceObject = manager.GetObject(resourceName)
        Dim bmp = TryCast(resourceObject, Bitmap)
        If bmp IsNot Nothing Then Return New Bitmap(bmp)

        Dim data = TryCast(resourceObject, Byte())
        If data Is Nothing Then
            ' Any other resource type, or a missing resource, raises an exception that names the
            ' resource and its actual type.
            Throw New MissingManifestResourceException("Missing or unsupported bitmap resource: " & resourceName & "; actual type: " & If(resourceObject Is Nothing, "Nothing", resourceObject.GetType().FullName))
        End If

        ' GDI+ needs the source stream for as long as a Bitmap built from it is alive, so the
        ' image is copied into a new Bitmap before the stream and tmp are disposed.
        Using stream = New MemoryStream(data, False)
            Using tmp = New Bitmap(stream)
                Return New Bitmap(tmp)
            End Using
        End Using
    End Function
End Module
