' Totals a run of fittings described in a semicolon-separated string of triples (type; DN;
' length), reading the triples from the end of the string backwards. Each function maps the DN
' word to a factor, keeps that factor in local variables that carry over to later triples, and
' adds an amount that depends on the type: Cijev, Revizija, Z_kapa or Redukcija. zbrajanje_dn1_1
' sums every triple. The other two functions first find a marker triple, which is the one nearest
' the string start whose type is none of those four. zbrajanje2_dn1_1 then sums only the triples
' after the marker, and zbrajanje3_dn1_1 sums only the triples before it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Windows
Imports System.Net.Mail
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput.Editor
Imports Autodesk.AutoCAD.Windows
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Internal

Partial Public Module Module1

    ''' <summary>
    ''' Sums all triples from last to first. Triple i counted from the end has its type at
    ''' UBound-3i+1, its DN at UBound-3i+2 and its length at UBound-3i+3. For "Cijev;DN 110;1.5",
    ''' UBound is 2, so i=1 reads the type at 0, the DN at 1 and the length at 2.
    ''' </summary>
    Function zbrajanje_dn1_1(ByVal strpodatak15 As String) As Double
        Dim dubUCIJEV As Double = 0
        Dim idxTip As Integer
        Dim strPrekontrola As String
        Dim i, idxDN As Integer
        Dim dblDNprvi, dblDNdrugi, dblDNzadnji As Double
        Dim dblDUZ_ENERG As Double

        ' The literal "IssObjekt" skips all parsing and returns the initial 0. Any other string is
        ' split and summed.
        If strpodatak15 <> "IssObjekt" Then

            Dim words() As String
            words = strpodatak15.Split(";"c)

            'broj DN za odredivanje duljine cijevi i kapa projektiranja
            dblDNprvi = 2.5
            dblDNdrugi = 2.5
            dblDNzadnji = 2.5
            dblDUZ_ENERG = 0.6
            ' The triple count is the word count divided by three. The indexing assumes the string
            ' is made only of whole triples.
            For i = 1 To (UBound(words) + 1) / 3
                idxTip = UBound(words) - (i - 1) * 3 - 2
                strPrekontrola = words(idxTip)
                idxDN = UBound(words) - (i - 1) * 3 - 1
                ' The single-DN labels set only dblDNprvi, and the "a/b" reducer labels set only
                ' dblDNdrugi and dblDNzadnji. A triple whose DN word matches nothing leaves all
                ' three factors as they were. Because the factors are never reset, a value from a
                ' triple nearer the string end carries over to the earlier triples processed after
                ' it.
                If words(idxDN) = "DN 32" Then dblDNprvi = 2.5
                If words(idxDN) = "DN 50" Or words(idxDN) = "DN 56" Then dblDNprvi = 2.8125
                If words(idxDN) = "DN 70" Or words(idxDN) = "DN 75" Or words(idxDN) = "DN 80" Then dblDNprvi = 3.125
                If words(idxDN) = "DN 100" Or words(idxDN) = "DN 110" Then dblDNprvi = 3.4375
                If words(idxDN) = "DN 125" Then dblDNprvi = 3.90625
                If words(idxDN) = "DN 150" Or words(idxDN) = "DN 160" Then dblDNprvi = 5
                If words(idxDN) = "DN 200" Then dblDNprvi = 6.25
                If words(idxDN) = "DN 250" Then dblDNprvi = 7.8125

                ' The factors are chosen from this triple's own DN before its type is checked.
                ' Each triple therefore uses its own DN when that DN is listed.
                If words(idxDN) = "DN 40/32" Then dblDNdrugi = 2.65625 : dblDNzadnji = 2.5
                If words(idxDN) = "DN 50/40" Or words(idxDN) = "DN 56/40" Then dblDNdrugi = 2.8125 : dblDNzadnji = 2.65625
                If words(idxDN) = "DN 70/56" Or words(idxDN) = "DN 75/50" Or words(idxDN) = "DN 80/50" Then dblDNdrugi = 3.125 : dblDNzadnji = 2.8125
                If words(idxDN) = "DN 100/70" Or words(idxDN) = "DN 110/75" Or words(idxDN) = "DN 100/80" Then dblDNdrugi = 3.4375 : dblDNzadnji = 3.125
                If words(idxDN) = "DN 125/100" Or words(idxDN) = "DN 125/110" Then dblDNdrugi = 3.90625 : dblDNzadnji = 3.4375
                If words(idxDN) = "DN 150/125" Or words(idxDN) = "DN 160/125" Then dblDNdrugi = 5 : dblDNzadnji = 3.90625
                If words(idxDN) = "DN 200/150" Or words(idxDN) = "DN 200/160" Then dblDNdrugi = 6.25 : dblDNzadnji = 5
                If words(idxDN) = "DN 250/200" Then dblDNdrugi = 7.8125 : dblDNzadnji = 6.25

                If words(idxTip) = "Cijev" Then
                    ' The length word is converted with CType, so its decimal separator follows
                    ' the current culture. The result adds length×100 plus 1.84 times the factor.
                    ' For "Cijev;DN 110;1.5": 150 + 2.4·3.4375·0.6 + 0.4·3.4375 = 150 + 4.95 +
                    ' 1.375 = 156.325.
                    dubUCIJEV = dubUCIJEV + CType(words(UBound(words) - (i - 1) * 3), Double) * 100 + 2.4 * dblDNprvi * dblDUZ_ENERG + 0.4 * dblDNprvi
                End If
                If words(idxTip) = "Revizija" Then
                    ' The terms reduce to 8.84 times dblDNprvi, and the length word is not used.
                    ' With the default 2.5 this adds 22.1.
                    dubUCIJEV = dubUCIJEV + 4.4 * dblDNprvi * dblDUZ_ENERG + 2.3 * dblDNprvi + 0.4 * dblDNprvi - (2.4 * dblDNprvi * dblDUZ_ENERG + 0.4 * dblDNprvi) + 4.4 * dblDNprvi * dblDUZ_ENERG + 2.3 * dblDNprvi + 0.4 * dblDNprvi
                End If
                If words(idxTip) = "Z_kapa" Then
                    ' Adds 0.24 times dblDNprvi, for example 0.6 with the default 2.5.
                    dubUCIJEV = dubUCIJEV + 0.4 * dblDNprvi * dblDUZ_ENERG
                End If
                If words(idxTip) = "Redukcija" Then
                    ' The terms reduce to 3.04·dblDNdrugi + 1.2·dblDNzadnji. For "DN 110/75" this
                    ' is 3.04·3.4375 + 1.2·3.125 = 10.45 + 3.75 = 14.2. Types other than these
                    ' four add nothing, but their DN word can still change the factors.
                    dubUCIJEV = dubUCIJEV + 4.4 * dblDNdrugi * dblDUZ_ENERG + 0.4 * dblDNdrugi + 4.4 * dblDNzadnji * dblDUZ_ENERG + 0.4 * dblDNzadnji - (2.4 * dblDNzadnji * dblDUZ_ENERG + 0.4 * dblDNzadnji)
                End If
            Next
            zbrajanje_dn1_1 = dubUCIJEV
        Else
            ' For "IssObjekt", dubUCIJEV is still 0.
            zbrajanje_dn1_1 = dubUCIJEV
        End If

    End Function
    ''' <summary>
    ''' Sums only the triples that come after the marker in the string, walking from the one next to
    ''' the marker toward the string end. This is the reverse of the order zbrajanje_dn1_1 uses, so
    ''' the factors carry over in the other direction.
    ''' </summary>
    Function zbrajanje2_dn1_1(ByVal strpodatak15 As String) As Double
        Dim dubUCIJEV As Double = 0
        Dim idxTip, IntN, IntI As Integer
        Dim strPrekontrola, strDNcijev As String
        Dim i, idxDN, intRedni_brojPOSLJEDNJE_CIJEVI As Integer
        Dim dblDNprvi, dblDNdrugi, dblDNzadnji As Double
        Dim dblDUZ_ENERG As Double

        If strpodatak15 <> "IssObjekt" Then

            Dim words() As String
            words = strpodatak15.Split(";"c)

            ' A value of 0 means no triple has an unrecognized type. In that case the summing loop
            ' below does not run, and the result is 0.
            intRedni_brojPOSLJEDNJE_CIJEVI = 0
            For i = 1 To (UBound(words) + 1) / 3
                strDNcijev = words(UBound(words) - (i - 1) * 3 - 2)
                If strDNcijev = "Revizija" Or strDNcijev = "Redukcija" Or strDNcijev = "Cijev" Or strDNcijev = "Z_kapa" Then
                Else
                    ' The loop runs from the string end toward the start and overwrites this value
                    ' each time. It ends holding the largest i, which is the unknown-type triple
                    ' nearest the string start.
                    intRedni_brojPOSLJEDNJE_CIJEVI = i
                End If
            Next

            'broj DN za odredivanje duljine cijevi i kapa projektiranja
            dblDNprvi = 2.5
            dblDNdrugi = 2.5
            dblDNzadnji = 2.5
            dblDUZ_ENERG = 0.6
            ' When the marker is the last triple, the marker index is 1 and this loop also does
            ' not run. The marker triple itself is never summed.
            For IntN = 1 To intRedni_brojPOSLJEDNJE_CIJEVI - 1
                ' IntI counts down from the marker index minus one to 1. For a marker at index 4,
                ' the triples at indices 3, 2 and 1 are visited in that order, ending with the
                ' string's last triple.
                IntI = intRedni_brojPOSLJEDNJE_CIJEVI - IntN
                idxTip = UBound(words) - (IntI - 1) * 3 - 2
                strPrekontrola = words(idxTip)
                idxDN = UBound(words) - (IntI - 1) * 3 - 1
                If words(idxDN) = "DN 32" Then dblDNprvi = 2.5
                If words(idxDN) = "DN 50" Or words(idxDN) = "DN 56" Then dblDNprvi = 2.8125
                If words(idxDN) = "DN 70" Or words(idxDN) = "DN 75" Or words(idxDN) = "DN 80" Then dblDNprvi = 3.125
                If words(idxDN) = "DN 100" Or words(idxDN) = "DN 110" Then dblDNprvi = 3.4375
                If words(idxDN) = "DN 125" Then dblDNprvi = 3.90625
                If words(idxDN) = "DN 150" Or words(idxDN) = "DN 160" Then dblDNprvi = 5
                If words(idxDN) = "DN 200" Then dblDNprvi = 6.25
                If words(idxDN) = "DN 250" Then dblDNprvi = 7.8125

                If words(idxDN) = "DN 40/32" Then dblDNdrugi = 2.65625 : dblDNzadnji = 2.5
                If words(idxDN) = "DN 50/40" Or words(idxDN) = "DN 56/40" Then dblDNdrugi = 2.8125 : dblDNzadnji = 2.65625
                If words(idxDN) = "DN 70/56" Or words(idxDN) = "DN 75/50" Or words(idxDN) = "DN 80/50" Then dblDNdrugi = 3.125 : dblDNzadnji = 2.8125
                If words(idxDN) = "DN 100/70" Or words(idxDN) = "DN 110/75" Or words(idxDN) = "DN 100/80" Then dblDNdrugi = 3.4375 : dblDNzadnji = 3.125
                If words(idxDN) = "DN 125/100" Or words(idxDN) = "DN 125/110" Then dblDNdrugi = 3.90625 : dblDNzadnji = 3.4375
                If words(idxDN) = "DN 150/125" Or words(idxDN) = "DN 160/125" Then dblDNdrugi = 5 : dblDNzadnji = 3.90625
                If words(idxDN) = "DN 200/150" Or words(idxDN) = "DN 200/160" Then dblDNdrugi = 6.25 : dblDNzadnji = 5
                If words(idxDN) = "DN 250/200" Then dblDNdrugi = 7.8125 : dblDNzadnji = 6.25

                If words(idxTip) = "Cijev" Then
                    dubUCIJEV = dubUCIJEV + CType(words(UBound(words) - (IntI - 1) * 3), Double) * 100 + 2.4 * dblDNprvi * dblDUZ_ENERG + 0.4 * dblDNprvi
                End If
                If words(idxTip) = "Revizija" Then
                    dubUCIJEV = dubUCIJEV + 4.4 * dblDNprvi * dblDUZ_ENERG + 2.3 * dblDNprvi + 0.4 * dblDNprvi - (2.4 * dblDNprvi * dblDUZ_ENERG + 0.4 * dblDNprvi) + 4.4 * dblDNprvi * dblDUZ_ENERG + 2.3 * dblDNprvi + 0.4 * dblDNprvi
                End If
                If words(idxTip) = "Z_kapa" Then
                    dubUCIJEV = dubUCIJEV + 0.4 * dblDNprvi * dblDUZ_ENERG
                End If
                If words(idxTip) = "Redukcija" Then
                    dubUCIJEV = dubUCIJEV + 4.4 * dblDNdrugi * dblDUZ_ENERG + 0.4 * dblDNdrugi + 4.4 * dblDNzadnji * dblDUZ_ENERG + 0.4 * dblDNzadnji - (2.4 * dblDNzadnji * dblDUZ_ENERG + 0.4 * dblDNzadnji)
                End If
            Next
            ' Unknown-type triples after the marker add nothing, but their DN words still update
            ' the factors.
            zbrajanje2_dn1_1 = dubUCIJEV
        Else
            zbrajanje2_dn1_1 = dubUCIJEV
        End If

    End Function
    ''' <summary>
    ''' Sums only the triples between the string start and the marker, walking from the one next to
    ''' the marker toward the start. With no marker this sums every triple, the same way
    ''' zbrajanje_dn1_1 does.
    ''' </summary>
    Function zbrajanje3_dn1_1(ByVal strpodatak15 As String) As Double
        Dim dubUCIJEV As Double = 0
        Dim idxTip As Integer
        Dim strPrekontrola, strDNcijev As String
        Dim i, idxDN, intRedni_brojPOSLJEDNJE_CIJEVI As Integer
        Dim dblDNprvi, dblDNdrugi, dblDNzadnji As Double
        Dim dblDUZ_ENERG As Double

        If strpodatak15 <> "IssObjekt" Then

            Dim words() As String
            words = strpodatak15.Split(";"c)

            ' This is the same marker search as in zbrajanje2_dn1_1. The marker index is 0 when
            ' every type is one of the four known names.
            intRedni_brojPOSLJEDNJE_CIJEVI = 0
            For i = 1 To (UBound(words) + 1) / 3
                strDNcijev = words(UBound(words) - (i - 1) * 3 - 2)
                If strDNcijev = "Revizija" Or strDNcijev = "Redukcija" Or strDNcijev = "Cijev" Or strDNcijev = "Z_kapa" Then
                Else
                    intRedni_brojPOSLJEDNJE_CIJEVI = i
                End If
            Next

            'broj DN za odredivanje duljine cijevi i kapa projektiranja
            dblDNprvi = 2.5
            dblDNdrugi = 2.5
            dblDNzadnji = 2.5
            dblDUZ_ENERG = 0.6
            ' The loop starts just past the marker index, so the marker triple and everything
            ' after it in the string are skipped. Factors start from the 2.5 defaults and are not
            ' inherited from the skipped triples. When the marker is the first triple, the start
            ' exceeds the end and the function returns 0.
            For i = intRedni_brojPOSLJEDNJE_CIJEVI + 1 To (UBound(words) + 1) / 3
                idxTip = UBound(words) - (i - 1) * 3 - 2
                strPrekontrola = words(idxTip)
                idxDN = UBound(words) - (i - 1) * 3 - 1
                If words(idxDN) = "DN 32" Then dblDNprvi = 2.5
                If words(idxDN) = "DN 50" Or words(idxDN) = "DN 56" Then dblDNprvi = 2.8125
                If words(idxDN) = "DN 70" Or words(idxDN) = "DN 75" Or words(idxDN) = "DN 80" Then dblDNprvi = 3.125
                If words(idxDN) = "DN 100" Or words(idxDN) = "DN 110" Then dblDNprvi = 3.4375
                If words(idxDN) = "DN 125" Then dblDNprvi = 3.90625
                If words(idxDN) = "DN 150" Or words(idxDN) = "DN 160" Then dblDNprvi = 5
                If words(idxDN) = "DN 200" Then dblDNprvi = 6.25
                If words(idxDN) = "DN 250" Then dblDNprvi = 7.8125

                If words(idxDN) = "DN 40/32" Then dblDNdrugi = 2.65625 : dblDNzadnji = 2.5
                If words(idxDN) = "DN 50/40" Or words(idxDN) = "DN 56/40" Then dblDNdrugi = 2.8125 : dblDNzadnji = 2.65625
                If words(idxDN) = "DN 70/56" Or words(idxDN) = "DN 75/50" Or words(idxDN) = "DN 80/50" Then dblDNdrugi = 3.125 : dblDNzadnji = 2.8125
                If words(idxDN) = "DN 100/70" Or words(idxDN) = "DN 110/75" Or words(idxDN) = "DN 100/80" Then dblDNdrugi = 3.4375 : dblDNzadnji = 3.125
                If words(idxDN) = "DN 125/100" Or words(idxDN) = "DN 125/110" Then dblDNdrugi = 3.90625 : dblDNzadnji = 3.4375
                If words(idxDN) = "DN 150/125" Or words(idxDN) = "DN 160/125" Then dblDNdrugi = 5 : dblDNzadnji = 3.90625
                If words(idxDN) = "DN 200/150" Or words(idxDN) = "DN 200/160" Then dblDNdrugi = 6.25 : dblDNzadnji = 5
                If words(idxDN) = "DN 250/200" Then dblDNdrugi = 7.8125 : dblDNzadnji = 6.25

                If words(idxTip) = "Cijev" Then
                    ' The same per-type amounts as in the other two functions apply here. For
                    ' example, "Cijev;DN 50;2" adds 200 + 2.4·2.8125·0.6 + 0.4·2.8125 = 200 + 4.05
                    ' + 1.125 = 205.175.
                    dubUCIJEV = dubUCIJEV + CType(words(UBound(words) - (i - 1) * 3), Double) * 100 + 2.4 * dblDNprvi * dblDUZ_ENERG + 0.4 * dblDNprvi
                End If
                If words(idxTip) = "Revizija" Then
                    dubUCIJEV = dubUCIJEV + 4.4 * dblDNprvi * dblDUZ_ENERG + 2.3 * dblDNprvi + 0.4 * dblDNprvi - (2.4 * dblDNprvi * dblDUZ_ENERG + 0.4 * dblDNprvi) + 4.4 * dblDNprvi * dblDUZ_ENERG + 2.3 * dblDNprvi + 0.4 * dblDNprvi
                End If
                If words(idxTip) = "Z_kapa" Then
                    dubUCIJEV = dubUCIJEV + 0.4 * dblDNprvi * dblDUZ_ENERG
                End If
                If words(idxTip) = "Redukcija" Then
                    dubUCIJEV = dubUCIJEV + 4.4 * dblDNdrugi * dblDUZ_ENERG + 0.4 * dblDNdrugi + 4.4 * dblDNzadnji * dblDUZ_ENERG + 0.4 * dblDNzadnji - (2.4 * dblDNzadnji * dblDUZ_ENERG + 0.4 * dblDNzadnji)
                End If
            Next
            ' The result covers only the part of the string ahead of the marker, so added to
            ' zbrajanje2_dn1_1 it can differ from a full sum because the factors carry over
            ' differently.
            zbrajanje3_dn1_1 = dubUCIJEV
        Else
            zbrajanje3_dn1_1 = dubUCIJEV
        End If

    End Function

End Module
