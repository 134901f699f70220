Module CodePageTables

    ''' <summary>
    ''' Fills table(lead, trail) for the lead bytes firstLead to lastLead with the Unicode value the
    ''' Windows code page gives each pair, as a Short (values above &amp;H7FFF stored negative).
    ''' A pair is written only when it decodes to one character that is not the page's mark for an
    ''' unmapped pair; other entries keep what they held.
    ''' </summary>
    Sub FillWC(ByVal table(,) As Short, ByVal codePage As Integer, ByVal firstLead As Integer, ByVal lastLead As Integer)
        Dim enc As System.Text.Encoding = System.Text.CodePagesEncodingProvider.Instance.GetEncoding(codePage)
        ' An unmapped pair decodes to "?", or to U+30FB for 932, whose own code 81 45 still counts.
        Dim unknown As String = enc.GetString(New Byte() {&H81, &H7F})
        Dim lead, trail, code As Integer
        Dim pair() As Byte
        Dim s As String
        For lead = firstLead To lastLead
            ' Trail bytes of all four double-byte pages lie in &H40 to &HFE.
            For trail = &H40 To &HFE
                pair = New Byte() {CByte(lead), CByte(trail)}
                s = enc.GetString(pair)
                If s.Length = 1 AndAlso (s <> unknown OrElse enc.GetBytes(s).SequenceEqual(pair)) Then
                    code = AscW(s)
                    table(lead, trail) = CShort(If(code > &H7FFF, code - 65536, code))
                End If
            Next
        Next
    End Sub

End Module

Partial Module Chinese
    Sub InitWC_cp936_1()
        FillWC(WC_cp936, 936, &H81, &H8B)
    End Sub
    Sub InitWC_cp936_2()
        FillWC(WC_cp936, 936, &H8C, &H96)
    End Sub
    Sub InitWC_cp936_3()
        FillWC(WC_cp936, 936, &H97, &HA1)
    End Sub
    Sub InitWC_cp936_4()
        FillWC(WC_cp936, 936, &HA2, &HAC)
    End Sub
    Sub InitWC_cp936_5()
        FillWC(WC_cp936, 936, &HAD, &HB7)
    End Sub
    Sub InitWC_cp936_6()
        FillWC(WC_cp936, 936, &HB8, &HC2)
    End Sub
    Sub InitWC_cp936_7()
        FillWC(WC_cp936, 936, &HC3, &HCC)
    End Sub
    Sub InitWC_cp936_8()
        FillWC(WC_cp936, 936, &HCD, &HD6)
    End Sub
    Sub InitWC_cp936_9()
        FillWC(WC_cp936, 936, &HD7, &HE0)
    End Sub
    Sub InitWC_cp936_10()
        FillWC(WC_cp936, 936, &HE1, &HEA)
    End Sub
    Sub InitWC_cp936_11()
        FillWC(WC_cp936, 936, &HEB, &HF4)
    End Sub
    Sub InitWC_cp936_12()
        FillWC(WC_cp936, 936, &HF5, &HFE)
    End Sub
End Module

Partial Module Japanese
    Sub InitWC_cp932_2()
        FillWC(WC_cp932, 932, &H81, &H8F)
    End Sub
    Sub InitWC_cp932_3()
        FillWC(WC_cp932, 932, &H90, &H9F)
    End Sub
    Sub InitWC_cp932_4()
        FillWC(WC_cp932, 932, &HE0, &HEE)
    End Sub
    Sub InitWC_cp932_5()
        FillWC(WC_cp932, 932, &HEF, &HFC)
    End Sub
End Module

Partial Module Korean
    Sub InitWC_cp949_1()
        FillWC(WC_cp949, 949, &H81, &H8E)
    End Sub
    Sub InitWC_cp949_2()
        FillWC(WC_cp949, 949, &H8F, &H9C)
    End Sub
    Sub InitWC_cp949_3()
        FillWC(WC_cp949, 949, &H9D, &HAA)
    End Sub
    Sub InitWC_cp949_4()
        FillWC(WC_cp949, 949, &HAB, &HB8)
    End Sub
    Sub InitWC_cp949_5()
        FillWC(WC_cp949, 949, &HB9, &HC6)
    End Sub
    Sub InitWC_cp949_6()
        FillWC(WC_cp949, 949, &HC7, &HD4)
    End Sub
    Sub InitWC_cp949_7()
        FillWC(WC_cp949, 949, &HD5, &HE2)
    End Sub
    Sub InitWC_cp949_8()
        FillWC(WC_cp949, 949, &HE3, &HF0)
    End Sub
    Sub InitWC_cp949_9()
        FillWC(WC_cp949, 949, &HF1, &HFE)
    End Sub
End Module

Partial Module ChineseBig5
    Sub InitWC_cp950_1()
        FillWC(WC_cp950, 950, &H81, &H90)
    End Sub
    Sub InitWC_cp950_2()
        FillWC(WC_cp950, 950, &H91, &HA0)
    End Sub
    Sub InitWC_cp950_3()
        FillWC(WC_cp950, 950, &HA1, &HB0)
    End Sub
    Sub InitWC_cp950_5()
        FillWC(WC_cp950, 950, &HB1, &HC0)
    End Sub
    Sub InitWC_cp950_6()
        FillWC(WC_cp950, 950, &HC1, &HD0)
    End Sub
    Sub InitWC_cp950_7()
        FillWC(WC_cp950, 950, &HD1, &HE0)
    End Sub
    Sub InitWC_cp950_9()
        FillWC(WC_cp950, 950, &HE1, &HEF)
    End Sub
    Sub InitWC_cp950_10()
        FillWC(WC_cp950, 950, &HF0, &HFE)
    End Sub
End Module
