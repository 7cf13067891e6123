Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Screen captions per language: LANG\(User_Lang)\(file) beside the program, UTF-16, one line a
''' control: key, tab, caption, and optionally tab, font name, tab, size, tab, bold.
''' </summary>
Module GET_DSPSTR

	''' <summary>
	''' Returns 0 with the caption (and the font, where the line names one) of KeyName. A missing
	''' file or key returns 1 with an empty caption and no font name.
	''' </summary>
	Public Function GETDSPSTR(ByVal KeyName As String, ByRef DspStr As String, ByRef FontName As String, _
	                          ByRef FontSize As Short, ByRef FontBold As Short, ByVal FileName As String) As Short
		Dim Items() As String

		DspStr = ""
		FontName = ""
		Try
			Using Reader As New System.IO.StreamReader(VB6.GetPath() & "\LANG\" & SBFrmChgReason.User_Lang & "\" & FileName, System.Text.Encoding.Unicode)
				Do Until Reader.EndOfStream
					Items = Split(Reader.ReadLine(), vbTab)
					If Items(0) = KeyName Then
						DspStr = Items(1)
						If UBound(Items) >= 4 Then
							FontName = Items(2)
							FontSize = CShort(Items(3))
							FontBold = CShort(Items(4))
						End If
						Return 0
					End If
				Loop
			End Using
		Catch ex As System.IO.IOException
		End Try
		Return 1
	End Function

End Module
