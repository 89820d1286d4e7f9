' Registers the ISScad commands for AutoCAD. The ISScad command builds and docks the palette on
' its first successful run. Most other commands act only while that palette is visible: they call
' PROVJERI_POSTAVKE, usually KREIRAJ_POTREBNE_LEJERE, then one worker routine, and most suppress
' errors with On Error Resume Next. The ...O commands forward to CalvoTor.Class1. A drag jig lets
' the user pick the opposite corner of a rectangular boundary, sharing both corners through
' module-level points. A reader pulls the preview image embedded in a drawing file so the palette
' can show block thumbnails.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports System.Drawing.Text
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Math
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Internal.Utils
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

Public Class Class1
    ''' <summary>
    ''' Stays Nothing until the setup branch of ISScad completes, so it doubles as the first-run
    ''' flag for palette creation.
    ''' </summary>
    Friend Shared m_ps As PaletteSet = Nothing

    <CommandMethod("ISScad")>
    Public Shared Sub ISScad()
        ' From here on an error does not stop the command; execution resumes at the next
        ' statement, so the Err.Number test after the registry read is the only failure check.
        On Error Resume Next
        gasi_start_bar()
        KREIRAJ_POTREBNE_LEJERE()
        PROVJERI_POSTAVKE()
        ' m_ps is also still Nothing after a failed installation check, because that early Return
        ' happens before the palette is created; the setup branch therefore runs again on the next
        ' call.
        If m_ps Is Nothing Then
            Mat_kan = "PVC"
            CalvoTor.ISSdllv17.spremi_materijal("PVC")
            CalvoTor.ISSdllv17.spremi_tip_kan("Netlacna")
            CalvoTor.ISSdllv17.spremi_pro_kan("Vargon")
            ' Clears any error left by the calls above, so the test below reflects only the
            ' registry read and the focus change.
            Err.Number = 0
            ' When the key or value is absent, GetValue returns Nothing and Trim turns it into an
            ' empty string, which the next test treats as an incomplete installation.
            Putanja_Glavnog_Foldera = Trim(Registry.GetValue("HKEY_CURRENT_USER\Software\CADProgrami", "Putanja", Nothing))
            SetFocusToDwgView()
            If Err.Number <> 0 Or Putanja_Glavnog_Foldera = "" Then
                MsgBox("Nepotpuna instalacija aplikacije", vbOKOnly, "ISScad")
                Err.Number = 0
                Return
            End If
            ' Default palette state: fixed radio and check choices, GroupBox4 hidden at
            ' GroupBox1's position, and Button34 highlighted while the other buttons keep the
            ' standard style.
            mypalleteWD.RadioButton3.Checked = True
            mypalleteWD.RadioButton5.Checked = True
            mypalleteWD.RadioButton7.Checked = True
            mypalleteWD.Button33.Visible = False
            mypalleteWD.GroupBox4.Location = mypalleteWD.GroupBox1.Location
            mypalleteWD.GroupBox4.Visible = False
            mypalleteWD.CheckBox1.Checked = True
            mypalleteWD.CheckBox2.Checked = False
            mypalleteWD.Button34.BackColor = System.Drawing.Color.LightSkyBlue
            mypalleteWD.Button34.UseVisualStyleBackColor = False
            mypalleteWD.Button36.UseVisualStyleBackColor = True
            mypalleteWD.Button35.UseVisualStyleBackColor = True
            mypalleteWD.Button39.UseVisualStyleBackColor = True
            mypalleteWD.Button41.UseVisualStyleBackColor = True
            mypalleteWD.Button40.UseVisualStyleBackColor = True
            mypalleteWD.Button44.UseVisualStyleBackColor = True
            mypalleteWD.Button45.UseVisualStyleBackColor = True
            mypalleteWD.Button42.UseVisualStyleBackColor = True
            mypalleteWD.Button43.UseVisualStyleBackColor = True
            ' The default 3D object is Luk_451 at rotation 0. Its name selects both the preview
            ' drawing and the PNG loaded below.
            IME_OBJEKTA_3D = "Luk_451"
            ROTACIJA_OBJEKTA_3D = 0
            kut_3D = 0
            Dim IMEto_3D As String
            ' The path is built by plain concatenation, so the registry folder must end with a
            ' separator; a folder ending in a backslash gives
            ' ...\3D_Blokovi\Picturebox1\Luk_451.dwg.
            IMEto_3D = Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg"
            ' GetBitmap returns Nothing when the drawing's preview directory has no bitmap or PNG
            ' entry ahead of a metafile entry.
            Dim myimage0 As System.Drawing.Image = ThumbnailReader.GetBitmap(IMEto_3D)
            mypalleteWD.ImageList1.Images.Clear()
            mypalleteWD.ImageList1.ImageSize = New System.Drawing.Size(100, 100)
            If mypalleteWD.ImageList1.Images.Count = 0 Then
                mypalleteWD.ImageList1.Images.Add(myimage0)
            Else
                mypalleteWD.ImageList1.Images.Item(0) = myimage0
            End If
            mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images.Item(0)
            ' The first image is shown and then passed to rotacija_PICTUREBOX1 with kut_3D, which
            ' is 0 at this point.
            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images.Item(0), kut_3D)

            Dim IMEto_3D2 As String
            IMEto_3D2 = Putanja_Glavnog_Foldera & "3D_Blokovi\Slike\" & IME_OBJEKTA_3D & ".png"
            ' Image.FromFile keeps the PNG file open for as long as the image exists.
            Dim myimage00 As System.Drawing.Image = System.Drawing.Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New System.Drawing.Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(myimage00)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = myimage00
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images.Item(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images.Item(0), kut_3D)
            mypalleteWD.RadioButton10.Visible = True
            mypalleteWD.RadioButton11.Visible = True
            mypalleteWD.RadioButton12.Visible = True
            mypalleteWD.RadioButton13.Visible = False
            mypalleteWD.RadioButton14.Visible = False
            ' provjera_rb_a runs when only RadioButton10 to RadioButton12 are visible. After it
            ' returns, RadioButton11 is checked and the profile list is filled for LUK.
            provjera_rb_a()
            mypalleteWD.RadioButton11.Checked = True
            ISPUNI_LISTVIEW_SA_PROFILIMA("LUK")
            ' The fixed GUID lets AutoCAD recognise this palette set across sessions and restore
            ' its saved layout.
            Dim id As New Guid("B1281E8F-F438-4D92-B39E-CDCAE4AA9A5D")
            m_ps = New PaletteSet("ISScad v25", id)
            ' Size and MinimumSize are both 310 by 630, so the palette cannot shrink below its
            ' initial size. Docking is allowed only on the left.
            m_ps.Size = New System.Drawing.Size(310, 630)
            m_ps.MinimumSize = New System.Drawing.Size(310, 630)
            m_ps.Dock = DockSides.Left
            m_ps.DockEnabled = DockSides.Left
            m_ps.Dock = DockSides.Left
            m_ps.Size = New System.Drawing.Size(310, 630)
            m_ps.Add("ISScad v25", mypalleteWD)
            m_ps.Visible = True
            m_ps.Dock = DockSides.Left
            Ispuni_Listview()
            ' The handler is attached only in this first-run branch, so later calls do not add
            ' duplicates; switching drawings then refreshes the list through Ispuni_listview_sub.
            AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf Ispuni_listview_sub
        Else
            ' Later calls only reshow and redock the existing palette, then refresh the list from
            ' the current drawing.
            m_ps.Visible = True
            m_ps.Dock = DockSides.Left
            Ispuni_Listview()
        End If
        ' If the list is still empty after filling, one default row is added with the texts 0,
        ' Nivo0 and 2,70 in its three columns.
        If mypalleteWD.ListView1.Items.Count = 0 Then
            Dim item1 As ListViewItem = mypalleteWD.ListView1.Items.Add("0")
            item1.SubItems.Add("Nivo0")
            item1.SubItems.Add("2,70")
        End If
    End Sub

    <CommandMethod("ISSCADCOM14")>
    Public Shared Sub ISSCADCOM14()
        ' Like the other palette commands, this does nothing until ISScad has shown the palette.
        ' Settings and layers are checked before oznaka_vertikale runs.
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()
            oznaka_vertikale()
        End If
    End Sub

    <CommandMethod("ISSCADCOM15")>
    Public Shared Sub ISSCADCOM15()
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()
            oznaka_vertikale_1()
        End If
    End Sub

    <CommandMethod("ISSOPRORACUNA")>
    Public Shared Sub ISSOPRORACUNA()
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()
            oznaka_proracuna()
        End If
    End Sub

    <CommandMethod("ISSCADCOM17")>
    Public Shared Sub ISSCADCOM17()
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            ' Unlike the drawing commands, this one skips the layer creation step.
            kopirajobjekte()
        End If
    End Sub

    <CommandMethod("ISSCADCOM18")>
    Public Shared Sub ISSCADCOM18()
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            kopirajnaslojeve()
        End If
    End Sub

    <CommandMethod("ISSCADCOM19")>
    Public Shared Sub ISSCADCOM19()
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            pomakniobjekte()
        End If
    End Sub

    <CommandMethod("ISSCADCOM40")>
    Public Shared Sub ISSCADCOM40()
        On Error Resume Next
        Err.Number = 0
        ' Runs only when both the palette and GroupBox4 are visible. ISScad hides GroupBox4 at
        ' setup, so the command stays inert until that group is shown.
        If mypalleteWD.Visible = True Then
            If mypalleteWD.GroupBox4.Visible = True Then
                PROVJERI_POSTAVKE()
                KREIRAJ_POTREBNE_LEJERE()
                SetFocusToDwgView()
                konvert_3d()
            End If
        End If
    End Sub

    <CommandMethod("ISSCADCOM41")>
    Public Shared Sub ISSCADCOM41()
        On Error Resume Next
        Err.Number = 0
        If mypalleteWD.Visible = True Then
            If mypalleteWD.GroupBox4.Visible = True Then
                PROVJERI_POSTAVKE()
                KREIRAJ_POTREBNE_LEJERE()
                SetFocusToDwgView()
                ' These palette controls are disabled while ubaci_objekt runs. Because errors
                ' resume at the next statement, the re-enable block below still runs if
                ' ubaci_objekt fails.
                mypalleteWD.Button34.Enabled = False
                mypalleteWD.Button36.Enabled = False
                mypalleteWD.Button35.Enabled = False
                mypalleteWD.Button39.Enabled = False
                mypalleteWD.Button41.Enabled = False
                mypalleteWD.Button40.Enabled = False
                mypalleteWD.Button44.Enabled = False
                mypalleteWD.Button45.Enabled = False
                mypalleteWD.Button42.Enabled = False
                mypalleteWD.Button43.Enabled = False
                mypalleteWD.Button48.Enabled = False
                mypalleteWD.Button49.Enabled = False
                mypalleteWD.Button50.Enabled = False
                mypalleteWD.Button37.Enabled = False
                mypalleteWD.Button47.Enabled = False
                mypalleteWD.Button38.Enabled = False
                mypalleteWD.CheckBox1.Enabled = False
                mypalleteWD.CheckBox2.Enabled = False
                mypalleteWD.ListView2.Enabled = False
                mypalleteWD.NumericUpDown4.Enabled = False
                mypalleteWD.Button51.Enabled = False
                ubaci_objekt()
                ' Re-enables exactly the controls disabled above. A control added to one list must
                ' also be added to the other, or it stays disabled.
                mypalleteWD.Button34.Enabled = True
                mypalleteWD.Button36.Enabled = True
                mypalleteWD.Button35.Enabled = True
                mypalleteWD.Button39.Enabled = True
                mypalleteWD.Button41.Enabled = True
                mypalleteWD.Button40.Enabled = True
                mypalleteWD.Button44.Enabled = True
                mypalleteWD.Button45.Enabled = True
                mypalleteWD.Button42.Enabled = True
                mypalleteWD.Button43.Enabled = True
                mypalleteWD.Button48.Enabled = True
                mypalleteWD.Button49.Enabled = True
                mypalleteWD.Button50.Enabled = True
                mypalleteWD.Button37.Enabled = True
                mypalleteWD.Button47.Enabled = True
                mypalleteWD.Button38.Enabled = True
                mypalleteWD.CheckBox1.Enabled = True
                mypalleteWD.CheckBox2.Enabled = True
                mypalleteWD.ListView2.Enabled = True
                mypalleteWD.NumericUpDown4.Enabled = True
                mypalleteWD.Button51.Enabled = True
            End If
        End If
    End Sub


    <CommandMethod("ISSODODVOD")>
    Public Shared Sub ISSODODVOD()
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()
            odabir_odvoda()
        End If
    End Sub


    <CommandMethod("ISSISPISPRORACUNA")>
    Public Shared Sub ISSISPISPRORACUNA()
        If mypalleteWD.Visible = True Then
            ' This command has no On Error Resume Next, so errors from these calls are not
            ' suppressed. Coefficients are checked before layers are created, the reverse of the
            ' order in ISSPRORACUNQ.
            PROVJERI_POSTAVKE()
            PROVJERI_koeficijente()
            KREIRAJ_POTREBNE_LEJERE()
            ISPIS_PODATKA_PRORACUNA()
        End If
    End Sub

    <CommandMethod("ISSPRORACUNQ")>
    Public Shared Sub ISSPRORACUNQ()
        On Error Resume Next
        Err.Number = 0
        If mypalleteWD.Visible = True Then
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()
            PROVJERI_koeficijente()
            proracun_()
        End If
    End Sub


    <CommandMethod("ISSCADCOM20")>
    Public Shared Sub ISSCADCOM20()
        If mypalleteWD.Visible = True Then
            On Error Resume Next
            PROVJERI_POSTAVKE()
            KREIRAJ_POTREBNE_LEJERE()
            Timedate()

            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim pPtOpts As New PromptPointOptions("")
            ' Seven filter entries form an <or ... or> group of five application names. An entity
            ' passes if its extended data is registered under at least one of them; for example, a
            ' line carrying only ISStekst data is selected.
            Dim values(6) As TypedValue
            values.SetValue(New TypedValue(DxfCode.Operator, "<or"), 0)
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad"), 1)
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 2)
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSproracun"), 3)
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISStekst"), 4)
            values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt3D"), 5)
            values.SetValue(New TypedValue(DxfCode.Operator, "or>"), 6)
            Dim fltr As New SelectionFilter(values)
            ' If the user cancels or nothing matches, Status is not OK and nothing is erased.
            Dim selRes As PromptSelectionResult = doc.Editor.GetSelection(fltr)
            If selRes.Status = PromptStatus.OK Then
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Dim sset As SelectionSet = selRes.Value

                    Dim sset2 As New ObjectIdCollection(sset.GetObjectIds())

                    For Each oid As ObjectId In sset2
                        ' Each selected entity is opened for write and erased. All erasures are
                        ' committed together in the one transaction.
                        Dim ent As Entity = tr.GetObject(oid, OpenMode.ForWrite)
                        ent.Erase()
                    Next

                    tr.Commit()
                End Using
            End If
        End If
    End Sub

    <CommandMethod("ISSCADCOM42")>
    Public Shared Sub ISSCADCOM42()
        ' The height controls are shown only while postavljanje_na_visinu runs, with Label1 hidden
        ' in the meantime. Focus goes to the AutoCAD main window before and after, so input
        ' reaches AutoCAD instead of the palette.
        mypalleteWD.Label1.Visible = False
        mypalleteWD.GroupBox5.Visible = True
        mypalleteWD.NumericUpDown5.Visible = True
        mypalleteWD.Label12.Visible = True
        mypalleteWD.Label13.Visible = True
        SetFocus(Application.MainWindow.Handle)
        postavljanje_na_visinu()
        mypalleteWD.Label1.Visible = True
        mypalleteWD.GroupBox5.Visible = False
        mypalleteWD.NumericUpDown5.Visible = False
        mypalleteWD.Label12.Visible = False
        mypalleteWD.Label13.Visible = False
        SetFocus(Application.MainWindow.Handle)
    End Sub

    <CommandMethod("ISSobjektO")>
    Public Shared Sub CalvoTorBJEKTO()
        ' Delegates to the CalvoTor library. Any error it raises is swallowed.
        On Error Resume Next
        CalvoTor.Class1.CalvoTorBJEKTO()
    End Sub

    <CommandMethod("ISSshemaO")>
    Public Shared Sub ISScadSHEMAO()
        On Error Resume Next
        ' Same forwarding pattern as the other ...O commands: the call goes to the matching
        ' CalvoTor.Class1 routine and any error is swallowed.
        CalvoTor.Class1.ISScadSHEMAO()
    End Sub


    <CommandMethod("ISScijevO")>
    Public Shared Sub ISScadCIJEVO()
        On Error Resume Next
        CalvoTor.Class1.ISScadCIJEVO()
    End Sub


    <CommandMethod("ISSodvodO")>
    Public Shared Sub CalvoTorDVODO()
        On Error Resume Next
        CalvoTor.Class1.CalvoTorDVODO()
    End Sub


    <CommandMethod("ISSvgrupaO")>
    Public Shared Sub ISScadVGRUPAO()
        On Error Resume Next
        CalvoTor.Class1.ISScadVGRUPAO()
    End Sub

    <CommandMethod("ISSpropertiesO")>
    Public Shared Sub ISScadPROPERTIESO()
        On Error Resume Next
        CalvoTor.Class1.ISScadPROPERTIESO()
    End Sub

    <CommandMethod("ISSMaterijalO")>
    Public Shared Sub ISScadMATERIJALO()
        On Error Resume Next
        CalvoTor.Class1.ISScadMATERIJALO()
    End Sub

    <CommandMethod("ISSBrojacO")>
    Public Shared Sub ISScadBROJACO()
        On Error Resume Next
        CalvoTor.Class1.ISScadBROJACO()
    End Sub


    <CommandMethod("ISSBrojacsanO")>
    Public Shared Sub ISScadBROJACSANO()
        On Error Resume Next
        CalvoTor.Class1.ISScadBROJACSANO()
    End Sub
    <CommandMethod("ISSodabirO")>
    Public Shared Sub CalvoTorDABIRO()
        On Error Resume Next
        CalvoTor.Class1.CalvoTorDABIRO()
    End Sub

    <CommandMethod("ISSlinijaO")>
    Public Shared Sub ISScadlinijaO()
        On Error Resume Next
        CalvoTor.Class1.ISScadlinijaO()
    End Sub


    <CommandMethod("ISSregO")>
    Public Shared Sub ISScadregO()
        On Error Resume Next
        CalvoTor.Class1.ISScadregO()
    End Sub
End Class

''' <summary>
''' Drag jig for the second corner of a rectangular boundary. The first corner is read from the
''' shared pt3_prva_t_g_obuhvata; the picked corner is written to pt3_druga_t_g_obuhvata and the
''' outcome to ident_g_obuhvata.
''' </summary>
Public Class jig_granica_obuhvata
    Inherits DrawJig
    ''' <summary>
    ''' Holds the last accepted sample, so Sampler can skip a redraw when the cursor has barely
    ''' moved.
    ''' </summary>
    Private BasePt As Point3d
    ''' <summary>
    ''' Result of the last drag, which StartJig returns to its caller.
    ''' </summary>
    Dim myPR As PromptPointResult

    Public Function StartJig() As PromptPointResult
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        myPR = ed.Drag(Me)
        ' The loop body runs only when Drag returned OK, and then it returns at once.
        ' ident_g_obuhvata therefore ends as 1 for a picked point and 0 for cancel, a null
        ' response or any other status.
        Do Until myPR.Status <> PromptStatus.OK
            Select Case myPR.Status
                Case PromptStatus.OK
                    ident_g_obuhvata = 1
                    Return myPR
                    'none selected
                Case Else
            End Select
        Loop
        ident_g_obuhvata = 0
        Return myPR
    End Function

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) _
     As SamplerStatus
        Dim jigOpts As New JigPromptPointOptions("Druga tocka granice obuhvata :")
        ' We can accept keywords, etc., but for this job neither are needed
        jigOpts.UserInputControls = _
          UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
        ' With tolerance 0.01, moving from (10,10) to (10.005,10) gives NoChange and no redraw,
        ' while (10.02,10) updates the corner and redraws.
        Dim myPR As PromptPointResult = prompts.AcquirePoint(jigOpts)
        ' Strange check, but it's here to make sure we're getting a different
        ' value (It checks Delta)
        If myPR.Value.IsEqualTo(BasePt, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
            ' Save the value (no "change" to test for here)
        Else
            BasePt = myPR.Value
            ' WorldDraw and the caller read the shared point. BasePt is private to the jig and
            ' only used for the change test.
            pt3_druga_t_g_obuhvata = BasePt
            Return SamplerStatus.OK
        End If
    End Function

    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        ' Four world lines at Z 0 form the axis-aligned rectangle with the two corners at opposite
        ' ends; the corners' own Z values are ignored. For corners (0,0) and (5,3), the edges also
        ' pass through (0,3) and (5,0).
        draw.Geometry.WorldLine(New Point3d(pt3_prva_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0), New Point3d(pt3_prva_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0))
        draw.Geometry.WorldLine(New Point3d(pt3_druga_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0), New Point3d(pt3_prva_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0))
        draw.Geometry.WorldLine(New Point3d(pt3_druga_t_g_obuhvata.X, pt3_druga_t_g_obuhvata.Y, 0), New Point3d(pt3_druga_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0))
        draw.Geometry.WorldLine(New Point3d(pt3_prva_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0), New Point3d(pt3_druga_t_g_obuhvata.X, pt3_prva_t_g_obuhvata.Y, 0))
        Return True
    End Function
End Class


''' <summary>
''' Extracts the preview image stored in a drawing file and returns it as a new, stream-independent
''' Bitmap.
''' </summary>
Friend NotInheritable Class ThumbnailReader
    ''' <summary>
    ''' Private constructor, so the class cannot be instantiated from outside; callers use the
    ''' shared GetBitmap.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub
    Friend Shared Function GetBitmap(ByVal fileName As String) As Bitmap
        ' FileShare.ReadWrite lets the file be read even while another process has it open for
        ' writing.
        Using stm As FileStream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using br As BinaryReader = New BinaryReader(stm)
                ' Goto offset to thumbnail address
                stm.Seek(13, SeekOrigin.Begin)
                ' Goto thumbnail address
                stm.Seek(20 + br.ReadInt32, SeekOrigin.Begin)

                ' The directory starts with a count byte. One record per entry follows, made of a
                ' type byte, a 32-bit data address and a 32-bit size.
                Dim entryCount As Byte = br.ReadByte

                ' No any image
                If entryCount <= 1 Then
                    ' A count of 0 or 1 returns Nothing without reading any record.
                    Return Nothing
                End If

                Dim size, address As Integer, index As Short

                ' Records are read in order. The first bitmap or PNG entry is returned, a type 3
                ' entry returns Nothing, and any other type moves on to the next record.
                For index = 1 To entryCount Step 1
                    Dim imageType As Byte = br.ReadByte
                    address = br.ReadInt32
                    size = br.ReadInt32

                    ' Bitmap image
                    If imageType = 2 Then
                        ' These header fields are read from the start of the image data at the
                        ' data address. Only bitCount and imageSize are kept.
                        stm.Seek(address, SeekOrigin.Begin)
                        br.ReadBytes(14)
                        ' bitCount is read 14 bytes into the entry and imageSize 4 bytes after it,
                        ' as unsigned 16-bit and 32-bit values.
                        Dim bitCount As UShort = br.ReadUInt16
                        br.ReadBytes(4)
                        Dim imageSize As UInteger = br.ReadUInt32
                        ' Seeks back to the entry start, so the whole entry, header included, is
                        ' read into bytes.
                        stm.Seek(address, SeekOrigin.Begin)

                        Dim bytes As Byte() = br.ReadBytes(size)

                        ' Color-table size
                        Dim maxPaletteSize As UInteger = If(bitCount < 9, (4 * System.Math.Pow(2, bitCount)), 0)
                        ' For bitCount 8 the table is 4 * 2^8 = 1024 bytes. For 24 or 32 bits it
                        ' is 0, since only counts below 9 get a table.
                        Using memory As MemoryStream = New MemoryStream

                            Using bw As BinaryWriter = New BinaryWriter(memory)
                                ' A 14-byte file header is written ahead of the copied entry: a
                                ' 2-byte marker, the total size, two zero 16-bit fields and the
                                ' offset of the pixel data.
                                bw.Write(CUShort(19778))
                                ' Total size is 54 + table + imageSize; with bitCount 8 and
                                ' imageSize 10000 that is 54 + 1024 + 10000 = 11078.
                                bw.Write(54UI + maxPaletteSize + imageSize)
                                bw.Write(CUShort(0))
                                bw.Write(CUShort(0))
                                ' The pixel data offset is 54 plus the table size, so 1078 for an
                                ' 8-bit entry and 54 for a 24-bit one.
                                bw.Write(54UI + maxPaletteSize)
                                bw.Write(bytes)
                                bw.Flush()
                                ' Rewinds so the Bitmap constructor reads from the start of the
                                ' assembled header.
                                memory.Position = 0
                                ' A Bitmap built from a stream needs that stream to stay open, so
                                ' a copy is returned and the stream-backed image is disposed with
                                ' the stream.
                                Using img As Bitmap = New Bitmap(memory)
                                    Return New Bitmap(img)
                                End Using
                            End Using
                        End Using
                    End If

                    ' Png image
                    If imageType = 6 Then
                        stm.Seek(address, SeekOrigin.Begin)

                        Using memory As MemoryStream = New MemoryStream
                            ' Copies from the entry address to the end of the file, with address
                            ' also passed as the copy buffer size; size is not used for PNG
                            ' entries.
                            stm.CopyTo(memory, address)
                            memory.Position = 0
                            Using img As System.Drawing.Image = Bitmap.FromStream(memory)
                                Return New Bitmap(img)
                            End Using
                        End Using
                    End If

                    ' Wmf image
                    If imageType = 3 Then
                        ' A metafile entry ends the search with Nothing, even if a later record
                        ' holds a bitmap or PNG.
                        Return Nothing
                    End If
                Next
            End Using
        End Using
        ' Reached when no record in the directory has type 2, 3 or 6.
        Return Nothing
    End Function

End Class
