' Provides two helpers: one keeps the shared form frm's radio-button selection on a visible
' option, and one offsets a ZwCAD 3D point by angle and distance.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Drawing.Graphics
Imports System.Drawing.Image
Imports System.Drawing
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Colors
Imports Control = System.Windows.Forms.Control

Partial Public Module Module1
    Public POM_SERVER_TEKST As String = "https://licenses.vendor.example/api/licenses/"


#Region "KOMANDE U NIZU"

    ''' <summary>
    ''' Among buttons 2 to 5, any one that is checked but hidden moves the selection back to
    ''' RadioButton1, so run this after changing button visibility.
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

#End Region



    ''' <summary>
    ''' Offsets pPt by dDist along dAng, in radians, in the XY plane and keeps Z; for example
    ''' (1,1,5) with angle pi/2 and distance 2 gives about (1,3,5).
    ''' </summary>
    Public Function PolarPoint(ByVal pPt As Point3d, ByVal dAng As Double, ByVal dDist As Double)
        Return New Point3d(pPt.X + dDist * Math.Cos(dAng), pPt.Y + dDist * Math.Sin(dAng), pPt.Z)
    End Function


End Module
