''' <summary>
''' cp-1257
''' </summary>
Module Baltic

    ''' <summary>
    ''' 256 slots, one per byte value. Slots 0 to 127 are never read, because lower bytes pass
    ''' through as their own codes.
    ''' </summary>
    Private WC_cp1257(255) As Int16

    ''' <summary>
    ''' Every byte becomes an HTML numeric character reference, ASCII included, so &amp;H41 gives
    ''' "&amp;#65;". InitWC_cp1257 must run first. Until then all slots are zero, and the first byte
    ''' of 128 or more ends the output.
    ''' </summary>
    Public Function cp1257ToString(ByVal inBytes() As Byte) As String
        ' Returns a string from cp1257 bytes
        ' Convert non-ANSI chars

        Dim index As Integer   'Index on ByteArray (0 to ByteArray.Length)
        ' Integer rather than Int16, so that adding 65536 below cannot overflow.
        Dim convCode As Integer
        cp1257ToString = ""
        ' The loop test is at the bottom, so an empty array ends here, before the first read.
        If inBytes.Length = 0 Then Exit Function
        Do
            ' Slots 129, 131, 136, 138, 140, 144, 152, 154, 156, 159, 161 and 165 are never
            ' filled, so those bytes read as zero.
            If inBytes(index) < &H80S Then convCode = inBytes(index) Else convCode = WC_cp1257(inBytes(index))
            ' A zero code is not written and it also fails the loop test. It can come from a 0x00
            ' byte or an unfilled slot, and every later byte is dropped.
            If convCode <> 0 Then  'If ByteArray(index)>127 then remap from 128
                If convCode < 0 Then
                    ' Stored negatives are lifted back above 32767, so -1 becomes 65535. No entry
                    ' in this table is negative.
                    convCode = convCode + 256 * 256  ' This is a 16 bit unicode
                End If
                ' Str puts a space before a positive number and Trim removes it. Str(352) is "
                ' 352", which gives "&#352;".
                cp1257ToString = cp1257ToString & "&#" & Trim(Str(convCode)) & ";"
            End If
            index += 1
        Loop While convCode <> 0 And index < inBytes.Length
    End Function

    ''' <summary>
    ''' Fills the table read by cp1257ToString. The values are fixed, so a second call rewrites the
    ''' same entries.
    ''' </summary>
    Public Sub InitWC_cp1257()
        InitWC_cp1257_1()
    End Sub

    ''' <summary>
    ''' Only the listed slots are set, and any slot left out stays zero and ends conversion when its
    ''' byte is met.
    ''' </summary>
    Private Sub InitWC_cp1257_1()
        ' Initialize cp1257 array
        ' Translated from Java

        WC_cp1257(128) = 8364 '  # EURO SIGN
        WC_cp1257(130) = 8218 '  # SINGLE LOW-9 QUOTATION MARK
        WC_cp1257(132) = 8222 '  # DOUBLE LOW-9 QUOTATION MARK
        WC_cp1257(133) = 8230 '  # HORIZONTAL ELLIPSIS
        WC_cp1257(134) = 8224 '  # DAGGER
        WC_cp1257(135) = 8225 '  # DOUBLE DAGGER
        WC_cp1257(137) = 8240 '  # PER MILLE SIGN
        WC_cp1257(139) = 8249 '  # SINGLE LEFT-POINTING ANGLE QUOTATION MARK
        ' 141, 142 and 143 map to spacing accent signs, not combining marks, so each one comes out
        ' as a standalone character.
        WC_cp1257(141) = 168 '   # DIAERESIS
        WC_cp1257(142) = 711 '   # CARON
        WC_cp1257(143) = 184 '   # CEDILLA
        WC_cp1257(145) = 8216 '  # LEFT SINGLE QUOTATION MARK
        WC_cp1257(146) = 8217 '  # RIGHT SINGLE QUOTATION MARK
        WC_cp1257(147) = 8220 '  # LEFT DOUBLE QUOTATION MARK
        WC_cp1257(148) = 8221 '  # RIGHT DOUBLE QUOTATION MARK
        WC_cp1257(149) = 8226 '  # BULLET
        WC_cp1257(150) = 8211 '  # EN DASH
        WC_cp1257(151) = 8212 '  # EM DASH
        WC_cp1257(153) = 8482 '  # TRADE MARK SIGN
        WC_cp1257(155) = 8250 '  # SINGLE RIGHT-POINTING ANGLE QUOTATION MARK
        WC_cp1257(157) = 175 '   # MACRON
        WC_cp1257(158) = 731 '   # OGONEK
        WC_cp1257(160) = 160 '   # NO-BREAK SPACE
        WC_cp1257(162) = 162 '   # CENT SIGN
        WC_cp1257(163) = 163 '   # POUND SIGN
        WC_cp1257(164) = 164 '   # CURRENCY SIGN
        WC_cp1257(166) = 166 '   # BROKEN BAR
        WC_cp1257(167) = 167 '   # SECTION SIGN
        WC_cp1257(168) = 216 '   # LATIN CAPITAL LETTER O WITH STROKE
        WC_cp1257(169) = 169 '   # COPYRIGHT SIGN
        WC_cp1257(170) = 342 '   # LATIN CAPITAL LETTER R WITH CEDILLA
        WC_cp1257(171) = 171 '   # LEFT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1257(172) = 172 '   # NOT SIGN
        WC_cp1257(173) = 173 '   # SOFT HYPHEN
        WC_cp1257(174) = 174 '   # REGISTERED SIGN
        WC_cp1257(175) = 198 '   # LATIN CAPITAL LETTER AE
        WC_cp1257(176) = 176 '   # DEGREE SIGN
        WC_cp1257(177) = 177 '   # PLUS-MINUS SIGN
        WC_cp1257(178) = 178 '   # SUPERSCRIPT TWO
        WC_cp1257(179) = 179 '   # SUPERSCRIPT THREE
        WC_cp1257(180) = 180 '   # ACUTE ACCENT
        WC_cp1257(181) = 181 '   # MICRO SIGN
        WC_cp1257(182) = 182 '   # PILCROW SIGN
        WC_cp1257(183) = 183 '   # MIDDLE DOT
        WC_cp1257(184) = 248 '   # LATIN SMALL LETTER O WITH STROKE
        WC_cp1257(185) = 185 '   # SUPERSCRIPT ONE
        WC_cp1257(186) = 343 '   # LATIN SMALL LETTER R WITH CEDILLA
        WC_cp1257(187) = 187 '   # RIGHT-POINTING DOUBLE ANGLE QUOTATION MARK
        WC_cp1257(188) = 188 '   # VULGAR FRACTION ONE QUARTER
        WC_cp1257(189) = 189 '   # VULGAR FRACTION ONE HALF
        WC_cp1257(190) = 190 '   # VULGAR FRACTION THREE QUARTERS
        WC_cp1257(191) = 230 '   # LATIN SMALL LETTER AE
        WC_cp1257(192) = 260 '   # LATIN CAPITAL LETTER A WITH OGONEK
        WC_cp1257(193) = 302 '   # LATIN CAPITAL LETTER I WITH OGONEK
        WC_cp1257(194) = 256 '   # LATIN CAPITAL LETTER A WITH MACRON
        WC_cp1257(195) = 262 '   # LATIN CAPITAL LETTER C WITH ACUTE
        WC_cp1257(196) = 196 '   # LATIN CAPITAL LETTER A WITH DIAERESIS
        WC_cp1257(197) = 197 '   # LATIN CAPITAL LETTER A WITH RING ABOVE
        WC_cp1257(198) = 280 '   # LATIN CAPITAL LETTER E WITH OGONEK
        WC_cp1257(199) = 274 '   # LATIN CAPITAL LETTER E WITH MACRON
        WC_cp1257(200) = 268 '   # LATIN CAPITAL LETTER C WITH CARON
        WC_cp1257(201) = 201 '   # LATIN CAPITAL LETTER E WITH ACUTE
        WC_cp1257(202) = 377 '   # LATIN CAPITAL LETTER Z WITH ACUTE
        WC_cp1257(203) = 278 '   # LATIN CAPITAL LETTER E WITH DOT ABOVE
        WC_cp1257(204) = 290 '   # LATIN CAPITAL LETTER G WITH CEDILLA
        WC_cp1257(205) = 310 '   # LATIN CAPITAL LETTER K WITH CEDILLA
        WC_cp1257(206) = 298 '   # LATIN CAPITAL LETTER I WITH MACRON
        WC_cp1257(207) = 315 '   # LATIN CAPITAL LETTER L WITH CEDILLA
        WC_cp1257(208) = 352 '   # LATIN CAPITAL LETTER S WITH CARON
        WC_cp1257(209) = 323 '   # LATIN CAPITAL LETTER N WITH ACUTE
        WC_cp1257(210) = 325 '   # LATIN CAPITAL LETTER N WITH CEDILLA
        WC_cp1257(211) = 211 '   # LATIN CAPITAL LETTER O WITH ACUTE
        WC_cp1257(212) = 332 '   # LATIN CAPITAL LETTER O WITH MACRON
        WC_cp1257(213) = 213 '   # LATIN CAPITAL LETTER O WITH TILDE
        WC_cp1257(214) = 214 '   # LATIN CAPITAL LETTER O WITH DIAERESIS
        WC_cp1257(215) = 215 '   # MULTIPLICATION SIGN
        WC_cp1257(216) = 370 '   # LATIN CAPITAL LETTER U WITH OGONEK
        WC_cp1257(217) = 321 '   # LATIN CAPITAL LETTER L WITH STROKE
        WC_cp1257(218) = 346 '   # LATIN CAPITAL LETTER S WITH ACUTE
        WC_cp1257(219) = 362 '   # LATIN CAPITAL LETTER U WITH MACRON
        WC_cp1257(220) = 220 '   # LATIN CAPITAL LETTER U WITH DIAERESIS
        WC_cp1257(221) = 379 '   # LATIN CAPITAL LETTER Z WITH DOT ABOVE
        WC_cp1257(222) = 381 '   # LATIN CAPITAL LETTER Z WITH CARON
        WC_cp1257(223) = 223 '   # LATIN SMALL LETTER SHARP S
        WC_cp1257(224) = 261 '   # LATIN SMALL LETTER A WITH OGONEK
        WC_cp1257(225) = 303 '   # LATIN SMALL LETTER I WITH OGONEK
        WC_cp1257(226) = 257 '   # LATIN SMALL LETTER A WITH MACRON
        WC_cp1257(227) = 263 '   # LATIN SMALL LETTER C WITH ACUTE
        WC_cp1257(228) = 228 '   # LATIN SMALL LETTER A WITH DIAERESIS
        WC_cp1257(229) = 229 '   # LATIN SMALL LETTER A WITH RING ABOVE
        WC_cp1257(230) = 281 '   # LATIN SMALL LETTER E WITH OGONEK
        WC_cp1257(231) = 275 '   # LATIN SMALL LETTER E WITH MACRON
        WC_cp1257(232) = 269 '   # LATIN SMALL LETTER C WITH CARON
        WC_cp1257(233) = 233 '   # LATIN SMALL LETTER E WITH ACUTE
        WC_cp1257(234) = 378 '   # LATIN SMALL LETTER Z WITH ACUTE
        WC_cp1257(235) = 279 '   # LATIN SMALL LETTER E WITH DOT ABOVE
        WC_cp1257(236) = 291 '   # LATIN SMALL LETTER G WITH CEDILLA
        WC_cp1257(237) = 311 '   # LATIN SMALL LETTER K WITH CEDILLA
        WC_cp1257(238) = 299 '   # LATIN SMALL LETTER I WITH MACRON
        WC_cp1257(239) = 316 '   # LATIN SMALL LETTER L WITH CEDILLA
        WC_cp1257(240) = 353 '   # LATIN SMALL LETTER S WITH CARON
        WC_cp1257(241) = 324 '   # LATIN SMALL LETTER N WITH ACUTE
        WC_cp1257(242) = 326 '   # LATIN SMALL LETTER N WITH CEDILLA
        WC_cp1257(243) = 243 '   # LATIN SMALL LETTER O WITH ACUTE
        WC_cp1257(244) = 333 '   # LATIN SMALL LETTER O WITH MACRON
        WC_cp1257(245) = 245 '   # LATIN SMALL LETTER O WITH TILDE
        WC_cp1257(246) = 246 '   # LATIN SMALL LETTER O WITH DIAERESIS
        WC_cp1257(247) = 247 '   # DIVISION SIGN
        WC_cp1257(248) = 371 '   # LATIN SMALL LETTER U WITH OGONEK
        WC_cp1257(249) = 322 '   # LATIN SMALL LETTER L WITH STROKE
        WC_cp1257(250) = 347 '   # LATIN SMALL LETTER S WITH ACUTE
        WC_cp1257(251) = 363 '   # LATIN SMALL LETTER U WITH MACRON
        WC_cp1257(252) = 252 '   # LATIN SMALL LETTER U WITH DIAERESIS
        WC_cp1257(253) = 380 '   # LATIN SMALL LETTER Z WITH DOT ABOVE
        WC_cp1257(254) = 382 '   # LATIN SMALL LETTER Z WITH CARON
        WC_cp1257(255) = 729 '   # DOT ABOVE

    End Sub
End Module
