#Region "Main Class"

'''<summary>
'''Принимает на входе строку, выводит конвертированную строку
'''</summary>
Public Class EastAsianDll

	''' <summary>
	''' Every ToString method runs its code page's Init routine first and only then converts, and
	''' the input is first turned into raw bytes by stringToBytes. For example, ToString1251 calls
	''' InitWC_cp1251 and then passes the bytes to cp1251ToString.
	''' </summary>
	Public Function ToString936(ByVal InputText As String) As String
		Call InitWC_cp936()
		ToString936 = cp936ToString(stringToBytes(InputText))
	End Function

	Public Function ToString932(ByVal InputText As String) As String
		Call InitWC_cp932()
		ToString932 = cp932ToString(stringToBytes(InputText))
	End Function

	Public Function ToString949(ByVal InputText As String) As String
		Call InitWC_cp949()
		ToString949 = cp949ToString(stringToBytes(InputText))
	End Function

	Public Function ToString950(ByVal InputText As String) As String
		Call InitWC_cp950()
		ToString950 = cp950ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1256(ByVal InputText As String) As String
		Call InitWC_cp1256()
		ToString1256 = cp1256ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1255(ByVal InputText As String) As String
		Call InitWC_cp1255()
		ToString1255 = cp1255ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1250(ByVal InputText As String) As String
		Call InitWC_cp1250()
		ToString1250 = cp1250ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1251(ByVal InputText As String) As String
		Call InitWC_cp1251()
		ToString1251 = cp1251ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1253(ByVal InputText As String) As String
		Call InitWC_cp1253()
		ToString1253 = cp1253ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1254(ByVal InputText As String) As String
		Call InitWC_cp1254()
		ToString1254 = cp1254ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1257(ByVal InputText As String) As String
		Call InitWC_cp1257()
		ToString1257 = cp1257ToString(stringToBytes(InputText))
	End Function

	Public Function ToString1258(ByVal InputText As String) As String
		Call InitWC_cp1258()
		ToString1258 = cp1258ToString(stringToBytes(InputText))
	End Function

	Public Function ToString874(ByVal InputText As String) As String
		Call InitWC_cp874()
		ToString874 = cp874ToString(stringToBytes(InputText))
	End Function

End Class
#End Region

#Region "General Functions"
Module GeneralFuncs
	Public Const ANSI_CHARSET As Short = &H0  '// 0
	Public Const SHIFTJIS_CHARSET As Short = &H80  '// 128
	Public Const HANGUL_CHARSET As Short = &H81  '// 129
	Public Const GB2312_CHARSET As Short = &H86  '// 134
	Public Const CHINESEBIG5_CHARSET As Short = &H88  '// 136
	Public Const GREEK_CHARSET As Short = &HA1  '// 161
	Public Const TURKISH_CHARSET As Short = &HA2  '// 162
	Public Const HEBREW_CHARSET As Short = &HB1  '// 177
	Public Const ARABIC_CHARSET As Short = &HB2  '// 178
	Public Const BALTIC_CHARSET As Short = &HBA  '// 186
	Public Const RUSSIAN_CHARSET As Short = &HCC  '// 204
	Public Const THAI_CHARSET As Short = &HDE  '// 222
	Public Const EE_CHARSET As Short = &HEE  '// 238

	''' <summary>
	''' Maps a Windows charset ID to its code page. For example, SHIFTJIS_CHARSET (128) gives 932.
	''' ANSI_CHARSET and any ID not listed both fall back to 1252.
	''' </summary>
	Function charsetToCodePage(ByVal charSet As Short) As Short
		Select Case charSet
			Case ANSI_CHARSET
				charsetToCodePage = 1252
			Case SHIFTJIS_CHARSET
				charsetToCodePage = 932
			Case HANGUL_CHARSET
				charsetToCodePage = 949
			Case GB2312_CHARSET
				charsetToCodePage = 936
			Case CHINESEBIG5_CHARSET
				charsetToCodePage = 950
			Case GREEK_CHARSET
				charsetToCodePage = 1253
			Case TURKISH_CHARSET
				charsetToCodePage = 1254
			Case HEBREW_CHARSET
				charsetToCodePage = 1255
			Case ARABIC_CHARSET
				charsetToCodePage = 1256
			Case BALTIC_CHARSET
				charsetToCodePage = 1257
			Case RUSSIAN_CHARSET
				charsetToCodePage = 1251
			Case THAI_CHARSET
				charsetToCodePage = 874
			Case EE_CHARSET
				charsetToCodePage = 1250
			Case Else
				charsetToCodePage = 1252
		End Select
	End Function

	''' <summary>
	''' Reads the input as groups of four characters, where the 3rd and 4th characters of each group
	''' are two hex digits. For example, an 8-character input with "41" and "42" in those places
	''' gives bytes &amp;H41 and &amp;H42, followed by zero padding.
	''' </summary>
	Function stringToBytes(ByVal inpStr As String) As Byte()
		Dim inpLen As Integer, bytePos As Integer, stepWide As Integer
		Dim strBuff As String

		inpLen = Len(inpStr)
		' The array's upper bound is inpLen/4+1, rounded by CInt, so there is always at least one
		' element beyond the decoded bytes. For an 8-character input the bound is 3, which gives 4
		' elements. For an empty input it is 1, which gives two zero bytes.
		Dim arrayBytesOutput(CInt(inpLen / 4 + 1)) As Byte
		bytePos = 0
		' Starting at 3 and stepping by 4 visits the hex pair of each group. A trailing group
		' shorter than 3 characters is skipped.
		For stepWide = 3 To inpLen Step 4
			strBuff = "&H" + Mid(inpStr, stepWide, 2)
			' Two hex digits can be at most &HFF, so CByte never gets a value above 255.
			arrayBytesOutput(bytePos) = CByte(Val(strBuff))
			bytePos = bytePos + 1
		Next stepWide
		arrayBytesOutput(bytePos) = &H0	'THIS LINE MUST BE HERE ELSE IT JIVES UP SOME CHINESE CHARACTERS
		Return arrayBytesOutput
	End Function

End Module
#End Region
