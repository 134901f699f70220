''' <summary>
''' Converts a zero-terminated byte array in the Windows Greek code page into decimal numeric
''' character references, one "&amp;#N;" per byte. Bytes below &amp;H80 stand for themselves. Higher
''' bytes go through the module-level WC_cp1253 table, which InitWC_cp1253 fills through a private
''' routine and which must be filled before any conversion. The table leaves several high bytes
''' unassigned; those read 0, and the conversion loop treats that as the end of input.
''' </summary>
Module Greek
    ''' <summary>
    ''' Unassigned slots, such as &amp;H81, &amp;HAA, &amp;HD2 and &amp;HFF, stay 0 like every slot
    ''' below &amp;H80.
    ''' </summary>
    Private WC_cp1253(255) As Short

    'cp1253 - Windows Greek 
    Public Function cp1253ToString(ByVal inBytes() As Byte) As String
        Dim outStr As String
        Dim indx As Integer
        ' Integer, so the +65536 step fits.
        Dim unicode As Integer

        outStr = ""
        indx = 0

        ' inBytes must hold a zero byte, or the read runs past the end of the array. Example: &HC1
        ' &HE1 &H00 gives "&#913;&#945;".
        Do
            If (inBytes(indx) < &H80) Then
                ' No table lookup here: &H41 gives 65.
                unicode = inBytes(indx)
            Else
                ' An unassigned byte stops the output like a zero: &HC1 &HD2 &HC2 &H00 gives only
                ' "&#913;".
                unicode = WC_cp1253(inBytes(indx))
            End If
            ' The terminating zero produces no reference.
            If (unicode <> 0) Then
                ' Restores a value stored as a negative Short to the range 0 to 65535, e.g. -1
                ' becomes 65535.
                If (unicode < 0) Then unicode = unicode + 65536
                ' Trim drops the leading space that Str puts before a positive number, so 913
                ' becomes "&#913;".
                outStr = outStr & "&#" & Trim(Str(unicode)) & ";"
            End If
            indx = indx + 1
        Loop While (unicode <> 0)

        ' Contains only references. A first byte that is zero or unassigned returns the empty
        ' string.
        cp1253ToString = outStr
    End Function

    ''' <summary>
    ''' Run this once before any conversion. The table persists in the module, and a second call
    ''' rewrites the same values.
    ''' </summary>
    Public Sub InitWC_cp1253()
        InitWC_cp1253_1()
    End Sub

    Private Sub InitWC_cp1253_1()

        ' &H80 to &H9F are sparse, and each assigned byte maps to a value from &H192 upward.
        WC_cp1253(&H80) = &H20AC
        WC_cp1253(&H82) = &H201A
        WC_cp1253(&H83) = &H192
        WC_cp1253(&H84) = &H201E
        WC_cp1253(&H85) = &H2026
        WC_cp1253(&H86) = &H2020
        WC_cp1253(&H87) = &H2021
        WC_cp1253(&H89) = &H2030
        WC_cp1253(&H8B) = &H2039
        WC_cp1253(&H91) = &H2018
        WC_cp1253(&H92) = &H2019
        WC_cp1253(&H93) = &H201C
        WC_cp1253(&H94) = &H201D
        WC_cp1253(&H95) = &H2022
        WC_cp1253(&H96) = &H2013
        WC_cp1253(&H97) = &H2014
        WC_cp1253(&H99) = &H2122
        WC_cp1253(&H9B) = &H203A
        ' &HA0 to &HBF mostly map to themselves. &HA1, &HA2, &HAF, &HB4, &HB8 to &HBA, &HBC, &HBE
        ' and &HBF map higher, and &HAA is left out.
        WC_cp1253(&HA0) = &HA0
        WC_cp1253(&HA1) = &H385
        WC_cp1253(&HA2) = &H386
        WC_cp1253(&HA3) = &HA3
        WC_cp1253(&HA4) = &HA4
        WC_cp1253(&HA5) = &HA5
        WC_cp1253(&HA6) = &HA6
        WC_cp1253(&HA7) = &HA7
        WC_cp1253(&HA8) = &HA8
        WC_cp1253(&HA9) = &HA9
        WC_cp1253(&HAB) = &HAB
        WC_cp1253(&HAC) = &HAC
        WC_cp1253(&HAD) = &HAD
        WC_cp1253(&HAE) = &HAE
        WC_cp1253(&HAF) = &H2015
        WC_cp1253(&HB0) = &HB0
        WC_cp1253(&HB1) = &HB1
        WC_cp1253(&HB2) = &HB2
        WC_cp1253(&HB3) = &HB3
        WC_cp1253(&HB4) = &H384
        WC_cp1253(&HB5) = &HB5
        WC_cp1253(&HB6) = &HB6
        WC_cp1253(&HB7) = &HB7
        WC_cp1253(&HB8) = &H388
        WC_cp1253(&HB9) = &H389
        WC_cp1253(&HBA) = &H38A
        WC_cp1253(&HBB) = &HBB
        WC_cp1253(&HBC) = &H38C
        WC_cp1253(&HBD) = &HBD
        WC_cp1253(&HBE) = &H38E
        WC_cp1253(&HBF) = &H38F
        ' From &HC0 to &HFE each byte b maps to b + &H2D0, with &HD2 skipped: &HC1 gives &H391
        ' (913) and &HFE gives &H3CE.
        WC_cp1253(&HC0) = &H390
        WC_cp1253(&HC1) = &H391
        WC_cp1253(&HC2) = &H392
        WC_cp1253(&HC3) = &H393
        WC_cp1253(&HC4) = &H394
        WC_cp1253(&HC5) = &H395
        WC_cp1253(&HC6) = &H396
        WC_cp1253(&HC7) = &H397
        WC_cp1253(&HC8) = &H398
        WC_cp1253(&HC9) = &H399
        WC_cp1253(&HCA) = &H39A
        WC_cp1253(&HCB) = &H39B
        WC_cp1253(&HCC) = &H39C
        WC_cp1253(&HCD) = &H39D
        WC_cp1253(&HCE) = &H39E
        WC_cp1253(&HCF) = &H39F
        WC_cp1253(&HD0) = &H3A0
        WC_cp1253(&HD1) = &H3A1
        WC_cp1253(&HD3) = &H3A3
        WC_cp1253(&HD4) = &H3A4
        WC_cp1253(&HD5) = &H3A5
        WC_cp1253(&HD6) = &H3A6
        WC_cp1253(&HD7) = &H3A7
        WC_cp1253(&HD8) = &H3A8
        WC_cp1253(&HD9) = &H3A9
        WC_cp1253(&HDA) = &H3AA
        WC_cp1253(&HDB) = &H3AB
        WC_cp1253(&HDC) = &H3AC
        WC_cp1253(&HDD) = &H3AD
        WC_cp1253(&HDE) = &H3AE
        WC_cp1253(&HDF) = &H3AF
        WC_cp1253(&HE0) = &H3B0
        WC_cp1253(&HE1) = &H3B1
        WC_cp1253(&HE2) = &H3B2
        WC_cp1253(&HE3) = &H3B3
        WC_cp1253(&HE4) = &H3B4
        WC_cp1253(&HE5) = &H3B5
        WC_cp1253(&HE6) = &H3B6
        WC_cp1253(&HE7) = &H3B7
        WC_cp1253(&HE8) = &H3B8
        WC_cp1253(&HE9) = &H3B9
        WC_cp1253(&HEA) = &H3BA
        WC_cp1253(&HEB) = &H3BB
        WC_cp1253(&HEC) = &H3BC
        WC_cp1253(&HED) = &H3BD
        WC_cp1253(&HEE) = &H3BE
        WC_cp1253(&HEF) = &H3BF
        WC_cp1253(&HF0) = &H3C0
        WC_cp1253(&HF1) = &H3C1
        WC_cp1253(&HF2) = &H3C2
        WC_cp1253(&HF3) = &H3C3
        WC_cp1253(&HF4) = &H3C4
        WC_cp1253(&HF5) = &H3C5
        WC_cp1253(&HF6) = &H3C6
        WC_cp1253(&HF7) = &H3C7
        WC_cp1253(&HF8) = &H3C8
        WC_cp1253(&HF9) = &H3C9
        WC_cp1253(&HFA) = &H3CA
        WC_cp1253(&HFB) = &H3CB
        WC_cp1253(&HFC) = &H3CC
        WC_cp1253(&HFD) = &H3CD
        ' &HFE is the last entry, so &HFF stays 0.
        WC_cp1253(&HFE) = &H3CE
    End Sub
End Module
