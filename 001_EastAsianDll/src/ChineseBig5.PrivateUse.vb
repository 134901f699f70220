' Fills part of the WC_cp950 lookup table, indexed by lead byte then trail byte, with 16-bit
' values that run as one unbroken count across the listed two-byte code ranges. Each loop covers
' one trail-byte run of one lead byte and starts where the previous loop stopped, so the loops
' must keep this order and these starting values if any range changes.
Partial Module ChineseBig5
    Public Sub InitWC_cp950_8()
        'Private-Use Area(0xFE4F-0xFE7E)
        Dim i As Integer
        ' The 0xFE lead byte is numbered first, starting at trail 0x4F rather than 0x40; its 48
        ' codes take -7549 through -7502.
        For i = &HFE4F To &HFE7E
            ' The array holds Short, so a value above 32767 is kept as its negative bit pattern:
            ' -7549 read as unsigned 16-bit is 65536 - 7549 = 57987, 0xE283. CByte(i And &HFF)
            ' keeps only the trail byte as the column, and the row is the lead byte in decimal,
            ' 254 = 0xFE.
            WC_cp950(254, CByte(i And &HFF)) = CShort(-7549 + (i - &HFE4F))
        Next
        'Private-Use Area(0xFEA1-0xFEFE)
        For i = &HFEA1 To &HFEFE
            ' Starts at -7501, one past the previous loop's last value, so trail 0xA1 follows
            ' trail 0x7E with no gap; trail bytes 0x7F-0xA0 are not written.
            WC_cp950(254, CByte(i And &HFF)) = CShort(-7501 + (i - &HFEA1))
        Next
        'Private-Use Area(0x8E40-0x8E7E)
        For i = &H8E40 To &H8E7E
            ' Continues after the 94 codes of the 0xFE high run (-7501 + 94 = -7407); for example
            ' 0x8E41 maps to -7406.
            WC_cp950(142, CByte(i And &HFF)) = CShort(-7407 + (i - &H8E40))
        Next
        'Private-Use Area(0x8EA1-0x8EFE)
        For i = &H8EA1 To &H8EFE
            ' From here each lead byte takes 63 low-run plus 94 high-run codes, so its start
            ' advances by 157, e.g. -7407 to -7250 for 0x8F.
            WC_cp950(142, CByte(i And &HFF)) = CShort(-7344 + (i - &H8EA1))
        Next
        'Private-Use Area(0x8F40-0x8F7E)
        For i = &H8F40 To &H8F7E
            WC_cp950(143, CByte(i And &HFF)) = CShort(-7250 + (i - &H8F40))
        Next
        'Private-Use Area(0x8FA1-0x8FFE)
        For i = &H8FA1 To &H8FFE
            WC_cp950(143, CByte(i And &HFF)) = CShort(-7187 + (i - &H8FA1))
        Next
        'Private-Use Area(0x9040-0x907E)
        For i = &H9040 To &H907E
            WC_cp950(144, CByte(i And &HFF)) = CShort(-7093 + (i - &H9040))
        Next
        'Private-Use Area(0x90A1-0x90FE)
        For i = &H90A1 To &H90FE
            WC_cp950(144, CByte(i And &HFF)) = CShort(-7030 + (i - &H90A1))
        Next
        'Private-Use Area(0x9140-0x917E)
        For i = &H9140 To &H917E
            WC_cp950(145, CByte(i And &HFF)) = CShort(-6936 + (i - &H9140))
        Next
        'Private-Use Area(0x91A1-0x91FE)
        For i = &H91A1 To &H91FE
            WC_cp950(145, CByte(i And &HFF)) = CShort(-6873 + (i - &H91A1))
        Next
        'Private-Use Area(0x9240-0x927E)
        For i = &H9240 To &H927E
            WC_cp950(146, CByte(i And &HFF)) = CShort(-6779 + (i - &H9240))
        Next
        'Private-Use Area(0x92A1-0x92FE)
        For i = &H92A1 To &H92FE
            WC_cp950(146, CByte(i And &HFF)) = CShort(-6716 + (i - &H92A1))
        Next
        'Private-Use Area(0x9340-0x937E)
        For i = &H9340 To &H937E
            WC_cp950(147, CByte(i And &HFF)) = CShort(-6622 + (i - &H9340))
        Next
        'Private-Use Area(0x93A1-0x93FE)
        For i = &H93A1 To &H93FE
            WC_cp950(147, CByte(i And &HFF)) = CShort(-6559 + (i - &H93A1))
        Next
        'Private-Use Area(0x9440-0x947E)
        For i = &H9440 To &H947E
            WC_cp950(148, CByte(i And &HFF)) = CShort(-6465 + (i - &H9440))
        Next
        'Private-Use Area(0x94A1-0x94FE)
        For i = &H94A1 To &H94FE
            WC_cp950(148, CByte(i And &HFF)) = CShort(-6402 + (i - &H94A1))
        Next
        'Private-Use Area(0x9540-0x957E)
        For i = &H9540 To &H957E
            WC_cp950(149, CByte(i And &HFF)) = CShort(-6308 + (i - &H9540))
        Next
        'Private-Use Area(0x95A1-0x95FE)
        For i = &H95A1 To &H95FE
            WC_cp950(149, CByte(i And &HFF)) = CShort(-6245 + (i - &H95A1))
        Next
        'Private-Use Area(0x9640-0x967E)
        For i = &H9640 To &H967E
            WC_cp950(150, CByte(i And &HFF)) = CShort(-6151 + (i - &H9640))
        Next
        'Private-Use Area(0x96A1-0x96FE)
        For i = &H96A1 To &H96FE
            WC_cp950(150, CByte(i And &HFF)) = CShort(-6088 + (i - &H96A1))
        Next
        'Private-Use Area(0x9740-0x977E)
        For i = &H9740 To &H977E
            WC_cp950(151, CByte(i And &HFF)) = CShort(-5994 + (i - &H9740))
        Next
        'Private-Use Area(0x97A1-0x97FE)
        For i = &H97A1 To &H97FE
            WC_cp950(151, CByte(i And &HFF)) = CShort(-5931 + (i - &H97A1))
        Next
        'Private-Use Area(0x9840-0x987E)
        For i = &H9840 To &H987E
            WC_cp950(152, CByte(i And &HFF)) = CShort(-5837 + (i - &H9840))
        Next
        'Private-Use Area(0x98A1-0x98FE)
        For i = &H98A1 To &H98FE
            WC_cp950(152, CByte(i And &HFF)) = CShort(-5774 + (i - &H98A1))
        Next
        'Private-Use Area(0x9940-0x997E)
        For i = &H9940 To &H997E
            WC_cp950(153, CByte(i And &HFF)) = CShort(-5680 + (i - &H9940))
        Next
        'Private-Use Area(0x99A1-0x99E4)
        For i = &H99A1 To &H99E4
            ' This last run stops at trail 0xE4, giving 68 codes that end at -5617 + 67 = -5550.
            WC_cp950(153, CByte(i And &HFF)) = CShort(-5617 + (i - &H99A1))
        Next

    End Sub
End Module
