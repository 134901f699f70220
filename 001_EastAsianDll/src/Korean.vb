' Turns a zero-terminated CP949 byte array into a string of HTML decimal character references,
' looking up two-byte codes in a table indexed by lead and trail byte.
Partial Module Korean
    Dim WC_cp949(254, 254) As Int16

    Function cp949ToString(ByVal inBytes() As Byte) As String
        Dim wcStr As String
        Dim wc As Int32
        Dim cp As Integer
        wcStr = ""
        cp = 0
        Do
            ' Bytes up to &H80 stand for themselves. A zero byte gives wc 0 and ends the loop, so
            ' the input must end with a zero.
            If inBytes(cp) <= &H80 Then
                wc = inBytes(cp)
            ElseIf inBytes(cp) = &HFF Then
                wc = &HFFFFF8F7
            Else
                '判定対象cpをインクリメントする
                cp = cp + 1
                '半角文字カナ・・・１バイトコード
                If inBytes(cp) = 0 Then
                    wc = 0
                Else
                    '２バイトコード
                    wc = WC_cp949(inBytes(cp - 1), inBytes(cp))
                End If

            End If
            If wc <> 0 Then
                '文字列を編集する
                If wc < 0 Then
                    ' Undoes the signed 16-bit storage: &HFFFFF8F7 is -1801, and adding 65536
                    ' gives 63735.
                    wc = wc + &H10000
                End If
                ' Str puts a leading space before positive numbers, and Trim removes it.
                wcStr = wcStr & "&#" & Trim(Str(wc)) & ";"
            End If
            cp = cp + 1
        Loop While wc <> 0

        Return wcStr
    End Function

    Sub InitWC_cp949()
        InitWC_cp949_1()
        InitWC_cp949_2()
        InitWC_cp949_3()
        InitWC_cp949_4()
        InitWC_cp949_5()
        InitWC_cp949_6()
        InitWC_cp949_7()
        InitWC_cp949_8()
        InitWC_cp949_9()
    End Sub

End Module
