' Inserts pipe-fitting blocks into the active AutoCAD drawing, sets the height of picked fitting
' blocks along a falling slope, checks a license against a web service, and scales images for
' buttons. ubaci_objekt reads the chosen profile from the palette list, normalizes it into a size
' suffix, and passes block file names to crtaj_blok, crtaj_spojnicu or crtaj_cijev for each
' palette button that is in the active state. It stores the stripped profile in PROFIL_PUBLIC and
' reads the object base names from IME_OBJEKTA_3D and IME_OBJEKTA_3D_2. postavljanje_na_visinu
' chains picks, so each picked block's height depends on the block picked before it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Net
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Internal

Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.Colors
Imports autocad = Autodesk.AutoCAD.ApplicationServices.Application
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Newtonsoft.Json
Imports CalvoTor
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports acadApp2 = Autodesk.AutoCAD.ApplicationServices.Application

Partial Module Module1_n


    ' !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    ' !!!!!! sve komande nalaze se u Module1 !!!
    ' !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    Public Sub ubaci_objekt()
        ' With Resume Next, a failing step, such as Right on a profile text shorter than three
        ' characters or a failing crtaj_blok call, is skipped and the next line runs.
        On Error Resume Next
        Dim profil As String

        ' Fallback used when no list row is highlighted.
        profil = "DN 110"
        ' Rows whose first cell is not the plain window colour count as selected. If several are
        ' selected, the last one in list order wins.
        For i As Integer = 0 To mypalleteWD.ListView2.Items.Count - 1
            If Not mypalleteWD.ListView2.Items(i).SubItems(0).BackColor = Drawing.SystemColors.Window Then
                profil = mypalleteWD.ListView2.Items(i).SubItems(0).Text
            End If
        Next
        Dim profil_long As String
        ' Drops the first three characters, so "DN 110" becomes "110" and "DN 110/75" becomes
        ' "110/75".
        profil = Right(profil, profil.Length - 3)
        ' The stripped profile is shared through a module-level variable before any size mapping
        ' is applied.
        PROFIL_PUBLIC = profil
        profil_long = profil
        ' The If lines run in order, and each target size maps to itself further down, so a value
        ' is changed only once. For example, 70 becomes 75, which the later 75 line keeps. Sizes
        ' that are not listed pass through unchanged.
        If InStr(1, profil, "/") = 0 Then
            profil_long = profil
            If profil_long = "32" Then profil_long = "32"
            If profil_long = "50" Then profil_long = "50"
            If profil_long = "56" Then profil_long = "50"
            If profil_long = "70" Then profil_long = "75"
            If profil_long = "75" Then profil_long = "75"
            If profil_long = "80" Then profil_long = "75"
            If profil_long = "100" Then profil_long = "110"
            If profil_long = "110" Then profil_long = "110"
            If profil_long = "125" Then profil_long = "125"
            If profil_long = "150" Then profil_long = "160"
            If profil_long = "160" Then profil_long = "160"
            If profil_long = "200" Then profil_long = "200"
            If profil_long = "250" Then profil_long = "250"

        Else
            ' A profile such as "110/75" holds two sizes. Only the first two parts are mapped and
            ' used, and any further parts are ignored.
            Dim m_List As New Generic.List(Of String)
            Dim values As String() = profil.Split("/"c)
            For Each s As String In values
                m_List.Add(s)
            Next
            If m_List(0) = "32" Then m_List(0) = "32"
            If m_List(0) = "50" Then m_List(0) = "50"
            If m_List(0) = "56" Then m_List(0) = "50"
            If m_List(0) = "70" Then m_List(0) = "75"
            If m_List(0) = "75" Then m_List(0) = "75"
            If m_List(0) = "80" Then m_List(0) = "75"
            If m_List(0) = "100" Then m_List(0) = "110"
            If m_List(0) = "110" Then m_List(0) = "110"
            If m_List(0) = "125" Then m_List(0) = "125"
            If m_List(0) = "150" Then m_List(0) = "160"
            If m_List(0) = "160" Then m_List(0) = "160"
            If m_List(0) = "200" Then m_List(0) = "200"
            If m_List(0) = "250" Then m_List(0) = "250"

            ' The same mapping as for the first size. For example, "150/56" ends up as "160_50".
            If m_List(1) = "32" Then m_List(1) = "32"
            If m_List(1) = "50" Then m_List(1) = "50"
            If m_List(1) = "56" Then m_List(1) = "50"
            If m_List(1) = "70" Then m_List(1) = "75"
            If m_List(1) = "75" Then m_List(1) = "75"
            If m_List(1) = "80" Then m_List(1) = "75"
            If m_List(1) = "100" Then m_List(1) = "110"
            If m_List(1) = "110" Then m_List(1) = "110"
            If m_List(1) = "125" Then m_List(1) = "125"
            If m_List(1) = "150" Then m_List(1) = "160"
            If m_List(1) = "160" Then m_List(1) = "160"
            If m_List(1) = "200" Then m_List(1) = "200"
            If m_List(1) = "250" Then m_List(1) = "250"
            ' An underscore joins the two sizes, so the block file name for a reduction reads like
            ' name_110_75.dwg.
            profil_long = m_List(0) & "_" & m_List(1)
        End If



        Dim imeObj_1 As String
        Dim imeObj_2 As String
        ' The horizontal base name is read once here. The vertical name is read again inside each
        ' branch that needs it.
        imeObj_1 = IME_OBJEKTA_3D

        ' Moves keyboard focus from the palette to the drawing so that the insertion prompts reach
        ' the editor.
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

        ' Called before any block is inserted.
        lejer()
        ' A button whose UseVisualStyleBackColor is False is treated as active. Every active
        ' button in this run triggers the insertion of the horizontal variant (CheckBox1) and the
        ' vertical variant (CheckBox2). If several buttons are active, the same blocks are
        ' inserted once per active button.
        If (mypalleteWD.Button34.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If

        If (mypalleteWD.Button39.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If


        If (mypalleteWD.Button36.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If
        If (mypalleteWD.Button41.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If

        If (mypalleteWD.Button35.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If

        If (mypalleteWD.Button40.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If
        If (mypalleteWD.Button44.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If
        If (mypalleteWD.Button45.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If
        If (mypalleteWD.Button42.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If
        If (mypalleteWD.Button43.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 + "_" + profil_long + ".dwg", "Horizontalni_objekti")
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                imeObj_2 = IME_OBJEKTA_3D_2
                crtaj_blok(imeObj_2 + "_" + profil_long + ".dwg", "Vertikalni_objekti")
            End If
        End If
        'ovdje ajmo Button48 Za reducir 

        If (mypalleteWD.Button48.UseVisualStyleBackColor = False) Then
            ' The Button48 block uses the plain base name with no size suffix, and there is no
            ' vertical variant.
            If mypalleteWD.CheckBox1.Checked = True Then
                crtaj_blok(imeObj_1 & ".dwg", "Horizontalni_objekti")
            End If
        End If
        'ovdje ajmo Button49 Za spojnicu 
        If (mypalleteWD.Button49.UseVisualStyleBackColor = False) Then

            ' Connectors and full pipes get the normalized size text, not a file name, and they
            ' ignore both check boxes.
            crtaj_spojnicu(profil_long)
        End If
        'dodano 8.6.2022. za isscad 24.5. punu cijev
        If (mypalleteWD.Button50.UseVisualStyleBackColor = False) Then

            ' The full pipe uses the same size text as the connector, in the underscore form for
            ' reductions.
            crtaj_cijev(profil_long)
        End If

    End Sub
    ''' <summary>
    ''' Repeatedly asks the user to pick fitting blocks. The first pick sets the reference point and
    ''' height. Each later pick is lowered below the previous block in proportion to its horizontal
    ''' distance from it and then becomes the new reference. The loop ends on cancel, on error, or
    ''' when a picked block has no ISSObjekt3D xdata.
    ''' </summary>
    Public Sub postavljanje_na_visinu()


        ' The slope factor comes from the palette and is read again on every pick, so a change
        ' made during the command applies to the next block.
        Dim padF As Double = mypalleteWD.NumericUpDown5.Value
        Dim visinaCijevi As Double
        Dim visinaGdjeJe As Double = 0
        Dim donjaTacka As Point3d
        Dim dwg As Autodesk.AutoCAD.ApplicationServices.Document = acadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = dwg.Database
        ' Counts the picks, and only the first pick is treated as the reference.
        Dim brojac As Integer = 0

        Do
            brojac = brojac + 1
            Dim opt As PromptEntityOptions = _
           New PromptEntityOptions(vbLf & "Oznacite objekat:")
            opt.SetRejectMessage("Niste oznacili dobar objekat:" + vbCrLf)
            ' True also accepts classes derived from BlockReference.
            opt.AddAllowedClass(GetType(BlockReference), True)

            ' Blocks until the user picks an entity or cancels.
            Dim en = dwg.Editor.GetEntity(opt)
            If en.status = PromptStatus.OK Then
                ' ovo promijenjeno jer padF se ne dovende nego se pritisne dugme 
                padF = mypalleteWD.NumericUpDown5.Value

                Using tr As Transaction =
                      db.TransactionManager.StartTransaction
                    ' ObjectId.GetObject opens the entity through the top transaction, which is
                    ' the one started just above, so the Commit below saves the new position.
                    Dim ent As Entity = CType(en.objectid.getobject(OpenMode.ForWrite), Entity)

                    If TypeOf ent Is BlockReference Then
                        Dim acBlkRef As BlockReference
                        acBlkRef = DirectCast(ent, BlockReference)

                        Dim rat As RegAppTable = CType(tr.GetObject(db.RegAppTableId,
                    OpenMode.ForRead), RegAppTable)
                        ' The application name must be registered in the drawing before xdata can
                        ' be read or attached under it, so it is added when missing.
                        If Not rat.Has("ISSObjekt3D") Then
                            rat.UpgradeOpen()

                            'Create a new RegAppTableRecord called "ISSObjekt3D"
                            Dim ratr As RegAppTableRecord = New RegAppTableRecord()
                            ratr.Name = "ISSObjekt3D"

                            'Add the new RegAppTableRecord to the RegAppTable
                            'and inform the transaction of the new object
                            rat.Add(ratr)
                            tr.AddNewlyCreatedDBObject(ratr, True)
                        End If

                        ' Blocks with no xdata under this application name are not fittings of
                        ' this tool, and the whole command ends at the first such block.
                        Dim rb As ResultBuffer = ent.GetXDataForApplication("ISSObjekt3D")
                        If rb Is Nothing Then
                            rat.Dispose()
                            tr.Dispose()
                            Exit Sub


                        End If
                        ' ovo promijenio smjer je maknut zato sto ce ici dinamicki u smjeru koji se uhvati 
                        If (brojac = 1) Then
                            'uzme se pozicija od kojeg se kotira
                            visinaGdjeJe = acBlkRef.Position.Z
                            donjaTacka = acBlkRef.Position
                        Else
                            ' Only the X and Y offsets count, so the distance is horizontal. For
                            ' example, a block 300 across and 400 up from the previous one is 500
                            ' away.
                            Dim razlikaX As Decimal = Math.Pow(donjaTacka.X - acBlkRef.Position.X, 2)
                            Dim razlikaY As Decimal = Math.Pow(donjaTacka.Y - acBlkRef.Position.Y, 2)

                            Dim duzina As Decimal = Math.Sqrt(razlikaX + razlikaY)
                            ' Continuing that example, 500 drawing units become 5. With a slope
                            ' factor of 2 and a previous height of 100, the new Z is 100 - 5 * 2 =
                            ' 90.
                            duzina = duzina * 0.01
                            visinaCijevi = visinaGdjeJe - duzina * padF
                            acBlkRef.Position = (New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, visinaCijevi))
                            visinaGdjeJe = acBlkRef.Position.Z
                            ' The block just moved becomes the reference, so the drop accumulates
                            ' along the chain of picks, not from the first block.
                            donjaTacka = acBlkRef.Position

                        End If


                        ' The transaction is committed on the first pick as well, where only the
                        ' reference is recorded and nothing is moved.
                        tr.Commit()
                        tr.Dispose()

                    End If

                End Using

            ElseIf en.status = PromptStatus.Cancel Then

                ' Cancel, error and every other non-OK status end the loop.
                Exit Sub

            ElseIf en.status = PromptStatus.Error Then

                Exit Sub

            Else

                Exit Sub

            End If

        Loop
    End Sub
    ''' <summary>
    ''' Returns "0" when the license service lists at least one license for the first machine
    ''' identifier, or else for the second one. Otherwise it returns "XXX". There is no error
    ''' handler here, so a failed download or an unparsable response propagates to the caller.
    ''' </summary>
    Function prov_lic() As String 'funkcija koja se ima iskoristiti za provjeru licence
        ' Clears any error left from earlier Resume Next code in this module.
        Err.Number = 0

        Dim brdka As String = ISSdllv17.racunanje_bc1()
        Dim filter As String = POM_SERVER_EMAIL
        Dim typing As String = "isscad"
        ' The request URL is the server prefix, the identifier, a fixed type segment and the email
        ' filter given as a query parameter.
        Dim uri As New Uri(POM_SERVER_TEKST & brdka & "/" & typing & "?emailFilter=" & filter)
        Dim client As WebClient = New WebClient()
        client.Encoding = System.Text.Encoding.UTF8
        client.Headers.Add("Accept: application/json")

        ' postoi po mom serijskom 
        If JsonConvert.DeserializeObject(Of CalvoTor.LicenseInfo())(client.DownloadString(uri)).Length >= 1 _
        Then
            ' Any non-empty license array counts as licensed. The content of the entries is not
            ' checked.
            Return "0"
            'provjeramo po drugom serijskom
        Else

            ' The second lookup repeats the same request with a different identifier.
            Dim brdka2 As String = GetDriveSerialNumber()
            Dim filter2 As String = POM_SERVER_EMAIL
            Dim typing2 As String = "isscad"
            Dim uri2 As New Uri(POM_SERVER_TEKST & brdka2 & "/" & typing2 & "?emailFilter=" & filter2)
            Dim client2 As WebClient = New WebClient()
            client2.Encoding = System.Text.Encoding.UTF8
            client2.Headers.Add("Accept: application/json")

            If JsonConvert.DeserializeObject(Of CalvoTor.LicenseInfo())(client2.DownloadString(uri2)).Length >= 1 _
    Then
                Return "0"
            Else
                ' Only reached when both lookups return an empty array.
                Return "XXX"

            End If

        End If

    End Function
    ''' <summary>
    ''' Returns the registration number from LicencaHelper.RegistracijskiBroj unchanged. No drive is
    ''' queried here.
    ''' </summary>
    Public Function GetDriveSerialNumber() As String

        'ovo smo samo prosto ukraali iz licence helper u apki za printati 


        Dim left As String
        left = CalvoTor.LicencaHelper.RegistracijskiBroj()
        Return left

    End Function

    ''' <summary>
    ''' Returns a new square bitmap sized to fit the button's height minus the padding. It returns
    ''' Nothing when the image or the button is missing.
    ''' </summary>
    Public Function ResizeImageForButton(ByVal original As System.Drawing.Image, ByVal button As Button, Optional ByVal padding As Integer = 30) As System.Drawing.Image

        ' If image or button were not assigned, return Nothing
        If original Is Nothing OrElse button Is Nothing Then Return Nothing


        ' For example, a button 70 high with the default padding of 30 gives a 40 by 40 image.
        ' When the padding is equal to or larger than the height, the size is zero or negative and
        ' the Bitmap constructor throws.
        Dim maxHeight As Integer = button.Height - padding
        Dim maxWidth As Integer = maxHeight
        ' The width is always set equal to the height, so an image that is not square is stretched
        ' instead of keeping its aspect ratio, and the button's width is never considered.
        Return New Bitmap(original, New Size(maxWidth, maxHeight))

    End Function

End Module
