' Turns a semicolon-separated chain of triples (element type; DN size; length) into one summed
' length figure, reading the triples from the end of the string toward its start. Each triple's DN
' text sets width c1 (single sizes) or widths c2 and c3 (reduction pairs, larger then smaller),
' and its element type picks a formula: Cijev adds its length times 100 plus width terms, while
' Revizija, Z_kapa and Redukcija add only width terms. zbrajanje_dn1_1 sums the whole chain; the
' other two first find the triple of any other type nearest the start of the string and then sum
' only the triples after it or before it. Widths carry over from one triple to the next, so the
' order in which a function walks the triples can change its total.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports System.Math
Imports Newtonsoft.Json

Imports Teigha.GraphicsInterface
Imports Teigha.Geometry

Partial Public Module Module1
    
    ''' <summary>
    ''' Sums every triple, starting with the last one in the string. For the input "Cijev;DN
    ''' 110;1.5" the single triple gives 1.5*100 + 2.4*3.4375*0.6 + 0.4*3.4375 = 150 + 4.95 + 1.375
    ''' = 156.325. The length text is converted to Double implicitly, so its parsing follows the
    ''' current culture.
    ''' </summary>
    Public Function zbrajanje_dn1_1(strpodatak15 As String) As Double

        Dim i, j As Integer, strpodatak14 As String, strc12 As String, strdn12 As String
        Dim zbroj, VelikaDN, MalaDN, c1, c2, c3, pi_konstanta, zavojnica As Double
        zbroj = 0
        ' Only the exact text IssObjekt short-circuits to 0. An empty string splits into one
        ' element, so the loop bound rounds to 0, the loop does not run and 0 is returned as well.
        If strpodatak15 = "IssObjekt" Then Return zbroj

        Dim pomocno() As String
        pomocno = strpodatak15.Split(";")
        ' Widths start at the DN 32 value and are reassigned only when a triple's DN text matches
        ' a listed size, so a triple with an unlisted DN reuses the width left by the triple
        ' visited before it.
        c1 = 2.5
        c2 = 2.5
        c3 = 2.5
        pi_konstanta = 0.6

        ' Group i counts from the end: element UBound-(i-1)*3 is the length, the one before it the
        ' DN text, and the one before that the element type. The bound is a Double rounded to
        ' Integer, so the split must yield a multiple of three elements for every index to stay in
        ' range.
        For i = 1 To (UBound(pomocno) + 1) / 3
            strpodatak14 = pomocno(UBound(pomocno) - (i - 1) * 3 - 2)
            strdn12 = pomocno(UBound(pomocno) - (i - 1) * 3 - 1)

            If strdn12 = "DN 32" Then
                c1 = 2.5
            End If
            If strdn12 = "DN 50" Or strdn12 = "DN 56" Then
                c1 = 2.8125
            End If
            If strdn12 = "DN 70" Or strdn12 = "DN 75" Or strdn12 = "DN 80" Then
                c1 = 3.125
            End If
            If strdn12 = "DN 100" Or strdn12 = "DN 110" Then
                c1 = 3.4375
            End If
            If strdn12 = "DN 125" Then
                c1 = 3.90625
            End If
            If strdn12 = "DN 150" Or strdn12 = "DN 160" Then
                c1 = 5.0
            End If
            If strdn12 = "DN 200" Then
                c1 = 6.25
            End If
            If strdn12 = "DN 250" Then
                c1 = 7.8125
            End If

            ' A reduction size sets c2 from its larger diameter and c3 from its smaller one,
            ' matching the single-size widths where that diameter appears above; for example, DN
            ' 110/75 gives c2 3.4375 and c3 3.125.
            If strdn12 = "DN 40/32" Then
                c2 = 2.65625
                c3 = 2.5
            End If
            If strdn12 = "DN 50/40" Or strdn12 = "DN 56/40" Then
                c2 = 2.8125
                c3 = 2.65625
            End If
            If strdn12 = "DN 70/56" Or strdn12 = "DN 75/50" Or strdn12 = "DN 80/50" Then
                c2 = 3.125
                c3 = 2.8125
            End If
            If strdn12 = "DN 100/70" Or strdn12 = "DN 110/75" Or strdn12 = "DN 100/80" Then
                c2 = 3.4375
                c3 = 3.125
            End If
            If strdn12 = "DN 125/100" Or strdn12 = "DN 125/110" Then
                c2 = 3.90625
                c3 = 3.4375
            End If
            If strdn12 = "DN 150/125" Or strdn12 = "DN 160/125" Then
                c2 = 5.0
                c3 = 3.90625
            End If
            If strdn12 = "DN 200/150" Or strdn12 = "DN 200/160" Then
                c2 = 6.25
                c3 = 5.0
            End If
            If strdn12 = "DN 250/200" Then
                c2 = 7.8125
                c3 = 6.25
            End If

            'zavojnica
            If strpodatak14 = "Cijev" Then
                'RAČUNANJE DULJINE ŽLIJEBA
                ' DN 32 ----------- 2.5*2.4py ; 2.5 - širina žlijeba
                'DN 50 / DN 56 ---- 2.8125*2.4py 2.8125 - širina žlijeba
                'DN 70 / DN 75 / DN 80 --------- 3.125*2.4py ; 3.125 - širina žlijeba
                'DN 100 / DN 110 --------------- 3.4375*2.4py ;3.4375 - širina žlijeba
                'DN 125 ------------------------ 3,90625*2.4py ; 3,90625 -Å¡irina žlijeba
                'DN 150 / DN 160 --------------- 5*2.4py 5 -- - širina žlijeba
                'DN 200 --- 6.25*2.4py 6.25 - širina žlijeba
                'DN 250 ---- 7.8125*2.4py ; 7.8125 - širina žlijeba
                zbroj = zbroj + pomocno(UBound(pomocno) - (i - 1) * 3) * 100 + 2.4 * c1 * pi_konstanta + 0.4 * c1
            End If

            ' ova 4 IF-a su 2. dio nove lege RAČUNANJE DULJINE ŽLIJEBA
            If strpodatak14 = "Revizija" Then
                ' Reduces to 8.84*c1: the two 4.4/2.3/0.4 blocks give 2*5.34*c1, and the
                ' subtracted pipe-end block removes 1.84*c1. With c1 = 2.5 this adds 22.1.
                zbroj = zbroj + 4.4 * c1 * pi_konstanta + 2.3 * c1 + 0.4 * c1 - (2.4 * c1 * pi_konstanta + 0.4 * c1) + 4.4 * c1 * pi_konstanta + 2.3 * c1 + 0.4 * c1
                ' ovdje je koeficijent 2.4 jer je to ostatak zavojnice do revizije U cilju prikaza koeficijenta 4.4 u legendi ove tri linije se oduzmu i pribroje
            End If
            'kapa , koeficijent 0.4 jer kapa stane na tu širinu 5.7px
            If strpodatak14 = "Z_kapa" Then zbroj = zbroj + 0.4 * c1 * pi_konstanta
            'redukcija
            If strpodatak14 = "Redukcija" Then
                ' Reduces to 3.04*c2 + 1.2*c3, because the c3 block minus the subtracted pipe-end
                ' block leaves 1.2*c3. For DN 110/75 this adds 10.45 + 3.75 = 14.2.
                zbroj = zbroj + 4.4 * c2 * pi_konstanta + 0.4 * c2 + 4.4 * c3 * pi_konstanta + 0.4 * c3 - (2.4 * c3 * pi_konstanta + 0.4 * c3)
            End If
        Next
        Return zbroj
    End Function

    ' - dn1_1 metode zbrajaju vrijednosti sve dok ne dodto do redukcije pretpostavimo da je dn1_1-ovo cijev takodjer

    Public Function zbrajanje2_dn1_1(strpodatak15 As String) As Double
        ' Sums only the triples that lie between the marker triple (a type other than the four
        ' known ones) and the end of the string.
        Dim h, i, j As Integer, strpodatak14 As String, strc12 As String
        Dim zbroj, VelikaDN, MalaDN, c1, c2, c3, pi_konstanta, zavojnica As Double
        Dim indeks_ne_cijev As Integer = 0
        zbroj = 0
        Dim strdn12 As String
        If strpodatak15 = "IssObjekt" Then Return zbroj

        Dim pomocno() As String
        pomocno = strpodatak15.Split(";")
        ' Records the largest group number whose type is none of the four known types. Because
        ' groups count from the end, this is the marker nearest the start of the string; if no
        ' triple qualifies, the value stays 0.
        For i = 1 To (UBound(pomocno) + 1) / 3
            strpodatak14 = pomocno(UBound(pomocno) - (i - 1) * 3 - 2)
            If strpodatak14 = "Revizija" Or strpodatak14 = "Redukcija" Or strpodatak14 = "Cijev" Or strpodatak14 = "Z_kapa" Then
            Else
                indeks_ne_cijev = i
            End If
        Next

        c1 = 2.5
        c2 = 2.5
        c3 = 2.5
        pi_konstanta = 0.6
        ' h runs from indeks_ne_cijev-1 down to 1, so the triple right after the marker is visited
        ' first and the last triple of the string last, the reverse of the order in
        ' zbrajanje_dn1_1. With no marker, or with the marker as the last triple, the loop is
        ' empty and 0 is returned.
        For j = 1 To indeks_ne_cijev - 1
            h = indeks_ne_cijev - j
            strpodatak14 = pomocno(UBound(pomocno) - (h - 1) * 3 - 2)
            strdn12 = pomocno(UBound(pomocno) - (h - 1) * 3 - 1)
            ' Another unknown-type triple after the marker adds nothing, but its DN text can still
            ' change the widths used by the triples visited after it.
            If strdn12 = "DN 32" Then
                c1 = 2.5
            End If
            If strdn12 = "DN 50" Or strdn12 = "DN 56" Then
                c1 = 2.8125
            End If
            If strdn12 = "DN 70" Or strdn12 = "DN 75" Or strdn12 = "DN 80" Then
                c1 = 3.125
            End If
            If strdn12 = "DN 100" Or strdn12 = "DN 110" Then
                c1 = 3.4375
            End If
            If strdn12 = "DN 125" Then
                c1 = 3.90625
            End If
            If strdn12 = "DN 150" Or strdn12 = "DN 160" Then
                c1 = 5.0
            End If
            If strdn12 = "DN 200" Then
                c1 = 6.25
            End If
            If strdn12 = "DN 250" Then
                c1 = 7.8125
            End If
            If strdn12 = "DN 40/32" Then
                c2 = 2.65625
                c3 = 2.5
            End If
            If strdn12 = "DN 50/40" Or strdn12 = "DN 56/40" Then
                c2 = 2.8125
                c3 = 2.65625
            End If
            If strdn12 = "DN 70/56" Or strdn12 = "DN 75/50" Or strdn12 = "DN 80/50" Then
                c2 = 3.125
                c3 = 2.8125
            End If
            If strdn12 = "DN 100/70" Or strdn12 = "DN 110/75" Or strdn12 = "DN 100/80" Then
                c2 = 3.4375
                c3 = 3.125
            End If
            If strdn12 = "DN 125/100" Or strdn12 = "DN 125/110" Then
                c2 = 3.90625
                c3 = 3.4375
            End If
            If strdn12 = "DN 150/125" Or strdn12 = "DN 160/125" Then
                c2 = 5.0
                c3 = 3.90625
            End If
            If strdn12 = "DN 200/150" Or strdn12 = "DN 200/160" Then
                c2 = 6.25
                c3 = 5.0
            End If
            If strdn12 = "DN 250/200" Then
                c2 = 7.8125
                c3 = 6.25
            End If

            'zavojnica
            If strpodatak14 = "Cijev" Then zbroj = zbroj + pomocno(UBound(pomocno) - (h - 1) * 3) * 100 + 2.4 * c1 * pi_konstanta + 0.4 * c1
            ' ova 4 IF-a su 2. dio nove lege RAČUNANJE DULJINE ŽLIJEBA
            If strpodatak14 = "Revizija" Then
                ' Same per-type terms as in zbrajanje_dn1_1, indexed by h, so a Revizija adds
                ' 8.84*c1 and a Redukcija adds 3.04*c2 + 1.2*c3.
                zbroj = zbroj + 4.4 * c1 * pi_konstanta + 2.3 * c1 + 0.4 * c1 - (2.4 * c1 * pi_konstanta + 0.4 * c1) + 4.4 * c1 * pi_konstanta + 2.3 * c1 + 0.4 * c1
                ' ovdje je koeficijent 2.4 jer je to ostatak zavojnice do revizije U cilju prikaza koeficijenta 4.4 u legendi ove tri linije se oduzmu i pribroje
            End If
            'kapa , koeficijent 0.4 jer kapa stane na tu širinu 5.7px
            If strpodatak14 = "Z_kapa" Then zbroj = zbroj + 0.4 * c1 * pi_konstanta
            'redukcija
            If strpodatak14 = "Redukcija" Then
                zbroj = zbroj + 4.4 * c2 * pi_konstanta + 0.4 * c2 + 4.4 * c3 * pi_konstanta + 0.4 * c3 - (2.4 * c3 * pi_konstanta + 0.4 * c3)
            End If

        Next

        'RACUNANJE DN 1'1
        Return zbroj
    End Function

    ' **3**
    Public Function zbrajanje3_dn1_1(strpodatak15 As String) As Double
        ' Sums the triples between the start of the string and the marker triple, moving from the
        ' marker toward the start.
        Dim i, k As Integer, strpodatak14 As String, strc12 As String
        Dim zbroj, VelikaDN, MalaDN, c1, c2, c3, pi_konstanta, zavojnica As Double
        Dim indeks_ne_cijev, a As Integer
        indeks_ne_cijev = 0
        zbroj = 0
        Dim strdn12 As String
        If strpodatak15 = "IssObjekt" Then Return zbroj

        Dim pomocno() As String
        pomocno = strpodatak15.Split(";")
        ' Same marker search as in zbrajanje2_dn1_1, so both functions split the chain at the same
        ' triple.
        For i = 1 To (UBound(pomocno) + 1) / 3
            strpodatak14 = pomocno(UBound(pomocno) - (i - 1) * 3 - 2)
            If strpodatak14 = "Revizija" Or strpodatak14 = "Redukcija" Or strpodatak14 = "Cijev" Or strpodatak14 = "Z_kapa" Then
            Else
                indeks_ne_cijev = i
            End If
        Next

        c1 = 2.5
        c2 = 2.5
        c3 = 2.5
        pi_konstanta = 0.6

        ' Starting at indeks_ne_cijev+1 skips the marker and everything after it. With no marker,
        ' a is 1 and the whole chain is summed in the same order as zbrajanje_dn1_1, giving the
        ' same total; with the marker as the first triple of the string, the loop is empty.
        a = indeks_ne_cijev + 1
        For k = a To (UBound(pomocno) + 1) / 3
            strpodatak14 = pomocno(UBound(pomocno) - (k - 1) * 3 - 2)
            strdn12 = pomocno(UBound(pomocno) - (k - 1) * 3 - 1)
            ' Widths reset to 2.5 before this loop, so the first triple past the marker with an
            ' unlisted DN uses 2.5 rather than a width from the other side of the marker.
            If strdn12 = "DN 32" Then
                c1 = 2.5
            End If
            If strdn12 = "DN 50" Or strdn12 = "DN 56" Then
                c1 = 2.8125
            End If
            If strdn12 = "DN 70" Or strdn12 = "DN 75" Or strdn12 = "DN 80" Then
                c1 = 3.125
            End If
            If strdn12 = "DN 100" Or strdn12 = "DN 110" Then
                c1 = 3.4375
            End If
            If strdn12 = "DN 125" Then
                c1 = 3.90625
            End If
            If strdn12 = "DN 150" Or strdn12 = "DN 160" Then
                c1 = 5.0
            End If
            If strdn12 = "DN 200" Then
                c1 = 6.25
            End If
            If strdn12 = "DN 250" Then
                c1 = 7.8125
            End If
            If strdn12 = "DN 40/32" Then
                c2 = 2.65625
                c3 = 2.5
            End If
            If strdn12 = "DN 50/40" Or strdn12 = "DN 56/40" Then
                c2 = 2.8125
                c3 = 2.65625
            End If
            If strdn12 = "DN 70/56" Or strdn12 = "DN 75/50" Or strdn12 = "DN 80/50" Then
                c2 = 3.125
                c3 = 2.8125
            End If
            If strdn12 = "DN 100/70" Or strdn12 = "DN 110/75" Or strdn12 = "DN 100/80" Then
                c2 = 3.4375
                c3 = 3.125
            End If
            If strdn12 = "DN 125/100" Or strdn12 = "DN 125/110" Then
                c2 = 3.90625
                c3 = 3.4375
            End If
            If strdn12 = "DN 150/125" Or strdn12 = "DN 160/125" Then
                c2 = 5.0
                c3 = 3.90625
            End If
            If strdn12 = "DN 200/150" Or strdn12 = "DN 200/160" Then
                c2 = 6.25
                c3 = 5.0
            End If
            If strdn12 = "DN 250/200" Then
                c2 = 7.8125
                c3 = 6.25
            End If

            'zavojnica
            If strpodatak14 = "Cijev" Then zbroj = zbroj + pomocno(UBound(pomocno) - (k - 1) * 3) * 100 + 2.4 * c1 * pi_konstanta + 0.4 * c1
            ' ova 4 IF-a su 2. dio nove lege RAČUNANJE DULJINE ŽLIJEBA
            If strpodatak14 = "Revizija" Then
                ' Adds the same 8.84*c1 as the other two functions; c1 here comes from the DN
                ' texts met while moving toward the start of the string.
                zbroj = zbroj + 4.4 * c1 * pi_konstanta + 2.3 * c1 + 0.4 * c1 - (2.4 * c1 * pi_konstanta + 0.4 * c1) + 4.4 * c1 * pi_konstanta + 2.3 * c1 + 0.4 * c1
                ' ovdje je koeficijent 2.4 jer je to ostatak zavojnice do revizije U cilju prikaza koeficijenta 4.4 u legendi ove tri linije se oduzmu i pribroje
            End If
            'kapa , koeficijent 0.4 jer kapa stane na tu širinu 5.7px
            If strpodatak14 = "Z_kapa" Then zbroj = zbroj + 0.4 * c1 * pi_konstanta
            'redukcija
            If strpodatak14 = "Redukcija" Then
                zbroj = zbroj + 4.4 * c2 * pi_konstanta + 0.4 * c2 + 4.4 * c3 * pi_konstanta + 0.4 * c3 - (2.4 * c3 * pi_konstanta + 0.4 * c3)
            End If

        Next
        ' Together with zbrajanje2_dn1_1, this covers every triple except the marker. The combined
        ' total can still differ from zbrajanje_dn1_1, because the triples after the marker are
        ' visited in the opposite order and start from reset widths.
        Return zbroj
    End Function

End Module
