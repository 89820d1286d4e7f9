' Shared state and helpers for an AutoCAD .NET plug-in. The module holds a version number, a
' license-server base address, single form instances and many public fields that other code reads
' and writes. Because a Module is shared, each field and form exists once per loaded assembly, so
' a value left by one caller stays visible to the next until it is overwritten. The module also
' holds a radio-button consistency check for the main form and a polar-offset point helper.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcWin = Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports Autodesk.AutoCAD.PlottingServices
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Runtime
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Net.Security
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput.PromptSelectionResult
Imports System.Reflection
Imports System.Windows.Forms

Partial Public Module Module1
    ''' <summary>
    ''' Integer version number kept next to the license-server settings.
    ''' </summary>
    Public ISSCAD_VERZIJA As Integer = 17
    ''' <summary>
    ''' Base address of the license API, ending in a slash so that a path segment can be appended.
    ''' </summary>
    Public POM_SERVER_TEKST As String = "https://licenses.example/api/licenses/"
    Public POM_SERVER As Integer
    Public POM_SERVER_EMAIL As String

    ''' <summary>
    ''' Field initializers create each form once, on first use of the module. Every caller shares
    ''' that instance, so values typed into its controls persist between uses.
    ''' </summary>
    Public frm11_b As New Form11_b
    Public frm10_b As New Form10_b


    Public tooltip1 As New ToolTip
    Public frm_P As New Form8
    Public frm As New Form1
    Public frm_c As New Form5_CIJEV 'unos podataka za cijev
    Public identifikator_tocka1 As Integer
    Public vrati_tocku1 As Point3d
    Public kfb1 As Double
    Public kfb2 As Double
    Public prva_tocka As Point3d
    Public ident_boja As String
    Public sirinaDN As Double

    Public brojac_puta As Integer

    ''' <summary>
    ''' Public fields from here on carry no logic of their own. Their meaning comes only from the
    ''' code that assigns and reads them.
    ''' </summary>
    Public GL_LEJER As String
    Public VIPkorisnik As String
    Public id_vg2 As Integer
    Public grupa1_id As ObjectId
    Public podatak1_form6_c As String
    Public podatak2_form6_c As String
    Public podatak3_form6_c As String
    Public podatak4_form6_c As String
    Public podatak5_form6_c As String
    Public podatak6_form6_c As String
    Public podatak7_form6_c As String
    Public podatak8_form6_c As String
    Public podatak9_form6_c As String
    Public podatak10_form6_c As String
    Public podatak11_form6_c As String
    Public podatak12_form6_c As String
    Public podatak13_form6_c As String
    Public podatak14_form6_c As String
    Public podatak15_form6_c As String


    ''' <summary>
    ''' Ensures the main form never keeps a hidden choice. If any of RadioButton2 to RadioButton5 is
    ''' checked while invisible, RadioButton1 is checked instead. RadioButton1's own visibility is
    ''' not tested.
    ''' </summary>
    Public Sub provjera_rb_a()

        If frm.RadioButton2.Checked = True And frm.RadioButton2.Visible = False Then
            frm.RadioButton1.Checked = True
        End If
        If frm.RadioButton3.Checked = True And frm.RadioButton3.Visible = False Then
            frm.RadioButton1.Checked = True
        End If
        If frm.RadioButton4.Checked = True And frm.RadioButton4.Visible = False Then
            frm.RadioButton1.Checked = True
        End If
        If frm.RadioButton5.Checked = True And frm.RadioButton5.Visible = False Then
            frm.RadioButton1.Checked = True
        End If

    End Sub

    Public kf As Double
    Public kf1 As Double
    Public kf2 As Double
    Public kf3 As Double
    Public kf4 As Double
    Public strObjekat As String
    Public rotacija As Double
    Public strTocka As String
    Public decRazlika As Double
    Public identifikator As Integer
    Public kDNveci As Double
    Public kDN As Double
    Public kDNmanji As Double
    Public centralna_tocka As Point3d
    Public udaljenost1 As Double
    Public udaljenost2 As Double
    Public kut_zaokreta As Double
    Public kut_stupnjevi As Integer
    Public strLejer As String
    Public Tip_kan As String
    Public Mat_kan As String
    Public Pro_kan As String
    Public udaljenost3 As Double
    Public udaljenost4 As Double
    Public udaljenost5 As Double
    Public udaljenost6 As Double
    Public udaljenost7 As Double
    Public udaljenost8 As Double
    Public udaljenost9 As Double
    ''' <summary>
    ''' Vraća točku udaljenu za dDist od pPt u smjeru kuta dAng.
    ''' </summary>
    Public Function PolarPoint(pPt As Point3d, dAng As Double, dDist As Double)
        ' Cos and Sin take radians, and Z is copied unchanged. With no As clause the result is
        ' typed Object. Example: pPt (1,2,0), dAng = PI/2, dDist = 3 gives (1 + 3·cos, 2 + 3·sin,
        ' 0) ≈ (1,5,0).
        Return New Point3d(pPt.X + dDist * Cos(dAng), pPt.Y + dDist * Sin(dAng), pPt.Z)
    End Function
End Module
