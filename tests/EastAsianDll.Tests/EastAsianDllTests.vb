''' <summary>
''' Input text uses four characters per byte; only the last two of each group are read.
''' </summary>
Public Class EastAsianDllTests

    ''' <summary>
    ''' Every test shares one converter. The expected strings are decimal HTML character references,
    ''' one for each character that is decoded, so the number of references shows how many
    ''' characters the bytes formed.
    ''' </summary>
    Private ReadOnly dll As New EastAsianDll.EastAsianDll()

    <Fact>
    Public Sub E1_Gbk936()
        ' The groups 00B0 and 00A1 give the bytes B0 and A1. These pair into one double-byte
        ' character, so two groups produce a single reference.
        Assert.Equal("&#21834;", dll.ToString936("00B000A1"))
    End Sub

    <Fact>
    Public Sub E2_ShiftJis932()
        Assert.Equal("&#12354;", dll.ToString932("008200A0"))
    End Sub

    <Fact>
    Public Sub E3_Korean949()
        Assert.Equal("&#44032;", dll.ToString949("00B000A1"))
    End Sub

    <Fact>
    Public Sub E4_Big5_950()
        ' The trail byte 40 is below 80, yet it still pairs with the lead byte A4. The result is
        ' one reference, not a separate one for 40.
        Assert.Equal("&#19968;", dll.ToString950("00A40040"))
    End Sub

    <Fact>
    Public Sub E5_SingleBytePages()
        ' Bytes below 80 pass through as their own value, so 41 gives &#65;. The high byte C0 maps
        ' to a character of the page.
        Assert.Equal("&#1040;&#65;", dll.ToString1251("00C00041"))
        Assert.Equal("&#321;", dll.ToString1250("00A3"))
        Assert.Equal("&#913;", dll.ToString1253("00C1"))
        Assert.Equal("&#286;", dll.ToString1254("00D0"))
        Assert.Equal("&#1488;", dll.ToString1255("00E0"))
        Assert.Equal("&#1575;", dll.ToString1256("00C7"))
        Assert.Equal("&#260;", dll.ToString1257("00C0"))
        Assert.Equal("&#258;", dll.ToString1258("00C3"))
        Assert.Equal("&#3585;", dll.ToString874("00A1"))
    End Sub

    <Fact>
    Public Sub SingleBytePagesReadEveryHighByte()
        ' cp1250, not ISO-8859-2, from &H80 up; bytes the page leaves without a letter keep their value.
        Assert.Equal("&#260;&#169;&#352;&#8364;&#129;", dll.ToString1250("00A500A9008A00800081"))
        ' Byte 81 has no letter in cp1254 and keeps its value, 129. F0 maps to 287, above the byte
        ' range.
        Assert.Equal("&#129;&#287;", dll.ToString1254("008100F0"))
        ' Byte FF yields nothing in this page, so only the reference for C1 is left.
        Assert.Equal("&#913;", dll.ToString1253("00C100FF"))
    End Sub

    <Fact>
    Public Sub InputOver32767BytesIsConvertedWhole()
        ' This is 32768 bytes of value 01 plus one 41, so 32769 bytes, one more than 32768 and
        ' past the 32767 of a signed 16-bit count. The end of the result must still hold both the
        ' last 01 and the 41.
        Dim text As String = String.Concat(Enumerable.Repeat("0001", 32768)) & "0041"
        Assert.EndsWith("&#1;&#65;", dll.ToString1258(text))
    End Sub

    <Fact>
    Public Sub ByteFFMapsToPrivateUse()
        ' A lone FF gives a different code point in each of these pages. All of them (63733,
        ' 63735, 63736) lie in the private-use block E000 to F8FF, which is 57344 to 63743.
        Assert.Equal("&#63733;", dll.ToString936("00FF"))
        Assert.Equal("&#63735;", dll.ToString949("00FF"))
        Assert.Equal("&#63736;", dll.ToString950("00FF"))
    End Sub

    <Fact>
    Public Sub LeadByteBeforeTerminatorGivesNothing()
        ' The last byte is a lead byte with no trail after it. It is dropped, and only the 41
        ' before it comes out.
        Assert.Equal("&#65;", dll.ToString936("004100B0"))
        Assert.Equal("&#65;", dll.ToString932("00410088"))
        Assert.Equal("&#65;", dll.ToString949("004100B0"))
        Assert.Equal("&#65;", dll.ToString950("004100A4"))
    End Sub

    <Fact>
    Public Sub ShiftJisSwapsDelSubFsAndReadsHalfWidthKana()
        ' The three control bytes rotate: 7F gives 26 (hex 1A), 1A gives 28 (hex 1C) and 1C gives
        ' 127 (hex 7F).
        Assert.Equal("&#26;&#28;&#127;", dll.ToString932("007F001A001C"))
        ' Single bytes A1 and DF give 65377 and 65439 (FF61 and FF9F), the first and last
        ' half-width kana.
        Assert.Equal("&#65377;&#65439;", dll.ToString932("00A100DF"))
    End Sub

    <Fact>
    Public Sub KoreanAsciiIsOneByte()
        ' Byte 61 is taken alone, so B0 A1 still pair up afterwards, exactly as in E3.
        Assert.Equal("&#97;&#44032;", dll.ToString949("006100B000A1"))
    End Sub

    <Fact>
    Public Sub Big5UserDefinedRowsArePrivateUse()
        ' Lead bytes FE and 8E each take the next byte as trail, 4F and 40. Each pair gives one
        ' private-use reference: 57987 and 58129, inside E000 to F8FF.
        Assert.Equal("&#57987;&#58129;", dll.ToString950("00FE004F008E0040"))
    End Sub

End Class
