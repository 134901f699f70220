''' <summary>
''' Converts a zero-terminated byte array in the Windows Turkish code page into decimal numeric
''' character references, one "&amp;#N;" per byte before the first zero. Bytes below &amp;H80 pass
''' through as their own code point, and higher bytes are looked up in the module-level WC_cp1254
''' table. That table is empty until InitWC_cp1254 runs its private fill routine, so the init call
''' has to come before any cp1254ToString call.
''' </summary>
Module Turkish
    ''' <summary>
    ''' Every slot from &amp;H80 to &amp;HFF is assigned, so after initialisation only a zero byte
    ''' stops a conversion. Lower slots stay 0 and are never read.
    ''' </summary>
    Private WC_cp1254(255) As Short

    'cp1254 - Windows Turkish 
    Public Function cp1254ToString(ByVal inBytes() As Byte) As String
        Dim outStr As String
        Dim indx As Integer
        ' Integer, so adding 65536 to a negative table value does not overflow.
        Dim unicode As Integer

        ' A leading zero byte leaves this empty.
        outStr = ""
        indx = 0

        ' inBytes must hold a zero byte, or the read runs past the end of the array. Example: &HDD
        ' &HFD &H00 gives "&#304;&#305;".
        Do
            If (inBytes(indx) < &H80) Then
                ' The byte is its own code point: &H41 gives "&#65;".
                unicode = inBytes(indx)
            Else
                ' &H81, &H8D to &H90, &H9D and &H9E have no letter and keep their own value, as in
                ' the Windows code page.
                unicode = WC_cp1254(inBytes(indx))
            End If
            ' The terminating zero is not written out.
            If (unicode <> 0) Then
                ' Brings a value stored as a negative Short back into 0 to 65535, e.g. -1 becomes
                ' 65535.
                If (unicode < 0) Then unicode = unicode + 65536
                ' Trim drops the leading space that Str puts before a positive number. Str(376) is
                ' " 376", which becomes "&#376;".
                outStr = outStr & "&#" & Trim(Str(unicode)) & ";"
            End If
            ' Steps past every byte read, including the zero that ends the loop.
            indx = indx + 1
        Loop While (unicode <> 0)

        ' Holds references only, so bytes after the first zero never appear.
        cp1254ToString = outStr
    End Function

    ''' <summary>
    ''' A second call rewrites the same values and changes nothing.
    ''' </summary>
    Public Sub InitWC_cp1254()
        InitWC_cp1254_1()
    End Sub

    Private Sub InitWC_cp1254_1()

        ' Apart from the bytes that keep their own value, &H80 to &H9F map to values from &H152
        ' upward.
        WC_cp1254(&H80) = &H20AC
        WC_cp1254(&H81) = &H81
        WC_cp1254(&H82) = &H201A
        WC_cp1254(&H83) = &H192
        WC_cp1254(&H84) = &H201E
        WC_cp1254(&H85) = &H2026
        WC_cp1254(&H86) = &H2020
        WC_cp1254(&H87) = &H2021
        WC_cp1254(&H88) = &H2C6
        WC_cp1254(&H89) = &H2030
        WC_cp1254(&H8A) = &H160
        WC_cp1254(&H8B) = &H2039
        WC_cp1254(&H8C) = &H152
        WC_cp1254(&H8D) = &H8D
        WC_cp1254(&H8E) = &H8E
        WC_cp1254(&H8F) = &H8F
        WC_cp1254(&H90) = &H90
        WC_cp1254(&H91) = &H2018
        WC_cp1254(&H92) = &H2019
        WC_cp1254(&H93) = &H201C
        WC_cp1254(&H94) = &H201D
        WC_cp1254(&H95) = &H2022
        WC_cp1254(&H96) = &H2013
        WC_cp1254(&H97) = &H2014
        WC_cp1254(&H98) = &H2DC
        WC_cp1254(&H99) = &H2122
        WC_cp1254(&H9A) = &H161
        WC_cp1254(&H9B) = &H203A
        WC_cp1254(&H9C) = &H153
        WC_cp1254(&H9D) = &H9D
        WC_cp1254(&H9E) = &H9E
        WC_cp1254(&H9F) = &H178
        ' From &HA0 to &HFF every byte maps to itself except six: &HD0, &HDD, &HDE, &HF0, &HFD and
        ' &HFE.
        WC_cp1254(&HA0) = &HA0
        WC_cp1254(&HA1) = &HA1
        WC_cp1254(&HA2) = &HA2
        WC_cp1254(&HA3) = &HA3
        WC_cp1254(&HA4) = &HA4
        WC_cp1254(&HA5) = &HA5
        WC_cp1254(&HA6) = &HA6
        WC_cp1254(&HA7) = &HA7
        WC_cp1254(&HA8) = &HA8
        WC_cp1254(&HA9) = &HA9
        WC_cp1254(&HAA) = &HAA
        WC_cp1254(&HAB) = &HAB
        WC_cp1254(&HAC) = &HAC
        WC_cp1254(&HAD) = &HAD
        WC_cp1254(&HAE) = &HAE
        WC_cp1254(&HAF) = &HAF
        WC_cp1254(&HB0) = &HB0
        WC_cp1254(&HB1) = &HB1
        WC_cp1254(&HB2) = &HB2
        WC_cp1254(&HB3) = &HB3
        WC_cp1254(&HB4) = &HB4
        WC_cp1254(&HB5) = &HB5
        WC_cp1254(&HB6) = &HB6
        WC_cp1254(&HB7) = &HB7
        WC_cp1254(&HB8) = &HB8
        WC_cp1254(&HB9) = &HB9
        WC_cp1254(&HBA) = &HBA
        WC_cp1254(&HBB) = &HBB
        WC_cp1254(&HBC) = &HBC
        WC_cp1254(&HBD) = &HBD
        WC_cp1254(&HBE) = &HBE
        WC_cp1254(&HBF) = &HBF
        WC_cp1254(&HC0) = &HC0
        WC_cp1254(&HC1) = &HC1
        WC_cp1254(&HC2) = &HC2
        WC_cp1254(&HC3) = &HC3
        WC_cp1254(&HC4) = &HC4
        WC_cp1254(&HC5) = &HC5
        WC_cp1254(&HC6) = &HC6
        WC_cp1254(&HC7) = &HC7
        WC_cp1254(&HC8) = &HC8
        WC_cp1254(&HC9) = &HC9
        WC_cp1254(&HCA) = &HCA
        WC_cp1254(&HCB) = &HCB
        WC_cp1254(&HCC) = &HCC
        WC_cp1254(&HCD) = &HCD
        WC_cp1254(&HCE) = &HCE
        WC_cp1254(&HCF) = &HCF
        ' Each of those six pairs with a byte &H20 away whose value differs by one: &HD0 gives
        ' &H11E (286) and &HF0 gives &H11F (287).
        WC_cp1254(&HD0) = &H11E
        WC_cp1254(&HD1) = &HD1
        WC_cp1254(&HD2) = &HD2
        WC_cp1254(&HD3) = &HD3
        WC_cp1254(&HD4) = &HD4
        WC_cp1254(&HD5) = &HD5
        WC_cp1254(&HD6) = &HD6
        WC_cp1254(&HD7) = &HD7
        WC_cp1254(&HD8) = &HD8
        WC_cp1254(&HD9) = &HD9
        WC_cp1254(&HDA) = &HDA
        WC_cp1254(&HDB) = &HDB
        WC_cp1254(&HDC) = &HDC
        ' &HDD and &HDE give &H130 and &H15E, and their partners &HFD and &HFE give &H131 and
        ' &H15F.
        WC_cp1254(&HDD) = &H130
        WC_cp1254(&HDE) = &H15E
        WC_cp1254(&HDF) = &HDF
        WC_cp1254(&HE0) = &HE0
        WC_cp1254(&HE1) = &HE1
        WC_cp1254(&HE2) = &HE2
        WC_cp1254(&HE3) = &HE3
        WC_cp1254(&HE4) = &HE4
        WC_cp1254(&HE5) = &HE5
        WC_cp1254(&HE6) = &HE6
        WC_cp1254(&HE7) = &HE7
        WC_cp1254(&HE8) = &HE8
        WC_cp1254(&HE9) = &HE9
        WC_cp1254(&HEA) = &HEA
        WC_cp1254(&HEB) = &HEB
        WC_cp1254(&HEC) = &HEC
        WC_cp1254(&HED) = &HED
        WC_cp1254(&HEE) = &HEE
        WC_cp1254(&HEF) = &HEF
        WC_cp1254(&HF0) = &H11F
        WC_cp1254(&HF1) = &HF1
        WC_cp1254(&HF2) = &HF2
        WC_cp1254(&HF3) = &HF3
        WC_cp1254(&HF4) = &HF4
        WC_cp1254(&HF5) = &HF5
        WC_cp1254(&HF6) = &HF6
        WC_cp1254(&HF7) = &HF7
        WC_cp1254(&HF8) = &HF8
        WC_cp1254(&HF9) = &HF9
        WC_cp1254(&HFA) = &HFA
        WC_cp1254(&HFB) = &HFB
        WC_cp1254(&HFC) = &HFC
        WC_cp1254(&HFD) = &H131
        WC_cp1254(&HFE) = &H15F
        ' &HFF maps to itself and is the last entry.
        WC_cp1254(&HFF) = &HFF
    End Sub
End Module
