' Converts cp950 bytes into a string of numeric character references such as "&#65;". Two-byte
' sequences are looked up in a shared table of 16-bit codes, which the ten fill routines must
' populate before any conversion.
Partial Module ChineseBig5

    ''' <summary>
    ''' Indexed by lead byte, then trail byte. Codes above 32767 are stored as negative Shorts.
    ''' </summary>
    Dim WC_cp950(254, 254) As Short

    Public Function cp950ToString(ByVal inBytes() As Byte) As String
        Dim lastW As Integer

        Dim w As String = ""
        Dim mPosition As Integer = 0
        Do
            Select Case inBytes(mPosition)
                Case 0 To 128
                    lastW = inBytes(mPosition)
                Case 255
                    lastW = -1800
            Case Else
                    mPosition += 1
                    If inBytes(mPosition) = 0 Then
                        lastW = 0
                    Else
                        lastW = WC_cp950(inBytes(mPosition - 1), inBytes(mPosition))
                    End If

            End Select

            ' Output stops at the first zero value, either a zero byte or a zero table entry, so
            ' the input must contain a terminating zero.
            If lastW <> 0 Then
                If lastW < 0 Then
                    ' Adding &H10000 restores the unsigned code: -1800 becomes 63736 and is
                    ' emitted as "&#63736;".
                    lastW = lastW + &H10000
                End If
                w = w & "&#" & Trim(Str(lastW)) & ";"
            End If
            mPosition += 1
        Loop While lastW <> 0

        cp950ToString = w
    End Function

    ''' <summary>
    ''' Until this runs, every table lookup yields zero, so output ends at the first two-byte
    ''' sequence.
    ''' </summary>
    Public Sub InitWC_cp950()
        InitWC_cp950_1()
        InitWC_cp950_2()
        InitWC_cp950_3()
        InitWC_cp950_4()
        InitWC_cp950_5()
        InitWC_cp950_6()
        InitWC_cp950_7()
        InitWC_cp950_8()
        InitWC_cp950_9()
        InitWC_cp950_10()
    End Sub

End Module
