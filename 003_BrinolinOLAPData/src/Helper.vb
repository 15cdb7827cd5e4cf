' Provides shared helpers: a number format whose decimal separator is fixed to a period, and a
' routine that doubles lone single quotes in a string. IsEven tests the parity of each run of
' quotes.
Imports ADODB
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Globalization
Imports System.IO.IsolatedStorage
Imports System.Data
Imports System.Xml.XPath
Imports System.Xml.Schema
Imports Brinolin.XML.Helper
Imports Brinolin.OLAP.Constants.Constant
Imports Brinolin.GUI.Helper

Public Class Helper


	Shared Function GetNumberFormatInfo() As NumberFormatInfo
		Try
			Dim nfInfo As New NumberFormatInfo
			' Set explicitly so that parsing and formatting use '.' whatever the current culture.
			nfInfo.NumberDecimalSeparator = "."
			Return nfInfo
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try

	End Function

	Public Shared Function AdjustSingleQuot(ByVal text As String) As String

		Try
			Dim occurences As Integer = 0
			Dim charArray As Char() = text.ToCharArray()
			' Scans right to left, counting a run of quotes. When a run of odd length ends, one
			' quote is inserted at its left end, so "it's" becomes "it''s" and "'''" becomes four
			' quotes. Inserting from the right leaves the earlier indices of text valid. Only
			' parity matters, so the count carrying over after an even run is harmless.
			For i As Integer = charArray.Length - 1 To 0 Step -1
				Dim value As Char = CType(charArray.GetValue(i), Char)

				If StrComp(value, "'") = 0 Then

					occurences += 1

				ElseIf Not IsEven(occurences) Then

					text = text.Insert(i + 1, "'")
					occurences = 0

				End If
			Next
			' Handles a run at the very start of the string, so "'a" becomes "''a".
			If Not IsEven(occurences) Then
				text = text.Insert(0, "'")
			End If
			Return text

		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		End Try
	End Function

	Private Shared Function IsEven(ByVal Number As Integer) As Boolean

		Try
			If Number Mod 2 = 0 Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message, ex)
		Finally

		End Try
	End Function

End Class
