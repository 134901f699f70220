''' <summary>
''' cp-1255 parsing module
''' </summary>
Module Hebrew
    ' 1255 Windows Hebrew
    Private WC_cp1255(255) As Int16

    ''' <summary>
    ''' Every byte becomes an HTML numeric character reference, ASCII included, so bytes &amp;H41
    ''' &amp;H42 give "&amp;#65;&amp;#66;". InitWC_cp1255 must run first. Until then every slot is
    ''' zero, and the first byte of 128 or more ends the output.
    ''' </summary>
    Public Function cp1255ToString(ByVal inBytes() As Byte) As String
        ' Returns a string from cp1255 bytes
        ' Convert non-ANSI chars

        Dim index As Integer   'Index on ByteArray (0 to ByteArray.Length)
        ' Integer rather than Int16, so adding 65536 to a negative table entry cannot overflow.
        Dim convCode As Integer
        cp1255ToString = ""
        ' The test sits at the bottom, so the first byte is read before any length check. An empty
        ' array throws IndexOutOfRangeException and Nothing throws NullReferenceException.
        Do
            ' Slots 202, 217 to 223, 251, 252 and 255 are never filled, so those bytes read as
            ' zero here.
            If inBytes(index) <= &H7FS Then convCode = inBytes(index) Else convCode = WC_cp1255(inBytes(index))
            ' A zero code is not written and it also fails the loop test. It can come from a 0x00
            ' byte or an unfilled slot, and every byte after it is dropped.
            If convCode <> 0 Then  'If ByteArray(index)>127 then remap from 128
                If convCode < 0 Then
                    ' Int16 entries stop at 32767, so any larger code would be stored as a
                    ' negative number, and -1 plus 65536 gives 65535. No entry in this table is
                    ' negative.
                    convCode = convCode + 256 * 256  ' This is a 16 bit unicode
                End If
                ' Str gives a positive number a leading space, which Trim strips. Str(1488) is "
                ' 1488", so the output is "&#1488;".
                cp1255ToString = cp1255ToString & "&#" & Trim(Str(convCode)) & ";"
            End If
            index += 1
        Loop While convCode <> 0 And index < inBytes.Length
    End Function

    ''' <summary>
    ''' Fills the table that cp1255ToString reads. Each entry is a fixed value, so calling this
    ''' again rewrites the same numbers.
    ''' </summary>
    Public Sub InitWC_cp1255()
        InitWC_cp1255_1()
    End Sub

    ''' <summary>
    ''' Only the listed slots are set, and any other slot stays zero and stops conversion. Slots
    ''' 129, 138, 140 to 144, 154 and 156 to 159 map to themselves, so those bytes come out as
    ''' "&amp;#129;" and the like.
    ''' </summary>
    Private Sub InitWC_cp1255_1()
        ' Initialize cp1255 array
        ' Translated from Java

        WC_cp1255(128) = 8364 '  # EURO SIGN
        WC_cp1255(129) = 129 '   # <control>
        WC_cp1255(130) = 8218 '  # SINGLE LOW-9 QUOTATION MARK
        WC_cp1255(131) = 402 '   # LATIN SMALL LETTER F WITH HOOK
        WC_cp1255(132) = 8222 '  # DOUBLE LOW-9 QUOTATION MARK
        WC_cp1255(133) = 8230 '  # HORIZONTAL ELLIPSIS
        WC_cp1255(134) = 8224 '  # DAGGER
        WC_cp1255(135) = 8225 '  # DOUBLE DAGGER
        WC_cp1255(136) = 710 '   # MODIFIER LETTER CIRCUMFLEX ACCENT
        WC_cp1255(137) = 8240 '  # PER MILLE SIGN
        WC_cp1255(138) = 138 '   # <control>
        WC_cp1255(139) = 8249 '  # SINGLE LEFT-POINTING ANGLE QUOTATION MARK
        WC_cp1255(140) = 140 '   # <control>
        WC_cp1255(141) = 141 '   # <control>
        WC_cp1255(142) = 142 '   # <control>
        WC_cp1255(143) = 143 '   # <control>
        WC_cp1255(144) = 144 '   # <control>
        WC_cp1255(145) = 8216 '  # LEFT SINGLE QUOTATION MARK
        WC_cp1255(146) = 8217 '  # RIGHT SINGLE QUOTATION MARK
        WC_cp1255(147) = 8220 '  # LEFT DOUBLE QUOTATION MARK
        WC_cp1255(148) = 8221 '  # RIGHT DOUBLE QUOTATION MARK
        WC_cp1255(149) = 8226 '  # BULLET
        WC_cp1255(150) = 8211 '  # EN DASH
        WC_cp1255(151) = 8212 '  # EM DASH
        WC_cp1255(152) = 732 '   # SMALL TILDE
        WC_cp1255(153) = 8482 '  # TRADE MARK SIGN
        WC_cp1255(154) = 154 '   # <control>
        WC_cp1255(155) = 8250 '  # SINGLE RIGHT-POINTING ANGLE QUOTATION MARK
        WC_cp1255(156) = 156 '   # <control>
        WC_cp1255(157) = 157 '   # <control>
        WC_cp1255(158) = 158 '   # <control>
        WC_cp1255(159) = 159 '   # <control>
        WC_cp1255(160) = 160 '   # NO-BREAK SPACE
        WC_cp1255(161) = 161 '   # INVERTED EXCLAMATION MARK
        WC_cp1255(162) = 162 '   # CENT SIGN
        WC_cp1255(163) = 163 '   # POUND SIGN
        WC_cp1255(164) = 8362 '  # NEW SHEQEL SIGN
        WC_cp1255(165) = 165 '   # YEN SIGN
        WC_cp1255(166) = 166 '   # BROKEN BAR
        WC_cp1255(167) = 167 '   # SECTION SIGN
        WC_cp1255(168) = 168 '   # DIAERESIS
        WC_cp1255(169) = 169 '   # COPYRIGHT SIGN
        WC_cp1255(170) = 215 '   # MULTIPLICATION SIGN
        WC_cp1255(171) = 171 '   # LEFT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1255(172) = 172 '   # NOT SIGN
        WC_cp1255(173) = 173 '   # SOFT HYPHEN
        WC_cp1255(174) = 174 '   # REGISTERED SIGN
        WC_cp1255(175) = 175 '   # MACRON
        WC_cp1255(176) = 176 '   # DEGREE SIGN
        WC_cp1255(177) = 177 '   # PLUS-MINUS SIGN
        WC_cp1255(178) = 178 '   # SUPERSCRIPT TWO
        WC_cp1255(179) = 179 '   # SUPERSCRIPT THREE
        WC_cp1255(180) = 180 '   # ACUTE ACCENT
        WC_cp1255(181) = 181 '   # MICRO SIGN
        WC_cp1255(182) = 182 '   # PILCROW SIGN
        WC_cp1255(183) = 183 '   # MIDDLE DOT
        WC_cp1255(184) = 184 '   # CEDILLA
        WC_cp1255(185) = 185 '   # SUPERSCRIPT ONE
        WC_cp1255(186) = 247 '   # DIVISION SIGN
        WC_cp1255(187) = 187 '   # RIGHT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1255(188) = 188 '   # VULGAR FRACTION ONE QUARTER
        WC_cp1255(189) = 189 '   # VULGAR FRACTION ONE HALF
        WC_cp1255(190) = 190 '   # VULGAR FRACTION THREE QUARTERS
        WC_cp1255(191) = 191 '   # INVERTED QUESTION MARK
        WC_cp1255(192) = 1456 '  # HEBREW POINT SHEVA
        WC_cp1255(193) = 1457 '  # HEBREW POINT HATAF SEGOL
        WC_cp1255(194) = 1458 '  # HEBREW POINT HATAF PATAH
        WC_cp1255(195) = 1459 '  # HEBREW POINT HATAF QAMATS
        WC_cp1255(196) = 1460 '  # HEBREW POINT HIRIQ
        WC_cp1255(197) = 1461 '  # HEBREW POINT TSERE
        WC_cp1255(198) = 1462 '  # HEBREW POINT SEGOL
        WC_cp1255(199) = 1463 '  # HEBREW POINT PATAH
        WC_cp1255(200) = 1464 '  # HEBREW POINT QAMATS
        WC_cp1255(201) = 1465 '  # HEBREW POINT HOLAM
        WC_cp1255(203) = 1467 '  # HEBREW POINT QUBUTS
        WC_cp1255(204) = 1468 '  # HEBREW POINT DAGESH OR MAPIQ
        WC_cp1255(205) = 1469 '  # HEBREW POINT METEG
        WC_cp1255(206) = 1470 '  # HEBREW PUNCTUATION MAQAF
        WC_cp1255(207) = 1471 '  # HEBREW POINT RAFE
        WC_cp1255(208) = 1472 '  # HEBREW PUNCTUATION PASEQ
        WC_cp1255(209) = 1473 '  # HEBREW POINT SHIN DOT
        WC_cp1255(210) = 1474 '  # HEBREW POINT SIN DOT
        WC_cp1255(211) = 1475 '  # HEBREW MARK UPPER DOT
        WC_cp1255(212) = 1520 '  # HEBREW LIGATURE YIDDISH DOUBLE VAV
        WC_cp1255(213) = 1521 '  # HEBREW LIGATURE YIDDISH VAV YOD
        WC_cp1255(214) = 1522 '  # HEBREW LIGATURE YIDDISH DOUBLE YOD
        WC_cp1255(215) = 1523 '  # HEBREW PUNCTUATION GERESH
        WC_cp1255(216) = 1524 '  # HEBREW PUNCTUATION GERSHAYIM
        WC_cp1255(224) = 1488 '  # HEBREW LETTER ALEF
        WC_cp1255(225) = 1489 '  # HEBREW LETTER BET
        WC_cp1255(226) = 1490 '  # HEBREW LETTER GIMEL
        WC_cp1255(227) = 1491 '  # HEBREW LETTER DALET
        WC_cp1255(228) = 1492 '  # HEBREW LETTER HE
        WC_cp1255(229) = 1493 '  # HEBREW LETTER VAV
        WC_cp1255(230) = 1494 '  # HEBREW LETTER ZAYIN
        WC_cp1255(231) = 1495 '  # HEBREW LETTER HET
        WC_cp1255(232) = 1496 '  # HEBREW LETTER TET
        WC_cp1255(233) = 1497 '  # HEBREW LETTER YOD
        WC_cp1255(234) = 1498 '  # HEBREW LETTER FINAL KAF
        WC_cp1255(235) = 1499 '  # HEBREW LETTER KAF
        WC_cp1255(236) = 1500 '  # HEBREW LETTER LAMED
        WC_cp1255(237) = 1501 '  # HEBREW LETTER FINAL MEM
        WC_cp1255(238) = 1502 '  # HEBREW LETTER MEM
        WC_cp1255(239) = 1503 '  # HEBREW LETTER FINAL NUN
        WC_cp1255(240) = 1504 '  # HEBREW LETTER NUN
        WC_cp1255(241) = 1505 '  # HEBREW LETTER SAMEKH
        WC_cp1255(242) = 1506 '  # HEBREW LETTER AYIN
        WC_cp1255(243) = 1507 '  # HEBREW LETTER FINAL PE
        WC_cp1255(244) = 1508 '  # HEBREW LETTER PE
        WC_cp1255(245) = 1509 '  # HEBREW LETTER FINAL TSADI
        WC_cp1255(246) = 1510 '  # HEBREW LETTER TSADI
        WC_cp1255(247) = 1511 '  # HEBREW LETTER QOF
        WC_cp1255(248) = 1512 '  # HEBREW LETTER RESH
        WC_cp1255(249) = 1513 '  # HEBREW LETTER SHIN
        WC_cp1255(250) = 1514 '  # HEBREW LETTER TAV
        WC_cp1255(253) = 8206 '  # LEFT-TO-RIGHT MARK
        WC_cp1255(254) = 8207 '  # RIGHT-TO-LEFT MARK
    End Sub
End Module
