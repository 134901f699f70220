' Turns zero-terminated CP932 bytes into decimal HTML character references such as "&#65377;".
' Single bytes map directly or by arithmetic, while two-byte codes are read from WC_cp932, which
' InitWC_cp932 must fill first. Any zero result ends the conversion.
Partial Module Japanese

    Private WC_cp932(254, 254) As Short

    ' ASCII SUB (&H1A), read through Asc() below.
    Private Const vbSub As String = ChrW(&H1A)

    Public Function cp932ToString(ByVal inBytes As Byte()) As String

        Dim strW As String = ""
        ' The bytes must end with 0, since only 0 stops the loop.
        Dim i As Integer = 0 'inBytes配列のインデックス
        Dim usc4 As Integer 'Unicodeスカラ値で使用する

        Do
            'ASCII
            If inBytes(i) <= &H7F Then

                'DEL, SUB, FS
                Select Case inBytes(i)

                    ' DEL, SUB and FS rotate: &H7F yields &H1A, &H1A yields &H1C, and &H1C yields
                    ' &H7F.
                    Case &H7F
                        usc4 = Asc(vbSub)
                    Case Asc(vbSub)
                        usc4 = &H1C
                    Case &H1C
                        usc4 = &H7F
                    Case Else
                        usc4 = inBytes(i)

                End Select

            ElseIf inBytes(i) >= &HA1 And inBytes(i) <= &HDF Then

                '半角カナ
                usc4 = inBytes(i) - 320

            ElseIf inBytes(i) >= &H81 And inBytes(i) <= &H9F Or _
                   inBytes(i) >= &HE0 And inBytes(i) <= &HFC Then

                i += 1 'i=2文字目のインデックス
                ' A 0 trail byte ends the loop with no output instead of indexing the table.
                If inBytes(i) = 0 Then
                    usc4 = 0
                Else
                    ' A table entry of 0 also stops the conversion, so every later byte is
                    ' dropped.
                    usc4 = WC_cp932(inBytes(i - 1), inBytes(i))
                End If

            Else
                'ここには来ないはず
                usc4 = inBytes(i)

            End If


            'Unicodeスカラ値があった場合
            If usc4 <> 0 Then

                'UCS2とUCS4のサロゲート(0xD800-0xDFFF)の処理
                If usc4 < 0 Then
                    ' Shorts hold code points above 32767 as negatives, so half-width kana &HA1
                    ' gives 161-320 = -159, and -159 + 65536 = 65377 (&HFF61).
                    usc4 = (usc4 + 65536)
                End If


                '16進数=>10進数
                strW = strW & "&#" & Trim(Str(usc4)) & ";"
            End If
            i += 1
        Loop While usc4 <> 0

        ' The terminating zero adds no reference, so the result ends with the last real character.
        Return strW

    End Function

    Public Sub InitWC_cp932()

        InitWC_cp932_1()
        InitWC_cp932_2()
        InitWC_cp932_3()
        InitWC_cp932_4()
        InitWC_cp932_5()

    End Sub

End Module
