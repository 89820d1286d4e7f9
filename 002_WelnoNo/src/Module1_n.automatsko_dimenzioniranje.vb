' Sizes a pipe automatically for a given flow. It picks a standard diameter for the current
' material, finds the full-pipe velocity by bisection on the Colebrook-White equation, and turns
' that velocity into full-pipe flow. It then reads the fill height and the part-full velocity from
' three 160-row ratio tables, which it refills on every call into the shared lists ODNOS_Q,
' ODNOS_H and ODNOS_V. When the flow is too close to capacity or the pipe fills too high, the
' outer loop retries with a larger request. It stops at the first size that passes both checks, or
' when the selector can no longer reach the request.
Imports System.Math

Partial Module Module1_n

    ''' <summary>
    ''' Sizes are in millimetres, because they are divided by 1000 to get metres. ukupni_protok is
    ''' compared with full-pipe flow in litres per second, and max_ispunjenost is compared with fill
    ''' height as a percentage of the diameter. The result is the chosen size as text.
    ''' </summary>
    Function automatsko_dimenzioniranje(ByVal ukupni_protok As Double, ByVal minimalni_profil As Double, ByVal max_ispunjenost As Double)

        ' The lists are cleared first so that repeated calls do not grow them past 160 rows, since
        ' the lookups below index them by position.
        ODNOS_Q.Clear()
        ODNOS_V.Clear()
        ODNOS_H.Clear()

        ' The indexed assignments below can only write to slots that already exist, so 160
        ' placeholder rows are added first.
        For j = 0 To 159
            ODNOS_Q.Add(0.0)
            ODNOS_H.Add(0.0)
            ODNOS_V.Add(0.0)
        Next

        ' ODNOS_Q is the search key for the ratio of actual flow to full-pipe flow. It rises from
        ' 0.001 to 1.0 in steps of 0.001 up to 0.02, then 0.002 up to 0.04, 0.005 up to 0.18, 0.01
        ' up to 0.8 and 0.005 up to 1.0. The same index in ODNOS_H and ODNOS_V gives the matching
        ' row.
        ODNOS_Q(0) = 0.001
        ODNOS_Q(1) = 0.002
        ODNOS_Q(2) = 0.003
        ODNOS_Q(3) = 0.004
        ODNOS_Q(4) = 0.005
        ODNOS_Q(5) = 0.006
        ODNOS_Q(6) = 0.007
        ODNOS_Q(7) = 0.008
        ODNOS_Q(8) = 0.009
        ODNOS_Q(9) = 0.01
        ODNOS_Q(10) = 0.011
        ODNOS_Q(11) = 0.012
        ODNOS_Q(12) = 0.013
        ODNOS_Q(13) = 0.014
        ODNOS_Q(14) = 0.015
        ODNOS_Q(15) = 0.016
        ODNOS_Q(16) = 0.017
        ODNOS_Q(17) = 0.018
        ODNOS_Q(18) = 0.019
        ODNOS_Q(19) = 0.02
        ODNOS_Q(20) = 0.022
        ODNOS_Q(21) = 0.024
        ODNOS_Q(22) = 0.026
        ODNOS_Q(23) = 0.028
        ODNOS_Q(24) = 0.03
        ODNOS_Q(25) = 0.032
        ODNOS_Q(26) = 0.034
        ODNOS_Q(27) = 0.036
        ODNOS_Q(28) = 0.038
        ODNOS_Q(29) = 0.04
        ODNOS_Q(30) = 0.045
        ODNOS_Q(31) = 0.05
        ODNOS_Q(32) = 0.055
        ODNOS_Q(33) = 0.06
        ODNOS_Q(34) = 0.065
        ODNOS_Q(35) = 0.07
        ODNOS_Q(36) = 0.075
        ODNOS_Q(37) = 0.08
        ODNOS_Q(38) = 0.085
        ODNOS_Q(39) = 0.09
        ODNOS_Q(40) = 0.095
        ODNOS_Q(41) = 0.1
        ODNOS_Q(42) = 0.105
        ODNOS_Q(43) = 0.11
        ODNOS_Q(44) = 0.115
        ODNOS_Q(45) = 0.12
        ODNOS_Q(46) = 0.125
        ODNOS_Q(47) = 0.13
        ODNOS_Q(48) = 0.135
        ODNOS_Q(49) = 0.14
        ODNOS_Q(50) = 0.145
        ODNOS_Q(51) = 0.15
        ODNOS_Q(52) = 0.155
        ODNOS_Q(53) = 0.16
        ODNOS_Q(54) = 0.165
        ODNOS_Q(55) = 0.17
        ODNOS_Q(56) = 0.175
        ODNOS_Q(57) = 0.18
        ODNOS_Q(58) = 0.19
        ODNOS_Q(59) = 0.2
        ODNOS_Q(60) = 0.21
        ODNOS_Q(61) = 0.22
        ODNOS_Q(62) = 0.23
        ODNOS_Q(63) = 0.24
        ODNOS_Q(64) = 0.25
        ODNOS_Q(65) = 0.26
        ODNOS_Q(66) = 0.27
        ODNOS_Q(67) = 0.28
        ODNOS_Q(68) = 0.29
        ODNOS_Q(69) = 0.3
        ODNOS_Q(70) = 0.31
        ODNOS_Q(71) = 0.32
        ODNOS_Q(72) = 0.33
        ODNOS_Q(73) = 0.34
        ODNOS_Q(74) = 0.35
        ODNOS_Q(75) = 0.36
        ODNOS_Q(76) = 0.37
        ODNOS_Q(77) = 0.38
        ODNOS_Q(78) = 0.39
        ODNOS_Q(79) = 0.4
        ODNOS_Q(80) = 0.41
        ODNOS_Q(81) = 0.42
        ODNOS_Q(82) = 0.43
        ODNOS_Q(83) = 0.44
        ODNOS_Q(84) = 0.45
        ODNOS_Q(85) = 0.46
        ODNOS_Q(86) = 0.47
        ODNOS_Q(87) = 0.48
        ODNOS_Q(88) = 0.49
        ODNOS_Q(89) = 0.5
        ODNOS_Q(90) = 0.51
        ODNOS_Q(91) = 0.52
        ODNOS_Q(92) = 0.53
        ODNOS_Q(93) = 0.54
        ODNOS_Q(94) = 0.55
        ODNOS_Q(95) = 0.56
        ODNOS_Q(96) = 0.57
        ODNOS_Q(97) = 0.58
        ODNOS_Q(98) = 0.59
        ODNOS_Q(99) = 0.6
        ODNOS_Q(100) = 0.61
        ODNOS_Q(101) = 0.62
        ODNOS_Q(102) = 0.63
        ODNOS_Q(103) = 0.64
        ODNOS_Q(104) = 0.65
        ODNOS_Q(105) = 0.66
        ODNOS_Q(106) = 0.67
        ODNOS_Q(107) = 0.68
        ODNOS_Q(108) = 0.69
        ODNOS_Q(109) = 0.7
        ODNOS_Q(110) = 0.71
        ODNOS_Q(111) = 0.72
        ODNOS_Q(112) = 0.73
        ODNOS_Q(113) = 0.74
        ODNOS_Q(114) = 0.75
        ODNOS_Q(115) = 0.76
        ODNOS_Q(116) = 0.77
        ODNOS_Q(117) = 0.78
        ODNOS_Q(118) = 0.79
        ODNOS_Q(119) = 0.8
        ODNOS_Q(120) = 0.805
        ODNOS_Q(121) = 0.81
        ODNOS_Q(122) = 0.815
        ODNOS_Q(123) = 0.82
        ODNOS_Q(124) = 0.825
        ODNOS_Q(125) = 0.83
        ODNOS_Q(126) = 0.835
        ODNOS_Q(127) = 0.84
        ODNOS_Q(128) = 0.845
        ODNOS_Q(129) = 0.85
        ODNOS_Q(130) = 0.855
        ODNOS_Q(131) = 0.86
        ODNOS_Q(132) = 0.865
        ODNOS_Q(133) = 0.87
        ODNOS_Q(134) = 0.875
        ODNOS_Q(135) = 0.88
        ODNOS_Q(136) = 0.885
        ODNOS_Q(137) = 0.89
        ODNOS_Q(138) = 0.895
        ODNOS_Q(139) = 0.9
        ODNOS_Q(140) = 0.905
        ODNOS_Q(141) = 0.91
        ODNOS_Q(142) = 0.915
        ODNOS_Q(143) = 0.92
        ODNOS_Q(144) = 0.925
        ODNOS_Q(145) = 0.93
        ODNOS_Q(146) = 0.935
        ODNOS_Q(147) = 0.94
        ODNOS_Q(148) = 0.945
        ODNOS_Q(149) = 0.95
        ODNOS_Q(150) = 0.955
        ODNOS_Q(151) = 0.96
        ODNOS_Q(152) = 0.965
        ODNOS_Q(153) = 0.97
        ODNOS_Q(154) = 0.975
        ODNOS_Q(155) = 0.98
        ODNOS_Q(156) = 0.985
        ODNOS_Q(157) = 0.99
        ODNOS_Q(158) = 0.995
        ODNOS_Q(159) = 1.0

        ' ODNOS_H holds the fill-height-to-diameter ratio for each flow row and rises from 0.023
        ' to 1.0. It is read as an interpolated result and is also searched as a key in the
        ' velocity lookup, so it must stay ascending.
        ODNOS_H(0) = 0.023
        ODNOS_H(1) = 0.032
        ODNOS_H(2) = 0.038
        ODNOS_H(3) = 0.044
        ODNOS_H(4) = 0.049
        ODNOS_H(5) = 0.053
        ODNOS_H(6) = 0.057
        ODNOS_H(7) = 0.061
        ODNOS_H(8) = 0.065
        ODNOS_H(9) = 0.068
        ODNOS_H(10) = 0.071
        ODNOS_H(11) = 0.074
        ODNOS_H(12) = 0.077
        ODNOS_H(13) = 0.08
        ODNOS_H(14) = 0.083
        ODNOS_H(15) = 0.086
        ODNOS_H(16) = 0.088
        ODNOS_H(17) = 0.091
        ODNOS_H(18) = 0.093
        ODNOS_H(19) = 0.095
        ODNOS_H(20) = 0.1
        ODNOS_H(21) = 0.104
        ODNOS_H(22) = 0.108
        ODNOS_H(23) = 0.112
        ODNOS_H(24) = 0.116
        ODNOS_H(25) = 0.12
        ODNOS_H(26) = 0.123
        ODNOS_H(27) = 0.127
        ODNOS_H(28) = 0.13
        ODNOS_H(29) = 0.134
        ODNOS_H(30) = 0.141
        ODNOS_H(31) = 0.149
        ODNOS_H(32) = 0.156
        ODNOS_H(33) = 0.163
        ODNOS_H(34) = 0.17
        ODNOS_H(35) = 0.176
        ODNOS_H(36) = 0.182
        ODNOS_H(37) = 0.188
        ODNOS_H(38) = 0.194
        ODNOS_H(39) = 0.2
        ODNOS_H(40) = 0.205
        ODNOS_H(41) = 0.211
        ODNOS_H(42) = 0.216
        ODNOS_H(43) = 0.221
        ODNOS_H(44) = 0.226
        ODNOS_H(45) = 0.231
        ODNOS_H(46) = 0.236
        ODNOS_H(47) = 0.241
        ODNOS_H(48) = 0.245
        ODNOS_H(49) = 0.25
        ODNOS_H(50) = 0.255
        ODNOS_H(51) = 0.259
        ODNOS_H(52) = 0.263
        ODNOS_H(53) = 0.268
        ODNOS_H(54) = 0.272
        ODNOS_H(55) = 0.276
        ODNOS_H(56) = 0.281
        ODNOS_H(57) = 0.285
        ODNOS_H(58) = 0.293
        ODNOS_H(59) = 0.301
        ODNOS_H(60) = 0.309
        ODNOS_H(61) = 0.316
        ODNOS_H(62) = 0.324
        ODNOS_H(63) = 0.331
        ODNOS_H(64) = 0.339
        ODNOS_H(65) = 0.346
        ODNOS_H(66) = 0.353
        ODNOS_H(67) = 0.36
        ODNOS_H(68) = 0.367
        ODNOS_H(69) = 0.374
        ODNOS_H(70) = 0.381
        ODNOS_H(71) = 0.387
        ODNOS_H(72) = 0.397
        ODNOS_H(73) = 0.401
        ODNOS_H(74) = 0.407
        ODNOS_H(75) = 0.414
        ODNOS_H(76) = 0.42
        ODNOS_H(77) = 0.426
        ODNOS_H(78) = 0.433
        ODNOS_H(79) = 0.439
        ODNOS_H(80) = 0.445
        ODNOS_H(81) = 0.451
        ODNOS_H(82) = 0.458
        ODNOS_H(83) = 0.464
        ODNOS_H(84) = 0.47
        ODNOS_H(85) = 0.476
        ODNOS_H(86) = 0.482
        ODNOS_H(87) = 0.488
        ODNOS_H(88) = 0.494
        ODNOS_H(89) = 0.5
        ODNOS_H(90) = 0.506
        ODNOS_H(91) = 0.512
        ODNOS_H(92) = 0.519
        ODNOS_H(93) = 0.525
        ODNOS_H(94) = 0.531
        ODNOS_H(95) = 0.537
        ODNOS_H(96) = 0.543
        ODNOS_H(97) = 0.55
        ODNOS_H(98) = 0.556
        ODNOS_H(99) = 0.562
        ODNOS_H(100) = 0.568
        ODNOS_H(101) = 0.575
        ODNOS_H(102) = 0.581
        ODNOS_H(103) = 0.587
        ODNOS_H(104) = 0.594
        ODNOS_H(105) = 0.6
        ODNOS_H(106) = 0.607
        ODNOS_H(107) = 0.613
        ODNOS_H(108) = 0.62
        ODNOS_H(109) = 0.626
        ODNOS_H(110) = 0.633
        ODNOS_H(111) = 0.64
        ODNOS_H(112) = 0.646
        ODNOS_H(113) = 0.653
        ODNOS_H(114) = 0.66
        ODNOS_H(115) = 0.667
        ODNOS_H(116) = 0.675
        ODNOS_H(117) = 0.682
        ODNOS_H(118) = 0.689
        ODNOS_H(119) = 0.697
        ODNOS_H(120) = 0.701
        ODNOS_H(121) = 0.705
        ODNOS_H(122) = 0.709
        ODNOS_H(123) = 0.713
        ODNOS_H(124) = 0.717
        ODNOS_H(125) = 0.721
        ODNOS_H(126) = 0.725
        ODNOS_H(127) = 0.729
        ODNOS_H(128) = 0.734
        ODNOS_H(129) = 0.738
        ODNOS_H(130) = 0.742
        ODNOS_H(131) = 0.747
        ODNOS_H(132) = 0.751
        ODNOS_H(133) = 0.756
        ODNOS_H(134) = 0.761
        ODNOS_H(135) = 0.766
        ODNOS_H(136) = 0.77
        ODNOS_H(137) = 0.775
        ODNOS_H(138) = 0.781
        ODNOS_H(139) = 0.786
        ODNOS_H(140) = 0.791
        ODNOS_H(141) = 0.797
        ODNOS_H(142) = 0.803
        ODNOS_H(143) = 0.808
        ODNOS_H(144) = 0.814
        ODNOS_H(145) = 0.821
        ODNOS_H(146) = 0.827
        ODNOS_H(147) = 0.834
        ODNOS_H(148) = 0.841
        ODNOS_H(149) = 0.849
        ODNOS_H(150) = 0.856
        ODNOS_H(151) = 0.865
        ODNOS_H(152) = 0.874
        ODNOS_H(153) = 0.883
        ODNOS_H(154) = 0.894
        ODNOS_H(155) = 0.905
        ODNOS_H(156) = 0.919
        ODNOS_H(157) = 0.935
        ODNOS_H(158) = 0.956
        ODNOS_H(159) = 1.0

        ' ODNOS_V holds the ratio of part-full velocity to full-pipe velocity. It rises to 1.08
        ' around rows 120–126 and falls back to 1.0. It is only interpolated and never searched,
        ' so its rise and fall does not disturb any lookup.
        ODNOS_V(0) = 0.17
        ODNOS_V(1) = 0.21
        ODNOS_V(2) = 0.24
        ODNOS_V(3) = 0.26
        ODNOS_V(4) = 0.28
        ODNOS_V(5) = 0.29
        ODNOS_V(6) = 0.3
        ODNOS_V(7) = 0.32
        ODNOS_V(8) = 0.33
        ODNOS_V(9) = 0.34
        ODNOS_V(10) = 0.35
        ODNOS_V(11) = 0.36
        ODNOS_V(12) = 0.36
        ODNOS_V(13) = 0.37
        ODNOS_V(14) = 0.38
        ODNOS_V(15) = 0.39
        ODNOS_V(16) = 0.39
        ODNOS_V(17) = 0.4
        ODNOS_V(18) = 0.41
        ODNOS_V(19) = 0.41
        ODNOS_V(20) = 0.42
        ODNOS_V(21) = 0.43
        ODNOS_V(22) = 0.45
        ODNOS_V(23) = 0.45
        ODNOS_V(24) = 0.46
        ODNOS_V(25) = 0.47
        ODNOS_V(26) = 0.48
        ODNOS_V(27) = 0.49
        ODNOS_V(28) = 0.5
        ODNOS_V(29) = 0.5
        ODNOS_V(30) = 0.52
        ODNOS_V(31) = 0.54
        ODNOS_V(32) = 0.55
        ODNOS_V(33) = 0.57
        ODNOS_V(34) = 0.58
        ODNOS_V(35) = 0.59
        ODNOS_V(36) = 0.6
        ODNOS_V(37) = 0.61
        ODNOS_V(38) = 0.62
        ODNOS_V(39) = 0.63
        ODNOS_V(40) = 0.64
        ODNOS_V(41) = 0.65
        ODNOS_V(42) = 0.66
        ODNOS_V(43) = 0.67
        ODNOS_V(44) = 0.68
        ODNOS_V(45) = 0.69
        ODNOS_V(46) = 0.69
        ODNOS_V(47) = 0.7
        ODNOS_V(48) = 0.71
        ODNOS_V(49) = 0.72
        ODNOS_V(50) = 0.72
        ODNOS_V(51) = 0.73
        ODNOS_V(52) = 0.74
        ODNOS_V(53) = 0.74
        ODNOS_V(54) = 0.75
        ODNOS_V(55) = 0.76
        ODNOS_V(56) = 0.76
        ODNOS_V(57) = 0.77
        ODNOS_V(58) = 0.78
        ODNOS_V(59) = 0.79
        ODNOS_V(60) = 0.8
        ODNOS_V(61) = 0.81
        ODNOS_V(62) = 0.82
        ODNOS_V(63) = 0.83
        ODNOS_V(64) = 0.84
        ODNOS_V(65) = 0.85
        ODNOS_V(66) = 0.86
        ODNOS_V(67) = 0.86
        ODNOS_V(68) = 0.87
        ODNOS_V(69) = 0.88
        ODNOS_V(70) = 0.89
        ODNOS_V(71) = 0.89
        ODNOS_V(72) = 0.9
        ODNOS_V(73) = 0.91
        ODNOS_V(74) = 0.92
        ODNOS_V(75) = 0.92
        ODNOS_V(76) = 0.93
        ODNOS_V(77) = 0.93
        ODNOS_V(78) = 0.94
        ODNOS_V(79) = 0.95
        ODNOS_V(80) = 0.95
        ODNOS_V(81) = 0.96
        ODNOS_V(82) = 0.96
        ODNOS_V(83) = 0.97
        ODNOS_V(84) = 0.97
        ODNOS_V(85) = 0.98
        ODNOS_V(86) = 0.99
        ODNOS_V(87) = 0.99
        ODNOS_V(88) = 1.0
        ODNOS_V(89) = 1.0
        ODNOS_V(90) = 1.0
        ODNOS_V(91) = 1.01
        ODNOS_V(92) = 1.01
        ODNOS_V(93) = 1.02
        ODNOS_V(94) = 1.02
        ODNOS_V(95) = 1.02
        ODNOS_V(96) = 1.03
        ODNOS_V(97) = 1.03
        ODNOS_V(98) = 1.03
        ODNOS_V(99) = 1.04
        ODNOS_V(100) = 1.04
        ODNOS_V(101) = 1.04
        ODNOS_V(102) = 1.05
        ODNOS_V(103) = 1.05
        ODNOS_V(104) = 1.05
        ODNOS_V(105) = 1.05
        ODNOS_V(106) = 1.06
        ODNOS_V(107) = 1.06
        ODNOS_V(108) = 1.06
        ODNOS_V(109) = 1.06
        ODNOS_V(110) = 1.06
        ODNOS_V(111) = 1.07
        ODNOS_V(112) = 1.07
        ODNOS_V(113) = 1.07
        ODNOS_V(114) = 1.07
        ODNOS_V(115) = 1.07
        ODNOS_V(116) = 1.07
        ODNOS_V(117) = 1.07
        ODNOS_V(118) = 1.07
        ODNOS_V(119) = 1.07
        ODNOS_V(120) = 1.08
        ODNOS_V(121) = 1.08
        ODNOS_V(122) = 1.08
        ODNOS_V(123) = 1.08
        ODNOS_V(124) = 1.08
        ODNOS_V(125) = 1.08
        ODNOS_V(126) = 1.08
        ODNOS_V(127) = 1.07
        ODNOS_V(128) = 1.07
        ODNOS_V(129) = 1.07
        ODNOS_V(130) = 1.07
        ODNOS_V(131) = 1.07
        ODNOS_V(132) = 1.07
        ODNOS_V(133) = 1.07
        ODNOS_V(134) = 1.07
        ODNOS_V(135) = 1.07
        ODNOS_V(136) = 1.07
        ODNOS_V(137) = 1.07
        ODNOS_V(138) = 1.07
        ODNOS_V(139) = 1.07
        ODNOS_V(140) = 1.07
        ODNOS_V(141) = 1.07
        ODNOS_V(142) = 1.06
        ODNOS_V(143) = 1.06
        ODNOS_V(144) = 1.06
        ODNOS_V(145) = 1.06
        ODNOS_V(146) = 1.06
        ODNOS_V(147) = 1.05
        ODNOS_V(148) = 1.05
        ODNOS_V(149) = 1.05
        ODNOS_V(150) = 1.05
        ODNOS_V(151) = 1.04
        ODNOS_V(152) = 1.04
        ODNOS_V(153) = 1.04
        ODNOS_V(154) = 1.03
        ODNOS_V(155) = 1.03
        ODNOS_V(156) = 1.02
        ODNOS_V(157) = 1.02
        ODNOS_V(158) = 1.01
        ODNOS_V(159) = 1.0


        Dim profil As String
        Dim pun_profil As Double
        Dim promjer As Double
        Dim Hrapavost As Double
        Dim PromjerVM As Double
        Dim brojac1 As Double
        Dim minimalni_profil_STR As Double
        Dim velicina_profila_za_brojac As Double
        Dim velicina_profila_za_brojac_2 As Double
        ' This is the working request, which starts as the argument; the two retry counters later
        ' overwrite it.
        minimalni_profil_STR = minimalni_profil


        Do
            ' If Mat_kan matches none of the three materials, profil stays the original argument.
            ' Because this line resets it on every pass, a retry request above that argument
            ' triggers the exit check below.
            profil = CStr(minimalni_profil)
            If Mat_kan = "PVC" Then
                profil = odaberi_profil_prvi_put_PVC(minimalni_profil_STR)
            End If
            If Mat_kan = "As" Then
                profil = odaberi_profil_prvi_put_As(minimalni_profil_STR)
            End If
            If Mat_kan = "SML" Then
                profil = odaberi_profil_prvi_put_SML(minimalni_profil_STR)
            End If
            ' No standard size reaches the requested one, so the last selected size is kept.
            If CDbl(profil) < minimalni_profil_STR Then
                Exit Do
            End If

            ' The control's value is multiplied by 10 here and divided by 1000 below, so it is
            ' divided by 100 overall; for example, 0.5 becomes 0.005. It enters the friction
            ' relation in the place of the slope S in λ = 2gDS/v².
            PromjerVM = CDbl(mypalleteWD.NumericUpDown3.Value * 10)

            pun_profil = CDbl(profil)
            promjer = pun_profil
            ' The wall roughness is fixed at 1.0 mm, which becomes 0.001 m below.
            Hrapavost = 1.0
            ' The velocity bracket is 0 to 10 m/s. razlHH starts at 1 so that the first pass is
            ' evaluated.
            Dim pp1 As Double = 0
            Dim pp2 As Double = 10
            Dim razlHH As Double = 1
            Dim i As Double = 1

            'formula Colebrook-Whiteova za racunanje velicine protoka
            PromjerVM = PromjerVM / 1000
            promjer = promjer / 1000
            Hrapavost = Hrapavost / 1000
            i = 1

            ' Each evaluated pass halves the bracket [pp1, pp2]. The residual falls as the trial
            ' velocity rises, because λ varies as 1/v² while Re·√λ does not depend on v. A
            ' negative residual therefore means the trial is too fast, and it becomes the new
            ' upper bound.
            Do
                If Abs(razlHH) > 0.00001 Then
                    brojac1 = (pp1 + pp2) / 2

                    ' This is the Reynolds number v·D/ν, with a kinematic viscosity of 1.31e-6
                    ' m²/s.
                    Dim velH As Double = (brojac1 * promjer * 1000000) / 1.31

                    ' This is the friction factor from Darcy-Weisbach solved for λ, where 19.62 is
                    ' 2g. The midpoint never reaches zero, since the first midpoint is 5 and the
                    ' lower bound only moves up.
                    Dim velc As Double = 19.62 * promjer * PromjerVM / brojac1 ^ 2

                    ' Colebrook-White is rearranged as 10^(-1/(2√λ)) = 2.51/(Re√λ) + k/(3.71D).
                    ' zag is the left side, and r3 below is the right side.
                    Dim zag As Double = 10 ^ (-1 / (2 * Math.Sqrt(velc)))

                    Dim e1 As Double = velH * Math.Sqrt(velc)

                    Dim e2 As Double = 2.51 / e1

                    Dim r1 As Double = promjer * 3.71

                    Dim r2 As Double = Hrapavost / r1

                    Dim r3 As Double = e2 + r2

                    Dim r4 As Double = zag - r3

                    ' The residual is zero when the trial velocity satisfies the equation.
                    razlHH = r4


                    ' The first midpoint is 5. If its residual is negative, the bracket becomes
                    ' [0, 5] and the next trial is 2.5.
                    If razlHH < 0 Then
                        pp2 = brojac1
                        i += 1
                    End If

                    If razlHH > 0 Then
                        pp1 = brojac1
                        i += 1
                    End If
                End If

                ' An evaluated pass adds 2 to i, so about 50 halvings run before the cap, leaving
                ' a bracket width near 10/2^50. Once the residual is within 1e-5, the remaining
                ' passes only count up to the cap.
                i += 1
                If i > 100 Then
                    Exit Do
                End If

            Loop

            ' protok is the full-pipe velocity in m/s, rounded to 0.001.
            Dim protok As Double = Math.Round(brojac1, 3)

            ' This is the full-pipe flow in litres per second, v·πD²/4·1000. For example, D = 0.11
            ' m and v = 1.0 m/s give 9.503.
            Dim korisni_profil As Double = Math.Round(protok * promjer ^ 2 * 3.14159 * 1000 / 4, 3)

            ' If the load is above 99 % of capacity, the loop retries. This counter starts at 0
            ' and is separate from the fill-height counter, so successive requests are 1, 2, 3 mm
            ' and so on, and each maps to the smallest standard size at or above it. Passing this
            ' check keeps the ratio at or below 0.99, so the search below always finds a row by
            ' index 158, where the value is 0.995.
            If ukupni_protok / korisni_profil > 0.99 Then
                velicina_profila_za_brojac = velicina_profila_za_brojac + 1
                minimalni_profil_STR = velicina_profila_za_brojac
                GoTo min_profil_nova_dimenzija

            End If

            Dim odnos_q_p As Double = ukupni_protok / korisni_profil

            odnos_q_p = Math.Round(odnos_q_p, 5)


            ' The search finds the first row whose value exceeds the ratio. For 0.505 it stops
            ' with o = 90, between 0.50 at row 89 and 0.51 at row 90. A ratio below 0.002,
            ' including a zero flow, lands at o = 1.
            Dim o As Integer = 1
            For p = 0 To 159
                If odnos_q_p < ODNOS_Q(p + 1) Then
                    o = p + 1
                    Exit For
                Else
                    o = p + 1
                End If
            Next


            Dim p1 = ODNOS_Q(o - 1)
            Dim p2 = ODNOS_Q(o)

            Dim h1 = ODNOS_H(o - 1)
            Dim h2 = ODNOS_H(o)


            Dim p3 = p2 - odnos_q_p
            Dim h3 = h1 - h2
            Dim p4 = p2 - p1
            ' This is linear interpolation between rows o−1 and o. For 0.505 it gives 0.506 + (0.5
            ' − 0.506)·0.005/0.01 = 0.503, which is 50.3 %. A zero flow extrapolates to 0.032 −
            ' 0.009·2 = 0.014.
            Dim omjer = Math.Round(h2 + ((h3 * p3 / p4)), 5)
            Dim visina_vodostaj As Double = omjer * 100

            ' max_ispunjenost is a percentage. A higher fill retries through the second counter,
            ' which also starts at 0 and sets the request to 1, 2, 3 mm and so on.
            If visina_vodostaj > max_ispunjenost Then

                velicina_profila_za_brojac_2 = velicina_profila_za_brojac_2 + 1
                minimalni_profil_STR = velicina_profila_za_brojac_2
                GoTo min_profil_nova_dimenzija

            End If

            visina_vodostaj = Math.Round(visina_vodostaj, 3)


            ' This is the water depth in millimetres, the height ratio times the diameter.
            Dim dubina_vode As Double = omjer * promjer * 1000
            dubina_vode = Math.Round(dubina_vode, 3)


            Dim omjer_H_D As Double = omjer
            Dim itK As Integer = 1
            ' The same first-greater search runs over ODNOS_H. After the flow check, the height
            ' ratio stays at or below 0.935, so a row is found before the table ends.
            For s = 0 To 159
                If omjer_H_D < ODNOS_H(s + 1) Then
                    itK = s + 1
                    Exit For
                Else
                    itK = s + 1
                End If
            Next

            Dim h11 = ODNOS_H(itK - 1)
            Dim h22 = ODNOS_H(itK)

            Dim v11 = ODNOS_V(itK - 1)
            Dim v22 = ODNOS_V(itK)


            Dim c1 = h22 - omjer_H_D
            Dim c2 = v11 - v22
            Dim c3 = h22 - h11
            ' This is linear interpolation of the velocity ratio between rows itK−1 and itK. For a
            ' height ratio of 0.503, both rows 89 and 90 hold 1.0, so the result is 1.0.
            Dim omjer_V_V = Math.Round(v22 + (c2 * c1 / c3), 5)


            ' The part-full velocity is the interpolated ratio times the full-pipe velocity.
            Dim brzina_2 = omjer_V_V * protok

            brzina_2 = Math.Round(brzina_2, 5)

            ' Both checks have passed, so the current profil is kept.
            Exit Do

' Both retry branches jump here and fall through to Loop, which starts a new pass with the updated
' request.
min_profil_nova_dimenzija:

        Loop
        ' This returns the last selected size, either the accepted one or the one in place when
        ' the reach check ended the loop.
        Return profil
    End Function
    ''' <summary>
    ''' Maps a requested size to the smallest PVC size at or above it, from 32 to 500. A zero or
    ''' negative request gives 32. A request above 500 also gets 500, which makes the caller's reach
    ''' check stop its loop. The string literals are converted to Double on assignment.
    ''' </summary>
    Function odaberi_profil_prvi_put_PVC(ByVal minimalni_profil) As Double
        Dim pun_profil As Double

        If minimalni_profil <= 32 Then
            pun_profil = "32"
        ElseIf minimalni_profil <= 50 Then
            pun_profil = "50"
        ElseIf minimalni_profil <= 75 Then
            pun_profil = "75"
        ElseIf minimalni_profil <= 110 Then
            pun_profil = "110"
        ElseIf minimalni_profil <= 125 Then
            pun_profil = "125"
        ElseIf minimalni_profil <= 160 Then
            pun_profil = "160"
        ElseIf minimalni_profil <= 200 Then
            pun_profil = "200"
        ElseIf minimalni_profil <= 250 Then
            pun_profil = "250"
        ElseIf minimalni_profil <= 300 Then
            pun_profil = "300"
        ElseIf minimalni_profil <= 400 Then
            pun_profil = "400"
        ElseIf minimalni_profil <= 500 Then
            pun_profil = "500"
        Else
            pun_profil = "500"
        End If


        Return pun_profil
    End Function
End Module
