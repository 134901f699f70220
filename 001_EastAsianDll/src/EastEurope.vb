''' <summary>
''' Turns a zero-terminated byte array in the Windows Eastern European code page into decimal
''' numeric character references, one "&amp;#N;" for each byte before the first zero. cp1250ToString
''' copies bytes below &amp;H80 straight through as code points and sends higher bytes through the
''' module-level WC_cp1250 table. The table is shared by every caller. It is written only by
''' InitWC_cp1250, which hands the work to a private routine that holds one assignment per byte.
''' </summary>
Module EastEurope
    ''' <summary>
    ''' InitWC_cp1250 fills &amp;H80 to &amp;HFF. Lower entries stay 0 and are never read.
    ''' </summary>
    Private WC_cp1250(255) As Short

    'cp1250  - Windows Eastern European 
    Public Function cp1250ToString(ByVal inBytes() As Byte) As String
        Dim outStr As String
        Dim indx As Integer
        ' Integer, so the +65536 step can hold values past the Short range.
        Dim unicode As Integer

        ' Stays empty when the first byte is zero.
        outStr = ""
        indx = 0

        Do
            ' Bytes from &H80 up are read from the table, e.g. &H80 gives "&#8364;".
            If (inBytes(indx) < &H80) Then
                ' The byte itself is the code point: &H41 gives "&#65;".
                unicode = inBytes(indx)
            Else
                ' Every entry from &H80 to &HFF is assigned, so after initialisation only a zero
                ' byte ends the output. Example: &HA3 maps to &H141 and gives "&#321;".
                unicode = WC_cp1250(inBytes(indx))
            End If
            ' The zero that ends the loop is not written to the output.
            If (unicode <> 0) Then
                ' A table value stored as a negative Short is moved back into 0 to 65535, e.g. -2
                ' becomes 65534.
                If (unicode < 0) Then unicode = unicode + 65536
                ' Trim removes the space Str places before a positive number, so 321 is written as
                ' "&#321;".
                outStr = outStr & "&#" & Trim(Str(unicode)) & ";"
            End If
            ' Moves on after every byte, including the zero, where the loop condition then stops.
            indx = indx + 1
        Loop While (unicode <> 0)

        ' Bytes after the first zero are ignored: &H41 &H00 &H42 gives "&#65;".
        cp1250ToString = outStr
    End Function

    ''' <summary>
    ''' Call before cp1250ToString. Until then every byte from &amp;H80 up reads 0 and ends the
    ''' output.
    ''' </summary>
    Public Sub InitWC_cp1250()
        ' Repeating the call writes the same values again and changes nothing.
        InitWC_cp1250_1()
    End Sub

    Private Sub InitWC_cp1250_1()

        ' &H81, &H83, &H88, &H90 and &H98 map to themselves. The other bytes up to &H9F map to
        ' values from &H15A upward.
        WC_cp1250(&H80) = &H20AC
        WC_cp1250(&H81) = &H81
        WC_cp1250(&H82) = &H201A
        WC_cp1250(&H83) = &H83
        WC_cp1250(&H84) = &H201E
        WC_cp1250(&H85) = &H2026
        WC_cp1250(&H86) = &H2020
        WC_cp1250(&H87) = &H2021
        WC_cp1250(&H88) = &H88
        WC_cp1250(&H89) = &H2030
        WC_cp1250(&H8A) = &H160
        WC_cp1250(&H8B) = &H2039
        WC_cp1250(&H8C) = &H15A
        WC_cp1250(&H8D) = &H164
        WC_cp1250(&H8E) = &H17D
        WC_cp1250(&H8F) = &H179
        WC_cp1250(&H90) = &H90
        WC_cp1250(&H91) = &H2018
        WC_cp1250(&H92) = &H2019
        WC_cp1250(&H93) = &H201C
        WC_cp1250(&H94) = &H201D
        WC_cp1250(&H95) = &H2022
        WC_cp1250(&H96) = &H2013
        WC_cp1250(&H97) = &H2014
        WC_cp1250(&H98) = &H98
        WC_cp1250(&H99) = &H2122
        WC_cp1250(&H9A) = &H161
        WC_cp1250(&H9B) = &H203A
        WC_cp1250(&H9C) = &H15B
        WC_cp1250(&H9D) = &H165
        WC_cp1250(&H9E) = &H17E
        WC_cp1250(&H9F) = &H17A
        ' From &HA0 to &HFF each byte maps either to itself or to a value from &H102 to &H2DD.
        WC_cp1250(&HA0) = &HA0
        WC_cp1250(&HA1) = &H2C7
        WC_cp1250(&HA2) = &H2D8
        WC_cp1250(&HA3) = &H141
        WC_cp1250(&HA4) = &HA4
        WC_cp1250(&HA5) = &H104
        WC_cp1250(&HA6) = &HA6
        WC_cp1250(&HA7) = &HA7
        WC_cp1250(&HA8) = &HA8
        WC_cp1250(&HA9) = &HA9
        WC_cp1250(&HAA) = &H15E
        WC_cp1250(&HAB) = &HAB
        WC_cp1250(&HAC) = &HAC
        WC_cp1250(&HAD) = &HAD
        WC_cp1250(&HAE) = &HAE
        WC_cp1250(&HAF) = &H17B
        WC_cp1250(&HB0) = &HB0
        WC_cp1250(&HB1) = &HB1
        WC_cp1250(&HB2) = &H2DB
        WC_cp1250(&HB3) = &H142
        WC_cp1250(&HB4) = &HB4
        WC_cp1250(&HB5) = &HB5
        WC_cp1250(&HB6) = &HB6
        WC_cp1250(&HB7) = &HB7
        WC_cp1250(&HB8) = &HB8
        WC_cp1250(&HB9) = &H105
        WC_cp1250(&HBA) = &H15F
        WC_cp1250(&HBB) = &HBB
        WC_cp1250(&HBC) = &H13D
        WC_cp1250(&HBD) = &H2DD
        WC_cp1250(&HBE) = &H13E
        WC_cp1250(&HBF) = &H17C
        ' In &HC0 to &HDE, every byte that does not map to itself has a partner &H20 higher whose
        ' value is one more: &HC0 gives &H154 and &HE0 gives &H155.
        WC_cp1250(&HC0) = &H154
        WC_cp1250(&HC1) = &HC1
        WC_cp1250(&HC2) = &HC2
        WC_cp1250(&HC3) = &H102
        WC_cp1250(&HC4) = &HC4
        WC_cp1250(&HC5) = &H139
        WC_cp1250(&HC6) = &H106
        WC_cp1250(&HC7) = &HC7
        WC_cp1250(&HC8) = &H10C
        WC_cp1250(&HC9) = &HC9
        WC_cp1250(&HCA) = &H118
        WC_cp1250(&HCB) = &HCB
        WC_cp1250(&HCC) = &H11A
        WC_cp1250(&HCD) = &HCD
        WC_cp1250(&HCE) = &HCE
        WC_cp1250(&HCF) = &H10E
        WC_cp1250(&HD0) = &H110
        WC_cp1250(&HD1) = &H143
        WC_cp1250(&HD2) = &H147
        WC_cp1250(&HD3) = &HD3
        WC_cp1250(&HD4) = &HD4
        WC_cp1250(&HD5) = &H150
        WC_cp1250(&HD6) = &HD6
        WC_cp1250(&HD7) = &HD7
        WC_cp1250(&HD8) = &H158
        WC_cp1250(&HD9) = &H16E
        WC_cp1250(&HDA) = &HDA
        WC_cp1250(&HDB) = &H170
        WC_cp1250(&HDC) = &HDC
        WC_cp1250(&HDD) = &HDD
        WC_cp1250(&HDE) = &H162
        WC_cp1250(&HDF) = &HDF
        WC_cp1250(&HE0) = &H155
        WC_cp1250(&HE1) = &HE1
        WC_cp1250(&HE2) = &HE2
        WC_cp1250(&HE3) = &H103
        WC_cp1250(&HE4) = &HE4
        WC_cp1250(&HE5) = &H13A
        WC_cp1250(&HE6) = &H107
        WC_cp1250(&HE7) = &HE7
        WC_cp1250(&HE8) = &H10D
        WC_cp1250(&HE9) = &HE9
        WC_cp1250(&HEA) = &H119
        WC_cp1250(&HEB) = &HEB
        WC_cp1250(&HEC) = &H11B
        WC_cp1250(&HED) = &HED
        WC_cp1250(&HEE) = &HEE
        WC_cp1250(&HEF) = &H10F
        WC_cp1250(&HF0) = &H111
        WC_cp1250(&HF1) = &H144
        WC_cp1250(&HF2) = &H148
        WC_cp1250(&HF3) = &HF3
        WC_cp1250(&HF4) = &HF4
        WC_cp1250(&HF5) = &H151
        WC_cp1250(&HF6) = &HF6
        WC_cp1250(&HF7) = &HF7
        WC_cp1250(&HF8) = &H159
        WC_cp1250(&HF9) = &H16F
        WC_cp1250(&HFA) = &HFA
        WC_cp1250(&HFB) = &H171
        WC_cp1250(&HFC) = &HFC
        WC_cp1250(&HFD) = &HFD
        WC_cp1250(&HFE) = &H163
        ' &HFF is the only byte from &HE0 up that neither maps to itself nor follows the one-more
        ' pattern.
        WC_cp1250(&HFF) = &H2D9
    End Sub
End Module
