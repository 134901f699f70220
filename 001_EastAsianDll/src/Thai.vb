''' <summary>
''' Converts code page 874 bytes to HTML numeric character references. Its table must be filled by
''' InitWC_cp874 before any conversion.
''' </summary>
Module Thai
    ' 874 Windows codepage - Thai
    Private WC_cp874(255) As Int16

    ''' <summary>
    ''' Every byte becomes a reference, ASCII included, so &amp;H41 gives "&amp;#65;". Before
    ''' InitWC_cp874 runs all slots are zero, and the first byte of 128 or more ends the output.
    ''' </summary>
    Public Function cp874ToString(ByVal inBytes() As Byte) As String
        ' Returns a string from cp874 bytes
        ' Convert non-ANSI chars

        Dim index As Integer   'Index on ByteArray (0 to ByteArray.Length)
        ' Integer, because the 65536 correction below would overflow Int16.
        Dim convCode As Integer
        cp874ToString = ""
        ' The body runs before the loop test, so an empty array throws IndexOutOfRangeException
        ' and Nothing throws NullReferenceException on the first read.
        Do
            If inBytes(index) < &H80S Then convCode = inBytes(index) Else convCode = WC_cp874(inBytes(index))
            ' A zero code is not written and it also ends the loop, so the remaining input is
            ' dropped. Once the table is filled every slot from 128 to 255 is nonzero, so only a
            ' 0x00 byte does this.
            If convCode <> 0 Then  'If ByteArray(index)>127 then remap from 128
                If convCode < 0 Then
                    ' Only bytes 219 to 222 and 252 to 255 reach this branch. For example, byte
                    ' 219 holds -1855, and -1855 + 65536 = 63681, so it is written as "&#63681;".
                    convCode = convCode + 256 * 256  ' This is a 16 bit unicode
                End If
                ' Str(3585) is " 3585", and Trim drops the space, giving "&#3585;".
                cp874ToString = cp874ToString & "&#" & Trim(Str(convCode)) & ";"
            End If
            index += 1
        Loop While convCode <> 0 And index < inBytes.Length
    End Function

    ''' <summary>
    ''' Fills the table read by cp874ToString. Values are constant, so calling this twice is
    ''' harmless.
    ''' </summary>
    Public Sub InitWC_cp874()
        InitWC_cp874_1()
    End Sub

    ''' <summary>
    ''' Sets every slot from 128 to 255, so no byte in that range is left at zero.
    ''' </summary>
    Private Sub InitWC_cp874_1()
        ' Initialize cp874 array
        ' Translated from Java

        WC_cp874(128) = 8364 '  # EURO SIGN
        ' Slots 129 to 159, apart from 133 and 145 to 151, map to themselves, so those bytes come
        ' out as "&#129;" and the like.
        WC_cp874(129) = 129 '   # UNDEFINED
        WC_cp874(130) = 130 '   # UNDEFINED
        WC_cp874(131) = 131 '   # UNDEFINED
        WC_cp874(132) = 132 '   # UNDEFINED
        WC_cp874(133) = 8230 '  # HORIZONTAL ELLIPSIS
        WC_cp874(134) = 134 '   # UNDEFINED
        WC_cp874(135) = 135 '   # UNDEFINED
        WC_cp874(136) = 136 '   # UNDEFINED
        WC_cp874(137) = 137 '   # UNDEFINED
        WC_cp874(138) = 138 '   # UNDEFINED
        WC_cp874(139) = 139 '   # UNDEFINED
        WC_cp874(140) = 140 '   # UNDEFINED
        WC_cp874(141) = 141 '   # UNDEFINED
        WC_cp874(142) = 142 '   # UNDEFINED
        WC_cp874(143) = 143 '   # UNDEFINED
        WC_cp874(144) = 144 '   # UNDEFINED
        WC_cp874(145) = 8216 '  # LEFT SINGLE QUOTATION MARK
        WC_cp874(146) = 8217 '  # RIGHT SINGLE QUOTATION MARK
        WC_cp874(147) = 8220 '  # LEFT DOUBLE QUOTATION MARK
        WC_cp874(148) = 8221 '  # RIGHT DOUBLE QUOTATION MARK
        WC_cp874(149) = 8226 '  # BULLET
        WC_cp874(150) = 8211 '  # EN DASH
        WC_cp874(151) = 8212 '  # EM DASH
        WC_cp874(152) = 152 '   # UNDEFINED
        WC_cp874(153) = 153 '   # UNDEFINED
        WC_cp874(154) = 154 '   # UNDEFINED
        WC_cp874(155) = 155 '   # UNDEFINED
        WC_cp874(156) = 156 '   # UNDEFINED
        WC_cp874(157) = 157 '   # UNDEFINED
        WC_cp874(158) = 158 '   # UNDEFINED
        WC_cp874(159) = 159 '   # UNDEFINED
        WC_cp874(160) = 160  '  # NO-BREAK SPACE
        WC_cp874(161) = 3585 '  # THAI CHARACTER KO KAI
        WC_cp874(162) = 3586 '  # THAI CHARACTER KHO KHAI
        WC_cp874(163) = 3587 '  # THAI CHARACTER KHO KHUAT
        WC_cp874(164) = 3588 '  # THAI CHARACTER KHO KHWAI
        WC_cp874(165) = 3589 '  # THAI CHARACTER KHO KHON
        WC_cp874(166) = 3590 '  # THAI CHARACTER KHO RAKHANG
        WC_cp874(167) = 3591 '  # THAI CHARACTER NGO NGU
        WC_cp874(168) = 3592 '  # THAI CHARACTER CHO CHAN
        WC_cp874(169) = 3593 '  # THAI CHARACTER CHO CHING
        WC_cp874(170) = 3594 '  # THAI CHARACTER CHO CHANG
        WC_cp874(171) = 3595 '  # THAI CHARACTER SO SO
        WC_cp874(172) = 3596 '  # THAI CHARACTER CHO CHOE
        WC_cp874(173) = 3597 '  # THAI CHARACTER YO YING
        WC_cp874(174) = 3598 '  # THAI CHARACTER DO CHADA
        WC_cp874(175) = 3599 '  # THAI CHARACTER TO PATAK
        WC_cp874(176) = 3600 '  # THAI CHARACTER THO THAN
        WC_cp874(177) = 3601 '  # THAI CHARACTER THO NANGMONTHO
        WC_cp874(178) = 3602 '  # THAI CHARACTER THO PHUTHAO
        WC_cp874(179) = 3603 '  # THAI CHARACTER NO NEN
        WC_cp874(180) = 3604 '  # THAI CHARACTER DO DEK
        WC_cp874(181) = 3605 '  # THAI CHARACTER TO TAO
        WC_cp874(182) = 3606 '  # THAI CHARACTER THO THUNG
        WC_cp874(183) = 3607 '  # THAI CHARACTER THO THAHAN
        WC_cp874(184) = 3608 '  # THAI CHARACTER THO THONG
        WC_cp874(185) = 3609 '  # THAI CHARACTER NO NU
        WC_cp874(186) = 3610 '  # THAI CHARACTER BO BAIMAI
        WC_cp874(187) = 3611 '  # THAI CHARACTER PO PLA
        WC_cp874(188) = 3612 '  # THAI CHARACTER PHO PHUNG
        WC_cp874(189) = 3613 '  # THAI CHARACTER FO FA
        WC_cp874(190) = 3614 '  # THAI CHARACTER PHO PHAN
        WC_cp874(191) = 3615 '  # THAI CHARACTER FO FAN
        WC_cp874(192) = 3616 '  # THAI CHARACTER PHO SAMPHAO
        WC_cp874(193) = 3617 '  # THAI CHARACTER MO MA
        WC_cp874(194) = 3618 '  # THAI CHARACTER YO YAK
        WC_cp874(195) = 3619 '  # THAI CHARACTER RO RUA
        WC_cp874(196) = 3620 '  # THAI CHARACTER RU
        WC_cp874(197) = 3621 '  # THAI CHARACTER LO LING
        WC_cp874(198) = 3622 '  # THAI CHARACTER LU
        WC_cp874(199) = 3623 '  # THAI CHARACTER WO WAEN
        WC_cp874(200) = 3624 '  # THAI CHARACTER SO SALA
        WC_cp874(201) = 3625 '  # THAI CHARACTER SO RUSI
        WC_cp874(202) = 3626 '  # THAI CHARACTER SO SUA
        WC_cp874(203) = 3627 '  # THAI CHARACTER HO HIP
        WC_cp874(204) = 3628 '  # THAI CHARACTER LO CHULA
        WC_cp874(205) = 3629 '  # THAI CHARACTER O ANG
        WC_cp874(206) = 3630 '  # THAI CHARACTER HO NOKHUK
        WC_cp874(207) = 3631 '  # THAI CHARACTER PAIYANNOI
        WC_cp874(208) = 3632 '  # THAI CHARACTER SARA A
        WC_cp874(209) = 3633 '  # THAI CHARACTER MAI HAN-AKAT
        WC_cp874(210) = 3634 '  # THAI CHARACTER SARA AA
        WC_cp874(211) = 3635 '  # THAI CHARACTER SARA AM
        WC_cp874(212) = 3636 '  # THAI CHARACTER SARA I
        WC_cp874(213) = 3637 '  # THAI CHARACTER SARA II
        WC_cp874(214) = 3638 '  # THAI CHARACTER SARA UE
        WC_cp874(215) = 3639 '  # THAI CHARACTER SARA UEE
        WC_cp874(216) = 3640 '  # THAI CHARACTER SARA U
        WC_cp874(217) = 3641 '  # THAI CHARACTER SARA UU
        WC_cp874(218) = 3642 '  # THAI CHARACTER PHINTHU
        ' These codes are above 32767, so Int16 stores them as negatives and cp874ToString adds
        ' 65536. Slots 219 to 222 become 63681 to 63684.
        WC_cp874(219) = -1855 ' # UNDEFINED (private use)
        WC_cp874(220) = -1854 ' # UNDEFINED (private use)
        WC_cp874(221) = -1853 ' # UNDEFINED (private use)
        WC_cp874(222) = -1852 ' # UNDEFINED (private use)
        WC_cp874(223) = 3647 '  # THAI CURRENCY SYMBOL BAHT
        WC_cp874(224) = 3648 '  # THAI CHARACTER SARA E
        WC_cp874(225) = 3649 '  # THAI CHARACTER SARA AE
        WC_cp874(226) = 3650 '  # THAI CHARACTER SARA O
        WC_cp874(227) = 3651 '  # THAI CHARACTER SARA AI MAIMUAN
        WC_cp874(228) = 3652 '  # THAI CHARACTER SARA AI MAIMALAI
        WC_cp874(229) = 3653 '  # THAI CHARACTER LAKKHANGYAO
        WC_cp874(230) = 3654 '  # THAI CHARACTER MAIYAMOK
        WC_cp874(231) = 3655 '  # THAI CHARACTER MAITAIKHU
        WC_cp874(232) = 3656 '  # THAI CHARACTER MAI EK
        WC_cp874(233) = 3657 '  # THAI CHARACTER MAI THO
        WC_cp874(234) = 3658 '  # THAI CHARACTER MAI TRI
        WC_cp874(235) = 3659 '  # THAI CHARACTER MAI CHATTAWA
        WC_cp874(236) = 3660 '  # THAI CHARACTER THANTHAKHAT
        WC_cp874(237) = 3661 '  # THAI CHARACTER NIKHAHIT
        WC_cp874(238) = 3662 '  # THAI CHARACTER YAMAKKAN
        WC_cp874(239) = 3663 '  # THAI CHARACTER FONGMAN
        WC_cp874(240) = 3664 '  # THAI DIGIT ZERO
        WC_cp874(241) = 3665 '  # THAI DIGIT ONE
        WC_cp874(242) = 3666 '  # THAI DIGIT TWO
        WC_cp874(243) = 3667 '  # THAI DIGIT THREE
        WC_cp874(244) = 3668 '  # THAI DIGIT FOUR
        WC_cp874(245) = 3669 '  # THAI DIGIT FIVE
        WC_cp874(246) = 3670 '  # THAI DIGIT SIX
        WC_cp874(247) = 3671 '  # THAI DIGIT SEVEN
        WC_cp874(248) = 3672 '  # THAI DIGIT EIGHT
        WC_cp874(249) = 3673 '  # THAI DIGIT NINE
        WC_cp874(250) = 3674 '  # THAI CHARACTER ANGKHANKHU
        WC_cp874(251) = 3675 '  # THAI CHARACTER KHOMUT
        ' Same storage as 219 to 222, so slots 252 to 255 come out as 63685 to 63688.
        WC_cp874(252) = -1851 ' # UNDEFINED (private use)
        WC_cp874(253) = -1850 ' # UNDEFINED (private use)
        WC_cp874(254) = -1849 ' # UNDEFINED (private use)
        WC_cp874(255) = -1848 ' # UNDEFINED (private use)
    End Sub
End Module
