' Holds the module-wide state shared by the ISScad commands, together with the routines that
' prepare a drawing for them: switching off the start tab, creating the two working layers,
' loading saved settings, and reading level data from the extended data of circles tagged
' ISScad_INFO. Ispuni_listview_sub and Ispuni_Listview copy two of those stored lists into the
' palette's ListView1. kopirajnaslojeve needs that list to have at least two rows before it reads
' all eight stored lists into the public LIST_ collections and opens its dialog. Each reader uses
' the same selection filter, converts stored numbers to the current decimal separator, splits the
' semicolon-separated fields and pairs entries by index. Ispuni_listview_sub and kopirajnaslojeve
' call KREIRAJ_POTREBNE_LEJERE first, so both layers exist before anything else runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acDb = Autodesk.AutoCAD.DatabaseServices
Imports acGi = Autodesk.AutoCAD.GraphicsInterface
Imports acRtm = Autodesk.AutoCAD.Runtime
Imports acGe = Autodesk.AutoCAD.Geometry
Imports acEd = Autodesk.AutoCAD.EditorInput

Imports CalvoTor

Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms
Imports System.Drawing
Imports Newtonsoft.Json


Imports Autodesk.AutoCAD.Geometry.Vector3dExtensions

Partial Module Module1_n

    Public POM_SERVER As Integer

    Public POM_SERVER_EMAIL As String
    Public POM_SERVER_TEKST As String = "https://licenses.vendor.example/api/licenses/"


    Public ISSCAD_VERZIJA As Integer = 17


    Public Naziv_aplikacije As String = "ISScad"

    Public Putanja_Glavnog_Foldera As String
    ' SWAMING PROCEDURA
    Public SAMING_p0 As New List(Of Double)
    Public VIS_TEKSTA As Double = 1
    Public ODNOS_Q As New List(Of Double)
    Public ODNOS_V As New List(Of Double)
    Public ODNOS_H As New List(Of Double)




    ' FORMA ZA NIVO3

    Public frm_nivo As New Form_n1

    Public frm_odvod As New Form_pos_odvoda


    ''' <summary>
    ''' Single palette instance, created when the module is first used. Its ListView1 is the level
    ''' list that Ispuni_listview_sub and Ispuni_Listview rebuild and that kopirajnaslojeve counts.
    ''' </summary>
    Public mypalleteWD As New Paleta1

    Public SAMING_NK As New List(Of Double)
    Public SAMING_P As New List(Of Double)
    Public SAMING_NK_D As New List(Of Double)
    Public SAMING_P_D As New List(Of Double)
    Public SAMING_NK_S As New List(Of Double)
    Public SAMING_P_S As New List(Of Double)

    Public SAMING_K As New List(Of Double)
    Public SAMING_Q As New List(Of Double)

    Public DIN_1986 As New List(Of Double)
    Public HRN As New List(Of Double)


    ''' <summary>
    ''' Parallel lists filled by kopirajnaslojeve from XData values 1 to 8 of each matched circle.
    ''' Entry i of every list comes from the same position, so code that adds or removes entries
    ''' must keep all eight the same length.
    ''' </summary>
    Public LIST_Naziv_1 As New List(Of String)
    Public LIST_Visina_2 As New List(Of String)
    Public LIST_pt1_x_3 As New List(Of String)
    Public LIST_pt1_y_4 As New List(Of String)
    Public LIST_pt2_x_5 As New List(Of String)
    Public LIST_pt2_y_6 As New List(Of String)
    Public LIST_pt_x_7 As New List(Of String)
    Public LIST_pt_y_8 As New List(Of String)


    'Struktura objekata

    Public kut_zaokreta As Double
    Public kut_stupnjevi As Double
    Public Tip_kan As String
    Public Pro_kan As String
    Public prva_tocka_cijevi As Point3d
    Public identifikator_cijevi As Integer
    Public vrati_tocku_cijevi As Point3d
    Public PROFIL_PUBLIC As String
    Public KUT_H As Double
    Public KUT_V As Double
    Public strLejer As String
    Public ins_TOCKA As Point3d
    Public identifikator As Integer
    Public IME_OBJEKTA_3D_2 As String
    Public IME_OBJEKTA_3D As String
    Public ROTACIJA_OBJEKTA_3D As Double
    Public kut_3D As Integer
    Public Mat_kan As String
    Public VIPkorisnik As String





    ' KUTEVI

    Public kut270 As Double = 4.7123889804
    ''' <summary>
    ''' Angles in radians, rounded to ten decimals: kut180 is π, kut90 is π/2 and kut360 is 2π, and
    ''' the rest are the matching multiples of π/4.
    ''' </summary>
    Public kut180 As Double = 3.1415926536
    Public kut90 As Double = 1.5707963268
    Public kut0 As Double = 0
    Public kut45 As Double = 0.7853981634
    Public kut360 As Double = 6.2831853072
    Public kut225 As Double = 3.926990817
    Public kut135 As Double = 2.3561944902
    Public kut315 As Double = 5.4977871438
    ''' <summary>
    ''' kut05 is π/360, which is half a degree in radians.
    ''' </summary>
    Public kut05 As Double = 0.00872664626


    ''' <summary>
    ''' One hundredth of kut05, so 0.005 degrees expressed in radians.
    ''' </summary>
    Public KUT0005 As Double = 0.0000872664626

    Public brojac_puta As Integer
    Public tip_proracuna_1 As Integer

    Public POVRSINA_GLOBAL As Double

    Public odabir_odvoda_id As ObjectId

    Public tocka_ubacaja As Point3d


    Public crt_ident As Integer

    Public ident_g_obuhvata As Integer


    Public pt3_druga_t_g_obuhvata As Point3d
    Public pt3_prva_t_g_obuhvata As Point3d
    Public pt3_fiksna_t_g_obuhvata As Point3d

    Public Novi_nivo_int As Integer

    Public ind_public As Integer
    Public alat_int As Integer


    ''' <summary>
    ''' Win32 SetFocus gives keyboard focus to the window whose handle is passed and returns the
    ''' handle that held focus before. Auto lets the runtime pick the ANSI or Unicode entry point.
    ''' </summary>
    Public Declare Auto Function SetFocus Lib "user32.dll" _
            (ByVal hWnd As IntPtr) As IntPtr

    ''' <summary>
    ''' Turns off the start tab by setting the release's start-mode variable and STARTUP to 0. Under
    ''' On Error Resume Next each GetSystemVariable read acts as a probe: if the running release
    ''' lacks the variable, the read raises an error, Err.Number becomes non-zero and the set calls
    ''' are skipped.
    ''' </summary>
    Public Sub gasi_start_bar()

        On Error Resume Next

        ' Only whether the read succeeds matters; the value stored here is never used.
        Dim start_bar As Integer
        Dim acad_ver As String



        ' ACADVER is a version string. Only strings beginning with "2" are handled: those
        ' beginning "20.0" use NEWTABMODE and all others use STARTMODE.
        acad_ver = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ACADVER")


        If Left(acad_ver, 1) = "2" Then

            If Left(acad_ver, 4) = "20.0" Then

                ' Err.Number is cleared before each probe, so an error left by an earlier
                ' statement is not mistaken for a missing variable.
                Err.Number = 0
                start_bar = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("NEWTABMODE")

                If Err.Number <> 0 Then

                    Err.Number = 0

                Else

                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("NEWTABMODE", 0)
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("STARTUP", 0)

                End If

            Else

                Err.Number = 0
                start_bar = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("STARTMODE")

                If Err.Number <> 0 Then

                    Err.Number = 0

                Else

                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("STARTMODE", 0)
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("STARTUP", 0)

                End If


            End If


        End If


    End Sub


    ''' <summary>
    ''' Adds a layer named ime_l with ACI colour BOJA to the active drawing if no layer by that name
    ''' exists; an existing layer keeps its colour. Locking the document lets this run from a
    ''' palette or an event handler, where AutoCAD does not lock it automatically.
    ''' </summary>
    Public Function kreiraj_lejer(ByVal ime_l As String, ByVal BOJA As Integer)

        Dim docum As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docum.Database

        Using docum.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim lyrTbl As LayerTable
                ' The table is opened for read and upgraded to write only when a record has to be
                ' added, so an existing name never needs a write open.
                lyrTbl = tr.GetObject(db.LayerTableId, OpenMode.ForRead)

                ' Create our new layer

                If lyrTbl.Has(ime_l) = False Then

                    lyrTbl.UpgradeOpen()
                    Dim ltr As New LayerTableRecord
                    ltr.Name = ime_l

                    ltr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, BOJA)
                    lyrTbl.Add(ltr)
                    ' Registering the new record with the transaction makes the commit write it to
                    ' the database; without this step the object would not be tracked.
                    db.TransactionManager.AddNewlyCreatedDBObject(ltr, True)

                    ' Commit happens only on the add path. When the layer already exists the
                    ' transaction is disposed without a commit, which simply ends a read.
                    tr.Commit()

                End If
            End Using
        End Using

        ' The return type is undeclared (Object), and the function returns True whenever it
        ' finishes, so a caller cannot tell whether a layer was created.
        Return True
    End Function


    ''' <summary>
    ''' Layers the commands draw on: the floor data circle and the calculation table.
    ''' </summary>
    Public Sub KREIRAJ_POTREBNE_LEJERE()

        ' With On Error Resume Next, a failure on the first layer does not stop the second; 111
        ' and 7 are ACI colour indices.
        On Error Resume Next
        kreiraj_lejer("ISScad_INFO", 111)
        kreiraj_lejer("ISScad_PRORACUN", 7)

    End Sub


    ''' <summary>
    ''' Loads the saved settings that the commands read: material, sewer type and make, and the
    ''' program folder written by the launcher.
    ''' </summary>
    Public Sub PROVJERI_POSTAVKE()

        ' Each read runs on its own under On Error Resume Next, so a failing call leaves that
        ' global at its previous value.
        On Error Resume Next
        Mat_kan = CalvoTor.ISSdllv17.ocitaj_materijal()
        Tip_kan = CalvoTor.ISSdllv17.ocitaj_tip_kan()
        Pro_kan = CalvoTor.ISSdllv17.ocitaj_pro_kan()
        ' Registry.GetValue returns Nothing when the key or value is missing, and VB's Trim turns
        ' Nothing into an empty string, so the folder path then becomes empty rather than Nothing.
        Putanja_Glavnog_Foldera = Trim(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\CADProgrami", "Putanja", Nothing))

    End Sub


    ''' <summary>
    ''' Rebuilds the palette level list from the drawing. Its parameters match the
    ''' DocumentCollection event-handler delegate, so it can be attached to document events, but
    ''' neither argument is used. On Error Resume Next stops a bad entity or a short field list from
    ''' raising an error into AutoCAD.
    ''' </summary>
    Public Sub Ispuni_listview_sub(ByVal senderObj As Object, ByVal docColDocActEvtArgs As DocumentCollectionEventArgs)

        '-------------------------------- PROVJERA POSTOJANJA ETAŽA -------------------
        On Error Resume Next
        Call KREIRAJ_POTREBNE_LEJERE()
        Dim docum As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docum.Database

        Using docum.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim oCollection As New ObjectIdCollection()
                Dim oTValue(1) As TypedValue
                ' Matches circles that carry extended data registered under ISScad_INFO; every
                ' reader in this module uses this same filter.
                oTValue.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                oTValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)

                Dim oSelFilt As New SelectionFilter(oTValue)
                ' SelectAll scans the whole drawing with the filter. Any status other than OK,
                ' including the case where nothing matches, falls through to the default row.
                Dim oPSR As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(oSelFilt)

                If oPSR.Status = PromptStatus.OK Then

                    Dim oSS As SelectionSet = oPSR.Value
                    oCollection = New ObjectIdCollection(oSS.GetObjectIds)

                    Dim oID As ObjectId
                    For Each oID In oCollection
                        Dim oEnt As Entity = TryCast(tr.GetObject(oID, OpenMode.ForRead), Entity)

                        Dim oAttributIndex As Integer = 0
                        ' XData index 0 is the application name itself, so the useful values start
                        ' at index 1. Values 1 and 2 are the two semicolon-separated lists shown
                        ' as each row's sub-items.
                        Dim oXDataRead As ResultBuffer = oEnt.GetXDataForApplication("ISScad_INFO")

                        ' If a matched circle has no data under that name, the routine leaves at
                        ' once and the list is left as it was.
                        If oXDataRead Is Nothing Then
                            tr.Dispose()
                            Exit Sub
                        End If


                        Dim myODGOVOR1 As String = ""
                        Dim myODGOVOR2 As String = ""

                        For Each oTypedVal As TypedValue In oXDataRead

                            If oAttributIndex = 1 Then
                                myODGOVOR1 = Convert.ToString(oTypedVal.Value)
                            End If
                            If oAttributIndex = 2 Then
                                myODGOVOR2 = Convert.ToString(oTypedVal.Value)
                            End If

                            oAttributIndex = oAttributIndex + 1

                        Next


                        Dim xBROJ As Double
                        ' Formatting 0.6 with the current culture gives "0.6" or "0,6", so its
                        ' second character is the decimal separator. Both stored strings are
                        ' rewritten to that separator: on a comma culture "2.70;3.00" becomes
                        ' "2,70;3,00", and on a dot culture the change runs the other way.
                        xBROJ = 0.6

                        If Mid(xBROJ.ToString, 2, 1) = "." Then myODGOVOR1 = myODGOVOR1.Replace(",", ".") : myODGOVOR2 = myODGOVOR2.Replace(",", ".")
                        If Mid(xBROJ.ToString, 2, 1) = "," Then myODGOVOR1 = myODGOVOR1.Replace(".", ",") : myODGOVOR2 = myODGOVOR2.Replace(".", ",")

                        ' The list is cleared for each circle, so when several circles match, only
                        ' the last one read stays in the palette.
                        mypalleteWD.ListView1.Items.Clear()

                        Dim myST1() As String = myODGOVOR1.Split(";")
                        Dim myST2() As String = myODGOVOR2.Split(";")

                        ' Each row's text is its index i, followed by the entries at position i of
                        ' both lists. The second list needs at least as many entries as the first.
                        For i As Integer = 0 To UBound(myST1)


                            Dim Item_UCS As ListViewItem
                            Item_UCS = mypalleteWD.ListView1.Items.Add(i)
                            Item_UCS.SubItems.Add(myST1(i))
                            Item_UCS.SubItems.Add(myST2(i))

                        Next

                    Next

                Else

                    ' When no circle matches, the palette falls back to a single row: index 0,
                    ' Nivo0, 2,70.
                    mypalleteWD.ListView1.Items.Clear()
                    Dim Item_UCS As ListViewItem = mypalleteWD.ListView1.Items.Add("0")
                    Item_UCS.SubItems.Add("Nivo0")
                    Item_UCS.SubItems.Add("2,70")

                End If


                ' Nothing was modified, so the commit only closes the read.
                tr.Commit()
                tr.Dispose()

            End Using
        End Using


    End Sub

    ''' <summary>
    ''' Does the same rebuild as Ispuni_listview_sub, but without On Error Resume Next and without
    ''' creating the layers, so errors reach the caller. It returns True when it finishes, including
    ''' the early exit for a circle without data.
    ''' </summary>
    Public Function Ispuni_Listview()

        '-------------------------------- PROVJERA POSTOJANJA ETAŽA -------------------
        Dim docum As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docum.Database

        Using docum.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                Dim oCollection As New ObjectIdCollection()
                Dim oTValue(1) As TypedValue
                oTValue.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                oTValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)

                Dim oSelFilt As New SelectionFilter(oTValue)
                Dim oPSR As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(oSelFilt)

                If oPSR.Status = PromptStatus.OK Then

                    Dim oSS As SelectionSet = oPSR.Value
                    oCollection = New ObjectIdCollection(oSS.GetObjectIds)

                    Dim oID As ObjectId
                    For Each oID In oCollection
                        Dim oEnt As Entity = CType(tr.GetObject(oID, OpenMode.ForRead), Entity)

                        Dim oAttributIndex As Integer = 0
                        Dim oXDataRead As ResultBuffer = oEnt.GetXDataForApplication("ISScad_INFO")

                        If oXDataRead Is Nothing Then
                            tr.Dispose()
                            Return True
                        End If


                        Dim myODGOVOR1 As String = ""
                        Dim myODGOVOR2 As String = ""

                        For Each oTypedVal As TypedValue In oXDataRead

                            If oAttributIndex = 1 Then
                                ' Calling ToString on a Nothing value throws here, whereas
                                ' Convert.ToString in the event version returns an empty string.
                                myODGOVOR1 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 2 Then
                                myODGOVOR2 = oTypedVal.Value.ToString()
                            End If

                            oAttributIndex = oAttributIndex + 1

                        Next


                        Dim xBROJ As Double
                        xBROJ = 0.6

                        If Mid(xBROJ.ToString, 2, 1) = "." Then myODGOVOR1 = myODGOVOR1.Replace(",", ".") : myODGOVOR2 = myODGOVOR2.Replace(",", ".")
                        If Mid(xBROJ.ToString, 2, 1) = "," Then myODGOVOR1 = myODGOVOR1.Replace(".", ",") : myODGOVOR2 = myODGOVOR2.Replace(".", ",")

                        mypalleteWD.ListView1.Items.Clear()

                        Dim myST1() As String = myODGOVOR1.Split(";")
                        Dim myST2() As String = myODGOVOR2.Split(";")

                        For i As Integer = 0 To UBound(myST1)


                            Dim Item_UCS As ListViewItem
                            Item_UCS = mypalleteWD.ListView1.Items.Add(i)
                            Item_UCS.SubItems.Add(myST1(i))
                            Item_UCS.SubItems.Add(myST2(i))

                        Next

                    Next



                Else

                    mypalleteWD.ListView1.Items.Clear()
                    Dim Item_UCS As ListViewItem
                    Item_UCS = mypalleteWD.ListView1.Items.Add("0")
                    Item_UCS.SubItems.Add("Nivo0")
                    Item_UCS.SubItems.Add("2,70")

                End If


                tr.Commit()
                tr.Dispose()

            End Using
        End Using

        Return True
    End Function


    ''' <summary>
    ''' Joins day, month, year, hour, minute, second and millisecond into one string ending in "WD".
    ''' The parts are not zero-padded, so the length varies; for example, hour 9, minute 7 and
    ''' second 3 contribute "973". Date parts come from DateTime.Now and time parts from TimeOfDay,
    ''' each read separately.
    ''' </summary>
    Public Function Timedate() As String

        Dim mDay As String = DateTime.Now.Day.ToString
        Dim mMonth As Object = DateTime.Now.Month.ToString
        Dim mYear As Object = DateTime.Now.Year.ToString
        Dim mHour As Object = TimeOfDay.Hour.ToString
        Dim mMinute As Object = TimeOfDay.Minute.ToString
        Dim mSec As Object = TimeOfDay.Second.ToString
        Dim mMsec As Object = DateTime.Now.Millisecond.ToString

        Timedate = mDay & mMonth & mYear & mHour & mMinute & mSec & mMsec & "WD"

    End Function


    ''' <summary>
    ''' Collects the eight stored lists from each matching circle, puts the value-1 entries into the
    ''' dialog grid's second column, fills all eight LIST_ collections, then shows the dialog
    ''' modally. It counts rows in the palette list, so one of the list rebuilds must already have
    ''' run for the current drawing.
    ''' </summary>
    Public Sub kopirajnaslojeve()

        Call KREIRAJ_POTREBNE_LEJERE()


        ' Fewer than two rows, including the lone default row, ends the command with a message.
        If mypalleteWD.ListView1.Items.Count < 2 Then

            MsgBox("Nije moguće koristiti naredbu ukoliko ne postoje minimalno dvije etaže!", MsgBoxStyle.OkOnly, Naziv_aplikacije)
            Exit Sub

        End If

        Dim frm_kopiraj_na_slojeve As New Form_kopiraj_na_slojeve

        Dim docum As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = docum.Database


        Using docum.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()


                Dim oCollection As New ObjectIdCollection()
                Dim oTValue(1) As TypedValue
                oTValue.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                oTValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)

                Dim oSelFilt As New SelectionFilter(oTValue)
                Dim oPSR As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(oSelFilt)

                If oPSR.Status = PromptStatus.OK Then

                    Dim oSS As SelectionSet = oPSR.Value
                    oCollection = New ObjectIdCollection(oSS.GetObjectIds)

                    ' The grid and the eight lists are cleared only when the selection succeeds.
                    ' If nothing matches, the lists keep whatever an earlier run left in them.
                    frm_kopiraj_na_slojeve.DataGridView1.Rows.Clear()
                    LIST_Naziv_1.Clear()
                    LIST_Visina_2.Clear()
                    LIST_pt1_x_3.Clear()
                    LIST_pt1_y_4.Clear()
                    LIST_pt2_x_5.Clear()
                    LIST_pt2_y_6.Clear()
                    LIST_pt_x_7.Clear()
                    LIST_pt_y_8.Clear()


                    Dim oID As ObjectId
                    For Each oID In oCollection
                        Dim oEnt As Entity = CType(tr.GetObject(oID, OpenMode.ForRead), Entity)

                        Dim oAttributIndex As Integer = 0
                        Dim oXDataRead As ResultBuffer = oEnt.GetXDataForApplication("ISScad_INFO")

                        ' A matched circle without data ends the command and disposes of the form
                        ' without showing it.
                        If oXDataRead Is Nothing Then
                            tr.Dispose()
                            frm_kopiraj_na_slojeve.Dispose()
                            Exit Sub
                        End If


                        Dim ODGOVOR1 As String = ""
                        Dim ODGOVOR2 As String = ""
                        Dim ODGOVOR3 As String = ""
                        Dim ODGOVOR4 As String = ""
                        Dim ODGOVOR5 As String = ""
                        Dim ODGOVOR6 As String = ""
                        Dim ODGOVOR7 As String = ""
                        Dim ODGOVOR8 As String = ""

                        For Each oTypedVal As TypedValue In oXDataRead

                            If oAttributIndex = 1 Then
                                ODGOVOR1 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 2 Then
                                ODGOVOR2 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 3 Then
                                ODGOVOR3 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 4 Then
                                ODGOVOR4 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 5 Then
                                ODGOVOR5 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 6 Then
                                ODGOVOR6 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 7 Then
                                ODGOVOR7 = oTypedVal.Value.ToString()
                            End If
                            If oAttributIndex = 8 Then
                                ODGOVOR8 = oTypedVal.Value.ToString()
                            End If

                            oAttributIndex = oAttributIndex + 1
                        Next


                        Dim xBROJ As Double
                        xBROJ = 0.6

                        ' Applies the same separator detection as the list rebuilds, but to all
                        ' eight strings.
                        If Mid(xBROJ.ToString, 2, 1) = "." Then ODGOVOR1 = ODGOVOR1.Replace(",", ".") : ODGOVOR2 = ODGOVOR2.Replace(",", ".") : ODGOVOR3 = ODGOVOR3.Replace(",", ".") : ODGOVOR4 = ODGOVOR4.Replace(",", ".") : ODGOVOR5 = ODGOVOR5.Replace(",", ".") : ODGOVOR6 = ODGOVOR6.Replace(",", ".") : ODGOVOR7 = ODGOVOR7.Replace(",", ".") : ODGOVOR8 = ODGOVOR8.Replace(",", ".")
                        If Mid(xBROJ.ToString, 2, 1) = "," Then ODGOVOR1 = ODGOVOR1.Replace(".", ",") : ODGOVOR2 = ODGOVOR2.Replace(".", ",") : ODGOVOR3 = ODGOVOR3.Replace(".", ",") : ODGOVOR4 = ODGOVOR4.Replace(".", ",") : ODGOVOR5 = ODGOVOR5.Replace(".", ",") : ODGOVOR6 = ODGOVOR6.Replace(".", ",") : ODGOVOR7 = ODGOVOR7.Replace(".", ",") : ODGOVOR8 = ODGOVOR8.Replace(".", ",")

                        Dim myST1() As String = ODGOVOR1.Split(";")
                        Dim myST2() As String = ODGOVOR2.Split(";")
                        Dim myST3() As String = ODGOVOR3.Split(";")
                        Dim myST4() As String = ODGOVOR4.Split(";")

                        Dim myST5() As String = ODGOVOR5.Split(";")
                        Dim myST6() As String = ODGOVOR6.Split(";")
                        Dim myST7() As String = ODGOVOR7.Split(";")
                        Dim myST8() As String = ODGOVOR8.Split(";")

                        ' Position i in each split list belongs to the same entry, so every list
                        ' needs at least as many entries as the first. Grid row i is addressed
                        ' directly, which matches the rows added here when one circle is read.
                        For i As Integer = 0 To UBound(myST1)

                            frm_kopiraj_na_slojeve.DataGridView1.Rows.Add()
                            frm_kopiraj_na_slojeve.DataGridView1.Rows(i).Cells(1).Value = myST1(i)

                            LIST_Naziv_1.Add(myST1(i))
                            LIST_Visina_2.Add(myST2(i))
                            LIST_pt1_x_3.Add(myST3(i))
                            LIST_pt1_y_4.Add(myST4(i))
                            LIST_pt2_x_5.Add(myST5(i))
                            LIST_pt2_y_6.Add(myST6(i))
                            LIST_pt_x_7.Add(myST7(i))
                            LIST_pt_y_8.Add(myST8(i))


                        Next

                    Next


                End If


                ' The transaction is disposed without a commit because only reads took place. The
                ' dialog opens after the Using blocks end, so the document lock is released while
                ' the dialog is modal.
                tr.Dispose()

            End Using
        End Using

        ' ShowModalDialog parents the form to the AutoCAD window and blocks until the form closes;
        ' the form is then disposed because it is not reused.
        acApp.ShowModalDialog(frm_kopiraj_na_slojeve)
        frm_kopiraj_na_slojeve.Dispose()


    End Sub




End Module
