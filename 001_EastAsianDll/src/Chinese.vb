' Turns a zero-terminated byte array of code page 936 text into HTML numeric character references,
' looking up each lead and trail byte pair in the WC_cp936 table, with InitWC_cp936 calling the
' table's setup routines in turn beforehand.
Option Strict Off
Option Explicit On

Partial Module Chinese
	Dim WC_cp936(254, 254) As Short
	
	Function cp936ToString(ByVal inBytes() As Byte) As String
		
		On Error Resume Next
		
		Dim iStart, iByteVal As Integer
		cp936ToString = ""
		
		iStart = 0
		Do 
			
			Select Case inBytes(iStart)
				Case 128 To 255 'GBK 2 characters
					
					Select Case inBytes(iStart)
						Case 128 
							iByteVal = 8364 '0x20AC EUR sign
							
						Case 255 'position 255
							iByteVal = -1803 '0xF8F5
							
						Case Else
							iStart = iStart + 1
							
							' A zero trail byte yields 0, which ends the loop just as a zero
							' terminator would.
							If inBytes(iStart) = 0 Then
								iByteVal = 0
							Else
								iByteVal = WC_cp936(inBytes(iStart - 1), inBytes(iStart))
							End If
					End Select
					
				Case Else
					iByteVal = inBytes(iStart)
			End Select
			
			If iByteVal <> 0 Then
				' Table entries are signed Short, so -1803 becomes 63733.
				If iByteVal < 0 Then iByteVal = iByteVal + 65536
				' Byte 65 appends "&#65;".
				cp936ToString = cp936ToString & "&#" & Trim(Str(iByteVal)) & ";"
			End If
			
			iStart = iStart + 1
			
		Loop While iByteVal <> 0
		
	End Function
	
	Sub InitWC_cp936()
		InitWC_cp936_1()
		InitWC_cp936_2()
		InitWC_cp936_3()
		InitWC_cp936_4()
		InitWC_cp936_5()
		InitWC_cp936_6()
		InitWC_cp936_7()
		InitWC_cp936_8()
		InitWC_cp936_9()
		InitWC_cp936_10()
		InitWC_cp936_11()
		InitWC_cp936_12()
	End Sub
	
End Module
