''' <summary>
''' cp-1256 parsing module
''' </summary>
Module Arabic

    ''' <summary>
    ''' 256 slots, one per byte value. Slots 0 to 127 are never read, because lower bytes pass
    ''' through as their own codes.
    ''' </summary>
    Private WC_cp1256(255) As Int16

    ''' <summary>
    ''' Every byte becomes an HTML numeric character reference, ASCII included, so &amp;H41 gives
    ''' "&amp;#65;". InitWC_cp1256 must run first. Before that all slots are zero, and the first
    ''' byte of 128 or more ends the output.
    ''' </summary>
    Public Function cp1256ToString(ByVal inBytes() As Byte) As String
        ' Returns a string from cp1256 bytes
        ' Convert non-ANSI chars

        Dim index As Integer   'Index on ByteArray (0 to ByteArray.Length)
        ' Integer so that the 65536 correction below cannot overflow, as it would in Int16.
        Dim convCode As Integer
        cp1256ToString = ""
        ' The loop test is at the bottom, so an empty array ends here, before the first read.
        If inBytes.Length = 0 Then Exit Function
        Do
            If inBytes(index) <= &H7FS Then convCode = inBytes(index) Else convCode = WC_cp1256(inBytes(index))
            ' A zero code is not written and it also ends the loop, so the rest of the input is
            ' dropped. Once the table is filled, every slot from 128 to 255 is nonzero, so only a
            ' 0x00 byte does this.
            If convCode <> 0 Then  'If ByteArray(index)>127 then remap from 128
                If convCode < 0 Then
                    ' Lifts a stored negative back above 32767, so -1 becomes 65535. No entry in
                    ' this table is negative, so this branch is not reached here.
                    convCode = convCode + 256 * 256  ' This is a 16 bit unicode
                End If
                ' Trim strips the leading space that Str gives positive numbers. Str(1575) is "
                ' 1575", which produces "&#1575;".
                cp1256ToString = cp1256ToString & "&#" & Trim(Str(convCode)) & ";"
            End If
            index += 1
        Loop While convCode <> 0 And index < inBytes.Length
    End Function

    ''' <summary>
    ''' Call this before cp1256ToString. The fill writes fixed values, so repeating it changes
    ''' nothing.
    ''' </summary>
    Public Sub InitWC_cp1256()
        InitWC_cp1256_1()
    End Sub

    ''' <summary>
    ''' Sets every slot from 128 to 255, so no byte in that range is left at zero.
    ''' </summary>
    Private Sub InitWC_cp1256_1()
        ' Initialize cp1256 array
        ' Translated from Java

        WC_cp1256(128) = 8364 '  # EURO SIGN
        WC_cp1256(129) = 1662 '  # ARABIC LETTER PEH
        WC_cp1256(130) = 8218 '  # SINGLE LOW-9 QUOTATION MARK
        WC_cp1256(131) = 402 '   # LATIN SMALL LETTER F WITH HOOK
        WC_cp1256(132) = 8222 '  # DOUBLE LOW-9 QUOTATION MARK
        WC_cp1256(133) = 8230 '  # HORIZONTAL ELLIPSIS
        WC_cp1256(134) = 8224 '  # DAGGER
        WC_cp1256(135) = 8225 '  # DOUBLE DAGGER
        WC_cp1256(136) = 710 '   # MODIFIER LETTER CIRCUMFLEX ACCENT
        WC_cp1256(137) = 8240 '  # PER MILLE SIGN
        WC_cp1256(138) = 1657 '  # ARABIC LETTER TTEHEH
        WC_cp1256(139) = 8249 '  # SINGLE LEFT-POINTING ANGLE QUOTATION MARK
        WC_cp1256(140) = 338 '   # LATIN CAPITAL LIGATURE OE
        WC_cp1256(141) = 1670 '  # ARABIC LETTER TCHEH
        WC_cp1256(142) = 1688 '  # ARABIC LETTER JEH
        WC_cp1256(143) = 1672 '  # ARABIC LETTER DDAL
        WC_cp1256(144) = 1711 '  # ARABIC LETTER KEHEH
        WC_cp1256(145) = 8216 '  # LEFT SINGLE QUOTATION MARK
        WC_cp1256(146) = 8217 '  # RIGHT SINGLE QUOTATION MARK
        WC_cp1256(147) = 8220 '  # LEFT DOUBLE QUOTATION MARK
        WC_cp1256(148) = 8221 '  # RIGHT DOUBLE QUOTATION MARK
        WC_cp1256(149) = 8226 '  # BULLET
        WC_cp1256(150) = 8211 '  # EN DASH
        WC_cp1256(151) = 8212 '  # EM DASH
        WC_cp1256(152) = 1705 '  # ARABIC LETTER KEHEH WITH TWO DOTS ABOVE
        WC_cp1256(153) = 8482 '  # TRADE MARK SIGN
        WC_cp1256(154) = 1681 '  # ARABIC LETTER HAH WITH TWO DOTS VERTICAL ABOVE
        WC_cp1256(155) = 8250 '  # SINGLE RIGHT-POINTING ANGLE QUOTATION MARK
        WC_cp1256(156) = 339 '   # LATIN SMALL LIGATURE OE
        WC_cp1256(157) = 8204 '  # ZERO WIDTH NON-JOINER
        WC_cp1256(158) = 8205 '  # ZERO WIDTH JOINER
        WC_cp1256(159) = 1722 '  # ARABIC LETTER HEH WITH YEH ABOVE
        WC_cp1256(160) = 160 '   # NO-BREAK SPACE
        WC_cp1256(161) = 1548 '  # ARABIC COMMA
        WC_cp1256(162) = 162 '   # CENT SIGN
        WC_cp1256(163) = 163 '   # POUND SIGN
        WC_cp1256(164) = 164 '   # CURRENCY SIGN
        WC_cp1256(165) = 165 '   # YEN SIGN
        WC_cp1256(166) = 166 '   # BROKEN BAR
        WC_cp1256(167) = 167 '   # SECTION SIGN
        WC_cp1256(168) = 168 '   # DIAERESIS
        WC_cp1256(169) = 169 '   # COPYRIGHT SIGN
        WC_cp1256(170) = 1726 '  # ARABIC LETTER HEH WITH TWO DOTS ABOVE
        WC_cp1256(171) = 171 '   # LEFT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1256(172) = 172 '   # NOT SIGN
        WC_cp1256(173) = 173 '   # SOFT HYPHEN
        WC_cp1256(174) = 174 '   # REGISTERED SIGN
        WC_cp1256(175) = 175 '   # MACRON
        WC_cp1256(176) = 176 '   # DEGREE SIGN
        WC_cp1256(177) = 177 '   # PLUS-MINUS SIGN
        WC_cp1256(178) = 178 '   # SUPERSCRIPT TWO
        WC_cp1256(179) = 179 '   # SUPERSCRIPT THREE
        WC_cp1256(180) = 180 '   # ACUTE ACCENT
        WC_cp1256(181) = 181 '   # MICRO SIGN
        WC_cp1256(182) = 182 '   # PILCROW SIGN
        WC_cp1256(183) = 183 '   # MIDDLE DOT
        WC_cp1256(184) = 184 '   # CEDILLA
        WC_cp1256(185) = 185 '   # SUPERSCRIPT ONE
        WC_cp1256(186) = 1563 '  # ARABIC SEMICOLON
        WC_cp1256(187) = 187 '   # RIGHT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1256(188) = 188 '   # VULGAR FRACTION ONE QUARTER
        WC_cp1256(189) = 189 '   # VULGAR FRACTION ONE HALF
        WC_cp1256(190) = 190 '   # VULGAR FRACTION THREE QUARTERS
        WC_cp1256(191) = 1567 '  # ARABIC QUESTION MARK
        WC_cp1256(192) = 1729 '  # ARABIC LETTER HEH GOAL
        WC_cp1256(193) = 1569 '  # ARABIC LETTER HAMZA
        WC_cp1256(194) = 1570 '  # ARABIC LETTER ALEF WITH MADDA ABOVE
        WC_cp1256(195) = 1571 '  # ARABIC LETTER ALEF WITH HAMZA ABOVE
        WC_cp1256(196) = 1572 '  # ARABIC LETTER WAW WITH HAMZA ABOVE
        WC_cp1256(197) = 1573 '  # ARABIC LETTER ALEF WITH HAMZA BELOW
        WC_cp1256(198) = 1574 '  # ARABIC LETTER YEH WITH HAMZA ABOVE
        WC_cp1256(199) = 1575 '  # ARABIC LETTER ALEF
        WC_cp1256(200) = 1576 '  # ARABIC LETTER BEH
        WC_cp1256(201) = 1577 '  # ARABIC LETTER TEH MARBUTA
        WC_cp1256(202) = 1578 '  # ARABIC LETTER TEH
        WC_cp1256(203) = 1579 '  # ARABIC LETTER THEH
        WC_cp1256(204) = 1580 '  # ARABIC LETTER JEEM
        WC_cp1256(205) = 1581 '  # ARABIC LETTER HAH
        WC_cp1256(206) = 1582 '  # ARABIC LETTER KHAH
        WC_cp1256(207) = 1583 '  # ARABIC LETTER DAL
        WC_cp1256(208) = 1584 '  # ARABIC LETTER THAL
        WC_cp1256(209) = 1585 '  # ARABIC LETTER REH
        WC_cp1256(210) = 1586 '  # ARABIC LETTER ZAIN
        WC_cp1256(211) = 1587 '  # ARABIC LETTER SEEN
        WC_cp1256(212) = 1588 '  # ARABIC LETTER SHEEN
        WC_cp1256(213) = 1589 '  # ARABIC LETTER SAD
        WC_cp1256(214) = 1590 '  # ARABIC LETTER DAD
        ' Some slots hold Latin-1 letters and signs at their own codes, mixed in among the Arabic
        ' letters. Examples are 215 here and 224, 226 and 231 below.
        WC_cp1256(215) = 215 '   # MULTIPLICATION SIGN
        WC_cp1256(216) = 1591 '  # ARABIC LETTER TAH
        WC_cp1256(217) = 1592 '  # ARABIC LETTER ZAH
        WC_cp1256(218) = 1593 '  # ARABIC LETTER AIN
        WC_cp1256(219) = 1594 '  # ARABIC LETTER GHAIN
        WC_cp1256(220) = 1600 '  # ARABIC TATWEEL
        WC_cp1256(221) = 1601 '  # ARABIC LETTER FEH
        WC_cp1256(222) = 1602 '  # ARABIC LETTER QAF
        WC_cp1256(223) = 1603 '  # ARABIC LETTER KAF
        WC_cp1256(224) = 224 '   # LATIN SMALL LETTER A WITH GRAVE
        WC_cp1256(225) = 1604 '  # ARABIC LETTER LAM
        WC_cp1256(226) = 226 '   # LATIN SMALL LETTER A WITH CIRCUMFLEX
        WC_cp1256(227) = 1605 '  # ARABIC LETTER MEEM
        WC_cp1256(228) = 1606 '  # ARABIC LETTER NOON
        WC_cp1256(229) = 1607 '  # ARABIC LETTER HEH
        WC_cp1256(230) = 1608 '  # ARABIC LETTER WAW
        WC_cp1256(231) = 231 '   # LATIN SMALL LETTER C WITH CEDILLA
        WC_cp1256(232) = 232 '   # LATIN SMALL LETTER E WITH GRAVE
        WC_cp1256(233) = 233 '   # LATIN SMALL LETTER E WITH ACUTE
        WC_cp1256(234) = 234 '   # LATIN SMALL LETTER E WITH CIRCUMFLEX
        WC_cp1256(235) = 235 '   # LATIN SMALL LETTER E WITH DIAERESIS
        WC_cp1256(236) = 1609 '  # ARABIC LETTER ALEF MAKSURA
        WC_cp1256(237) = 1610 '  # ARABIC LETTER YEH
        WC_cp1256(238) = 238 '   # LATIN SMALL LETTER I WITH CIRCUMFLEX
        WC_cp1256(239) = 239 '   # LATIN SMALL LETTER I WITH DIAERESIS
        WC_cp1256(240) = 1611 '  # ARABIC FATHATAN
        WC_cp1256(241) = 1612 '  # ARABIC DAMMATAN
        WC_cp1256(242) = 1613 '  # ARABIC KASRATAN
        WC_cp1256(243) = 1614 '  # ARABIC FATHA
        WC_cp1256(244) = 244 '   # LATIN SMALL LETTER O WITH CIRCUMFLEX
        WC_cp1256(245) = 1615 '  # ARABIC DAMMA
        WC_cp1256(246) = 1616 '  # ARABIC KASRA
        WC_cp1256(247) = 247 '   # DIVISION SIGN
        WC_cp1256(248) = 1617 '  # ARABIC SHADDA
        WC_cp1256(249) = 249 '   # LATIN SMALL LETTER U WITH GRAVE
        WC_cp1256(250) = 1618 '  # ARABIC SUKUN
        WC_cp1256(251) = 251 '   # LATIN SMALL LETTER U WITH CIRCUMFLEX
        WC_cp1256(252) = 252 '   # LATIN SMALL LETTER U WITH DIAERESIS
        WC_cp1256(253) = 8206 '  # LEFT-TO-RIGHT MARK
        WC_cp1256(254) = 8207 '  # RIGHT-TO-LEFT MARK
        WC_cp1256(255) = 1746 '  # ARABIC LETTER FARSI YEH

    End Sub
End Module
