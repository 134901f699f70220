''' <summary>
''' cp-1258 
''' </summary>
Module Vietnam
    ' 1258 Windows Vietnamese
    Private WC_cp1258(255) As Int16

    ''' <summary>
    ''' Every byte becomes an HTML numeric character reference, ASCII included, so &amp;H41 gives
    ''' "&amp;#65;". InitWC_cp1258 must run first. Until then all slots are zero, and the first byte
    ''' of 128 or more ends the output.
    ''' </summary>
    Public Function cp1258ToString(ByVal inBytes() As Byte) As String
        ' Returns a string from cp1258 bytes
        ' Convert non-ANSI chars

        Dim index As Integer   'Index on ByteArray (0 to ByteArray.Length)
        ' Integer so that the 65536 correction cannot overflow, as it would in Int16.
        Dim convCode As Integer
        cp1258ToString = ""
        ' The loop test is at the bottom, so an empty array ends here, before the first read.
        If inBytes.Length = 0 Then Exit Function
        Do
            ' Slots 129, 138, 141 to 144, 154, 157 and 158 are never filled, so those bytes read
            ' as zero.
            If inBytes(index) < &H80S Then convCode = inBytes(index) Else convCode = WC_cp1258(inBytes(index))
            ' A zero code is not written and it also fails the loop test. It can come from a 0x00
            ' byte or an unfilled slot, and the rest of the input is dropped.
            If convCode <> 0 Then  'If ByteArray(index)>127 then remap from 128
                If convCode < 0 Then
                    ' Int16 entries stop at 32767, so larger codes are stored as negatives, and -1
                    ' plus 65536 gives 65535. No entry in this table is negative.
                    convCode = convCode + 256 * 256  ' This is a 16 bit unicode
                End If
                ' Trim removes the leading space that Str gives positive numbers. Str(8363) is "
                ' 8363", which produces "&#8363;".
                cp1258ToString = cp1258ToString & "&#" & Trim(Str(convCode)) & ";"
            End If
            index += 1
        Loop While convCode <> 0 And index < inBytes.Length
    End Function

    ''' <summary>
    ''' Call this before cp1258ToString. Every assignment is a constant, so repeated calls leave the
    ''' table unchanged.
    ''' </summary>
    Public Sub InitWC_cp1258()
        InitWC_cp1258_1()
    End Sub

    ''' <summary>
    ''' Only the listed slots are set, and any other slot stays zero and stops conversion at that
    ''' byte.
    ''' </summary>
    Private Sub InitWC_cp1258_1()
        ' Initialize cp1258 array
        ' Translated from Java

        WC_cp1258(128) = 8364 '  # EURO SIGN
        WC_cp1258(130) = 8218 '  # SINGLE LOW-9 QUOTATION MARK
        WC_cp1258(131) = 402 '   # LATIN SMALL LETTER F WITH HOOK
        WC_cp1258(132) = 8222 '  # DOUBLE LOW-9 QUOTATION MARK
        WC_cp1258(133) = 8230 '  # HORIZONTAL ELLIPSIS
        WC_cp1258(134) = 8224 '  # DAGGER
        WC_cp1258(135) = 8225 '  # DOUBLE DAGGER
        WC_cp1258(136) = 710 '   # MODIFIER LETTER CIRCUMFLEX ACCENT
        WC_cp1258(137) = 8240 '  # PER MILLE SIGN
        WC_cp1258(139) = 8249 '  # SINGLE LEFT-POINTING ANGLE QUOTATION MARK
        WC_cp1258(140) = 338 '   # LATIN CAPITAL LIGATURE OE
        WC_cp1258(145) = 8216 '  # LEFT SINGLE QUOTATION MARK
        WC_cp1258(146) = 8217 '  # RIGHT SINGLE QUOTATION MARK
        WC_cp1258(147) = 8220 '  # LEFT DOUBLE QUOTATION MARK
        WC_cp1258(148) = 8221 '  # RIGHT DOUBLE QUOTATION MARK
        WC_cp1258(149) = 8226 '  # BULLET
        WC_cp1258(150) = 8211 '  # EN DASH
        WC_cp1258(151) = 8212 '  # EM DASH
        WC_cp1258(152) = 732 '   # SMALL TILDE
        WC_cp1258(153) = 8482 '  # TRADE MARK SIGN
        WC_cp1258(155) = 8250 '  # SINGLE RIGHT-POINTING ANGLE QUOTATION MARK
        WC_cp1258(156) = 339 '   # LATIN SMALL LIGATURE OE
        WC_cp1258(159) = 376 '   # LATIN CAPITAL LETTER Y WITH DIAERESIS
        WC_cp1258(160) = 160 '   # NO-BREAK SPACE
        WC_cp1258(161) = 161 '   # INVERTED EXCLAMATION MARK
        WC_cp1258(162) = 162 '   # CENT SIGN
        WC_cp1258(163) = 163 '   # POUND SIGN
        WC_cp1258(164) = 164 '   # CURRENCY SIGN
        WC_cp1258(165) = 165 '   # YEN SIGN
        WC_cp1258(166) = 166 '   # BROKEN BAR
        WC_cp1258(167) = 167 '   # SECTION SIGN
        WC_cp1258(168) = 168 '   # DIAERESIS
        WC_cp1258(169) = 169 '   # COPYRIGHT SIGN
        WC_cp1258(170) = 170 '   # FEMININE ORDINAL INDICATOR
        WC_cp1258(171) = 171 '   # LEFT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1258(172) = 172 '   # NOT SIGN
        WC_cp1258(173) = 173 '   # SOFT HYPHEN
        WC_cp1258(174) = 174 '   # REGISTERED SIGN
        WC_cp1258(175) = 175 '   # MACRON
        WC_cp1258(176) = 176 '   # DEGREE SIGN
        WC_cp1258(177) = 177 '   # PLUS-MINUS SIGN
        WC_cp1258(178) = 178 '   # SUPERSCRIPT TWO
        WC_cp1258(179) = 179 '   # SUPERSCRIPT THREE
        WC_cp1258(180) = 180 '   # ACUTE ACCENT
        WC_cp1258(181) = 181 '   # MICRO SIGN
        WC_cp1258(182) = 182 '   # PILCROW SIGN
        WC_cp1258(183) = 183 '   # MIDDLE DOT
        WC_cp1258(184) = 184 '   # CEDILLA
        WC_cp1258(185) = 185 '   # SUPERSCRIPT ONE
        WC_cp1258(186) = 186 '   # MASCULINE ORDINAL INDICATOR
        WC_cp1258(187) = 187 '   # RIGHT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1258(188) = 188 '   # VULGAR FRACTION ONE QUARTER
        WC_cp1258(189) = 189 '   # VULGAR FRACTION ONE HALF
        WC_cp1258(190) = 190 '   # VULGAR FRACTION THREE QUARTERS
        WC_cp1258(191) = 191 '   # INVERTED QUESTION MARK
        WC_cp1258(192) = 192 '   # LATIN CAPITAL LETTER A WITH GRAVE
        WC_cp1258(193) = 193 '   # LATIN CAPITAL LETTER A WITH ACUTE
        WC_cp1258(194) = 194 '   # LATIN CAPITAL LETTER A WITH CIRCUMFLEX
        WC_cp1258(195) = 258 '   # LATIN CAPITAL LETTER A WITH BREVE
        WC_cp1258(196) = 196 '   # LATIN CAPITAL LETTER A WITH DIAERESIS
        WC_cp1258(197) = 197 '   # LATIN CAPITAL LETTER A WITH RING ABOVE
        WC_cp1258(198) = 198 '   # LATIN CAPITAL LETTER AE
        WC_cp1258(199) = 199 '   # LATIN CAPITAL LETTER C WITH CEDILLA
        WC_cp1258(200) = 200 '   # LATIN CAPITAL LETTER E WITH GRAVE
        WC_cp1258(201) = 201 '   # LATIN CAPITAL LETTER E WITH ACUTE
        WC_cp1258(202) = 202 '   # LATIN CAPITAL LETTER E WITH CIRCUMFLEX
        WC_cp1258(203) = 203 '   # LATIN CAPITAL LETTER E WITH DIAERESIS
        ' Bytes 204, 210, 222, 236 and 242 map to combining marks. Output keeps byte order one for
        ' one and never merges them, so a base letter followed by a mark stays a
        ' base-plus-combining pair.
        WC_cp1258(204) = 768 '   # COMBINING GRAVE ACCENT
        WC_cp1258(205) = 205 '   # LATIN CAPITAL LETTER I WITH ACUTE
        WC_cp1258(206) = 206 '   # LATIN CAPITAL LETTER I WITH CIRCUMFLEX
        WC_cp1258(207) = 207 '   # LATIN CAPITAL LETTER I WITH DIAERESIS
        WC_cp1258(208) = 272 '   # LATIN CAPITAL LETTER D WITH STROKE
        WC_cp1258(209) = 209 '   # LATIN CAPITAL LETTER N WITH TILDE
        WC_cp1258(210) = 777 '   # COMBINING HOOK ABOVE
        WC_cp1258(211) = 211 '   # LATIN CAPITAL LETTER O WITH ACUTE
        WC_cp1258(212) = 212 '   # LATIN CAPITAL LETTER O WITH CIRCUMFLEX
        WC_cp1258(213) = 416 '   # LATIN CAPITAL LETTER O WITH HORN
        WC_cp1258(214) = 214 '   # LATIN CAPITAL LETTER O WITH DIAERESIS
        WC_cp1258(215) = 215 '   # MULTIPLICATION SIGN
        WC_cp1258(216) = 216 '   # LATIN CAPITAL LETTER O WITH STROKE
        WC_cp1258(217) = 217 '   # LATIN CAPITAL LETTER U WITH GRAVE
        WC_cp1258(218) = 218 '   # LATIN CAPITAL LETTER U WITH ACUTE
        WC_cp1258(219) = 219 '   # LATIN CAPITAL LETTER U WITH CIRCUMFLEX
        WC_cp1258(220) = 220 '   # LATIN CAPITAL LETTER U WITH DIAERESIS
        WC_cp1258(221) = 431 '   # LATIN CAPITAL LETTER U WITH HORN
        WC_cp1258(222) = 771 '   # COMBINING TILDE
        WC_cp1258(223) = 223 '   # LATIN SMALL LETTER SHARP S
        WC_cp1258(224) = 224 '   # LATIN SMALL LETTER A WITH GRAVE
        WC_cp1258(225) = 225 '   # LATIN SMALL LETTER A WITH ACUTE
        WC_cp1258(226) = 226 '   # LATIN SMALL LETTER A WITH CIRCUMFLEX
        WC_cp1258(227) = 259 '   # LATIN SMALL LETTER A WITH BREVE
        WC_cp1258(228) = 228 '   # LATIN SMALL LETTER A WITH DIAERESIS
        WC_cp1258(229) = 229 '   # LATIN SMALL LETTER A WITH RING ABOVE
        WC_cp1258(230) = 230 '   # LATIN SMALL LETTER AE
        WC_cp1258(231) = 231 '   # LATIN SMALL LETTER C WITH CEDILLA
        WC_cp1258(232) = 232 '   # LATIN SMALL LETTER E WITH GRAVE
        WC_cp1258(233) = 233 '   # LATIN SMALL LETTER E WITH ACUTE
        WC_cp1258(234) = 234 '   # LATIN SMALL LETTER E WITH CIRCUMFLEX
        WC_cp1258(235) = 235 '   # LATIN SMALL LETTER E WITH DIAERESIS
        WC_cp1258(236) = 769 '   # COMBINING ACUTE ACCENT
        WC_cp1258(237) = 237 '   # LATIN SMALL LETTER I WITH ACUTE
        WC_cp1258(238) = 238 '   # LATIN SMALL LETTER I WITH CIRCUMFLEX
        WC_cp1258(239) = 239 '   # LATIN SMALL LETTER I WITH DIAERESIS
        WC_cp1258(240) = 273 '   # LATIN SMALL LETTER D WITH STROKE
        WC_cp1258(241) = 241 '   # LATIN SMALL LETTER N WITH TILDE
        WC_cp1258(242) = 803 '   # COMBINING DOT BELOW
        WC_cp1258(243) = 243 '   # LATIN SMALL LETTER O WITH ACUTE
        WC_cp1258(244) = 244 '   # LATIN SMALL LETTER O WITH CIRCUMFLEX
        WC_cp1258(245) = 417 '   # LATIN SMALL LETTER O WITH HORN
        WC_cp1258(246) = 246 '   # LATIN SMALL LETTER O WITH DIAERESIS
        WC_cp1258(247) = 247 '   # DIVISION SIGN
        WC_cp1258(248) = 248 '   # LATIN SMALL LETTER O WITH STROKE
        WC_cp1258(249) = 249 '   # LATIN SMALL LETTER U WITH GRAVE
        WC_cp1258(250) = 250 '   # LATIN SMALL LETTER U WITH ACUTE
        WC_cp1258(251) = 251 '   # LATIN SMALL LETTER U WITH CIRCUMFLEX
        WC_cp1258(252) = 252 '   # LATIN SMALL LETTER U WITH DIAERESIS
        WC_cp1258(253) = 432 '   # LATIN SMALL LETTER U WITH HORN
        WC_cp1258(254) = 8363 '  # DONG SIGN
        WC_cp1258(255) = 255 '   # LATIN SMALL LETTER Y WITH DIAERESIS
    End Sub
End Module
