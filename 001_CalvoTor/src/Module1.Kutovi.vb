' Snaps an angle onto one of eight fixed steps spaced 0.78539816 apart, then maps each step to a
' second fixed value. Rotacija_kuta produces the step. Pr_kuta_shema translates it by exact
' equality, so it gives a matching result only when fed the exact literals Rotacija_kuta returns.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports ISAutodeskNamespace.ISAutodeskNamespace

Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports ISAutodesk.My.Resources


Module Module1

    ''' <summary>
    ''' Every test is a separate If rather than ElseIf, so the passes run in order. First, values
    ''' below 0.35 or above 6.1 become 0. Next, values within 0.35 of a step snap to it. Last,
    ''' whatever is left is rounded down to the step below.
    ''' </summary>
    Public Function Rotacija_kuta(ByVal KUT As Double) As Double
        '0 < KUT < 0.35 ->  KUT = 0
        '6.1 < KUT -> KUT = 0
        '0.43539816 < KUT < 1.1353981599999998  ->    KUT = 0.78539816
        '1.2207963300000002 < KUT < 1.92079633  ->    KUT = 1.57079633
        '2.00619449 < KUT < 2.70619449   ->    KUT = 2.35619449
        '2.79159265 < KUT < 3.4915926500000003    ->    KUT = 3.14159265
        '3.57699082 < KUT < 4.27699082   ->    KUT = 3.92699082
        '4.36238898 < KUT < 5.06238898 ->    KUT = 4.71238898
        '5.14778714 < KUT < 5.847787139999999  ->    KUT = 5.49778714
        '0 < KUT < 0.78539816  ->    KUT = 0
        '0.78539816 < KUT < 1.57079633  ->    KUT = 0.78539816
        '1.57079633 < KUT < 2.35619449  ->    KUT = 1.57079633
        '2.35619449 < KUT < 3.14159265 ->    KUT = 2.35619449
        '3.14159265 < KUT < 3.92699082  ->    KUT = 3.14159265
        '3.92699082 < KUT < 4.71238898 ->    KUT = 3.92699082
        '4.71238898 < KUT < 5.49778714  ->    KUT = 4.71238898
        'KUT > 5.49778714 ->    KUT = 5.49778714

        If KUT < 0.35 Then KUT = 0
        If KUT > 6.1 Then KUT = 0

        ' Example: 1.0 lies between 0.4354 and 1.1354 and becomes 0.78539816. The later floor pass
        ' uses strict bounds, so it leaves that exact value unchanged.
        If KUT > 0.43539816 And KUT < 1.1353981599999998 Then KUT = 0.78539816
        If KUT > 1.2207963300000002 And KUT < 1.92079633 Then KUT = 1.57079633
        If KUT > 2.00619449 And KUT < 2.70619449 Then KUT = 2.35619449
        If KUT > 2.79159265 And KUT < 3.4915926500000003 Then KUT = 3.14159265
        If KUT > 3.57699082 And KUT < 4.27699082 Then KUT = 3.92699082
        If KUT > 4.36238898 And KUT < 5.06238898 Then KUT = 4.71238898
        If KUT > 5.14778714 And KUT < 5.847787139999999 Then KUT = 5.49778714

        ' Values in the gaps between snap bands fall through to here and are rounded down: 0.4
        ' becomes 0 and 1.15 becomes 0.78539816.
        If KUT > 0 And KUT < 0.78539816 Then KUT = 0
        If KUT > 0.78539816 And KUT < 1.57079633 Then KUT = 0.78539816
        If KUT > 1.57079633 And KUT < 2.35619449 Then KUT = 1.57079633
        If KUT > 2.35619449 And KUT < 3.14159265 Then KUT = 2.35619449
        If KUT > 3.14159265 And KUT < 3.92699082 Then KUT = 3.14159265
        If KUT > 3.92699082 And KUT < 4.71238898 Then KUT = 3.92699082
        If KUT > 4.71238898 And KUT < 5.49778714 Then KUT = 4.71238898
        ' Example: 5.9 misses the band ending near 5.8478 and is clamped to 5.49778714.
        If KUT > 5.49778714 Then KUT = 5.49778714

        Rotacija_kuta = KUT

    End Function
    Public Function Pr_kuta_shema(ByVal KUT As Double) As Double

        ' Any input other than the eight literals, including a nearly equal value, keeps this
        ' default of 0.
        Dim KUT_NOVI As Double = 0

        If KUT = 0 Then KUT_NOVI = 0
        If KUT = 0.78539816 Then KUT_NOVI = 0.261799388
        If KUT = 1.57079633 Then KUT_NOVI = 0.523598776
        If KUT = 2.35619449 Then KUT_NOVI = 1.8325957160000002
        If KUT = 3.14159265 Then KUT_NOVI = 3.14159265
        If KUT = 3.92699082 Then KUT_NOVI = 3.4033920380000002
        If KUT = 4.71238898 Then KUT_NOVI = 3.6651914260000003
        If KUT = 5.49778714 Then KUT_NOVI = 4.974188366
        Pr_kuta_shema = KUT_NOVI

    End Function
End Module
