''' <summary>
''' Converts a zero-terminated byte array in the Windows Cyrillic code page into a string of decimal
''' numeric character references, one "&amp;#N;" per byte. Bytes below &amp;H80 are used as their
''' own code point, and higher bytes are looked up in a 256-entry module-level table. InitWC_cp1251
''' fills that table through its private helper. Because the table is shared module state,
''' InitWC_cp1251 must run before cp1251ToString; until then high bytes read 0 and stop the output
''' early.
''' </summary>
Module Cyrillic
    ''' <summary>
    ''' Indexed directly by the byte value. Only &amp;H80 to &amp;HFF are ever read. &amp;H98 has no
    ''' entry and stays 0, as do all slots below &amp;H80.
    ''' </summary>
    Private WC_cp1251(255) As Short

    'cp1251  - Windows Cyrillic
    Public Function cp1251ToString(ByVal inBytes() As Byte) As String
        Dim outStr As String
        Dim indx As Integer
        ' Integer rather than Short, so a negative table value can be lifted by 65536 without
        ' overflow.
        Dim unicode As Integer

        outStr = ""
        indx = 0

        ' inBytes must hold a zero byte, or the read runs past the end of the array. Example: &HC0
        ' &H41 &H00 gives "&#1040;&#65;".
        Do
            ' Bytes below &H80 bypass the table and give their own value, so &H41 becomes 65.
            If (inBytes(indx) < &H80) Then
                unicode = inBytes(indx)
            Else
                ' An unfilled slot reads 0 and is handled like the terminator: &HC0 &H98 &HC1 &H00
                ' gives only "&#1040;".
                unicode = WC_cp1251(inBytes(indx))
            End If
            ' A zero value is never written, and the loop condition below then stops after this
            ' byte.
            If (unicode <> 0) Then
                ' A table value stored as a negative Short is brought back into 0 to 65535, e.g.
                ' -1 becomes 65535.
                If (unicode < 0) Then unicode = unicode + 65536
                ' Str puts a leading space before a positive number (Str(1040) is " 1040"). Trim
                ' removes it so the reference reads "&#1040;".
                outStr = outStr & "&#" & Trim(Str(unicode)) & ";"
            End If
            indx = indx + 1
        Loop While (unicode <> 0)

        ' Holds only references, never literal characters. A leading zero byte returns the empty
        ' string.
        cp1251ToString = outStr
    End Function

    ''' <summary>
    ''' Callers run this once before converting. Running it again writes the same values and changes
    ''' nothing.
    ''' </summary>
    Public Sub InitWC_cp1251()
        InitWC_cp1251_1()
    End Sub

    Private Sub InitWC_cp1251_1()
        ' &H80 to &H9F map to single code points from two ranges, &H402 to &H45F and &H2013 to
        ' &H2122, with no arithmetic rule linking byte and value.
        WC_cp1251(&H80) = &H402
        WC_cp1251(&H81) = &H403
        WC_cp1251(&H82) = &H201A
        WC_cp1251(&H83) = &H453
        WC_cp1251(&H84) = &H201E
        WC_cp1251(&H85) = &H2026
        WC_cp1251(&H86) = &H2020
        WC_cp1251(&H87) = &H2021
        WC_cp1251(&H88) = &H20AC
        WC_cp1251(&H89) = &H2030
        WC_cp1251(&H8A) = &H409
        WC_cp1251(&H8B) = &H2039
        WC_cp1251(&H8C) = &H40A
        WC_cp1251(&H8D) = &H40C
        WC_cp1251(&H8E) = &H40B
        WC_cp1251(&H8F) = &H40F
        WC_cp1251(&H90) = &H452
        WC_cp1251(&H91) = &H2018
        WC_cp1251(&H92) = &H2019
        WC_cp1251(&H93) = &H201C
        WC_cp1251(&H94) = &H201D
        WC_cp1251(&H95) = &H2022
        WC_cp1251(&H96) = &H2013
        WC_cp1251(&H97) = &H2014
        WC_cp1251(&H99) = &H2122
        WC_cp1251(&H9A) = &H459
        WC_cp1251(&H9B) = &H203A
        WC_cp1251(&H9C) = &H45A
        WC_cp1251(&H9D) = &H45C
        WC_cp1251(&H9E) = &H45B
        WC_cp1251(&H9F) = &H45F
        ' &HA0 to &HBF map some bytes to themselves, such as &HA0 and &HB0. The rest map mostly
        ' into &H401 to &H491, with &HB9 giving &H2116.
        WC_cp1251(&HA0) = &HA0
        WC_cp1251(&HA1) = &H40E
        WC_cp1251(&HA2) = &H45E
        WC_cp1251(&HA3) = &H408
        WC_cp1251(&HA4) = &HA4
        WC_cp1251(&HA5) = &H490
        WC_cp1251(&HA6) = &HA6
        WC_cp1251(&HA7) = &HA7
        WC_cp1251(&HA8) = &H401
        WC_cp1251(&HA9) = &HA9
        WC_cp1251(&HAA) = &H404
        WC_cp1251(&HAB) = &HAB
        WC_cp1251(&HAC) = &HAC
        WC_cp1251(&HAD) = &HAD
        WC_cp1251(&HAE) = &HAE
        WC_cp1251(&HAF) = &H407
        WC_cp1251(&HB0) = &HB0
        WC_cp1251(&HB1) = &HB1
        WC_cp1251(&HB2) = &H406
        WC_cp1251(&HB3) = &H456
        WC_cp1251(&HB4) = &H491
        WC_cp1251(&HB5) = &HB5
        WC_cp1251(&HB6) = &HB6
        WC_cp1251(&HB7) = &HB7
        WC_cp1251(&HB8) = &H451
        WC_cp1251(&HB9) = &H2116
        WC_cp1251(&HBA) = &H454
        WC_cp1251(&HBB) = &HBB
        WC_cp1251(&HBC) = &H458
        WC_cp1251(&HBD) = &H405
        WC_cp1251(&HBE) = &H455
        WC_cp1251(&HBF) = &H457
        ' From &HC0 to &HFF each byte b maps to b + &H350, e.g. &HC0 gives &H410 (1040) and &HFF
        ' gives &H44F.
        WC_cp1251(&HC0) = &H410
        WC_cp1251(&HC1) = &H411
        WC_cp1251(&HC2) = &H412
        WC_cp1251(&HC3) = &H413
        WC_cp1251(&HC4) = &H414
        WC_cp1251(&HC5) = &H415
        WC_cp1251(&HC6) = &H416
        WC_cp1251(&HC7) = &H417
        WC_cp1251(&HC8) = &H418
        WC_cp1251(&HC9) = &H419
        WC_cp1251(&HCA) = &H41A
        WC_cp1251(&HCB) = &H41B
        WC_cp1251(&HCC) = &H41C
        WC_cp1251(&HCD) = &H41D
        WC_cp1251(&HCE) = &H41E
        WC_cp1251(&HCF) = &H41F
        WC_cp1251(&HD0) = &H420
        WC_cp1251(&HD1) = &H421
        WC_cp1251(&HD2) = &H422
        WC_cp1251(&HD3) = &H423
        WC_cp1251(&HD4) = &H424
        WC_cp1251(&HD5) = &H425
        WC_cp1251(&HD6) = &H426
        WC_cp1251(&HD7) = &H427
        WC_cp1251(&HD8) = &H428
        WC_cp1251(&HD9) = &H429
        WC_cp1251(&HDA) = &H42A
        WC_cp1251(&HDB) = &H42B
        WC_cp1251(&HDC) = &H42C
        WC_cp1251(&HDD) = &H42D
        WC_cp1251(&HDE) = &H42E
        WC_cp1251(&HDF) = &H42F
        WC_cp1251(&HE0) = &H430
        WC_cp1251(&HE1) = &H431
        WC_cp1251(&HE2) = &H432
        WC_cp1251(&HE3) = &H433
        WC_cp1251(&HE4) = &H434
        WC_cp1251(&HE5) = &H435
        WC_cp1251(&HE6) = &H436
        WC_cp1251(&HE7) = &H437
        WC_cp1251(&HE8) = &H438
        WC_cp1251(&HE9) = &H439
        WC_cp1251(&HEA) = &H43A
        WC_cp1251(&HEB) = &H43B
        WC_cp1251(&HEC) = &H43C
        WC_cp1251(&HED) = &H43D
        WC_cp1251(&HEE) = &H43E
        WC_cp1251(&HEF) = &H43F
        WC_cp1251(&HF0) = &H440
        WC_cp1251(&HF1) = &H441
        WC_cp1251(&HF2) = &H442
        WC_cp1251(&HF3) = &H443
        WC_cp1251(&HF4) = &H444
        WC_cp1251(&HF5) = &H445
        WC_cp1251(&HF6) = &H446
        WC_cp1251(&HF7) = &H447
        WC_cp1251(&HF8) = &H448
        WC_cp1251(&HF9) = &H449
        WC_cp1251(&HFA) = &H44A
        WC_cp1251(&HFB) = &H44B
        WC_cp1251(&HFC) = &H44C
        WC_cp1251(&HFD) = &H44D
        WC_cp1251(&HFE) = &H44E
        WC_cp1251(&HFF) = &H44F
    End Sub
End Module
