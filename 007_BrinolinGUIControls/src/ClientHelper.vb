' Static helpers for the forms: showing an exception in a modal dialog, turning user-typed text
' into a Double, and setting a cursor across a whole control tree. ParseDouble and IsNumberValid
' follow the same two-step rule, reading the text first with the application's current culture
' and, only if that fails, again with en-US. GetNumberFormatInfo builds a format whose decimal
' separator is a period whatever the regional settings are.
Imports Brinolin.BO.BusinessObject
Imports Brinolin.BO.Contract
Imports Brinolin.GUI.Helper.FileHelper
Imports Brinolin.GUI.Helper
Imports Brinolin.OLAP.DAO
Imports Brinolin.OLAP.Constants
Imports System.Runtime.InteropServices
Imports Brinolin.Reporting.CrossTab.Engine
Imports System.Windows.Forms

Public Class ClientHelper

    Public Shared Sub HandleException(ByVal ex As Exception)
        ' Any error while building or showing the dialog is discarded, so reporting one exception
        ' never raises a second one to the caller.
        Try
            Dim exceptionForm As New frmException(ex)
            exceptionForm.ShowDialog()
        Catch ex2 As Exception
        End Try
    End Sub

    Public Shared Function GetNumberFormatInfo() As System.Globalization.NumberFormatInfo
        Try
            ' A new NumberFormatInfo starts from culture-independent values, and only the decimal
            ' separator is set explicitly.
            Dim numberFormatInfo As New System.Globalization.NumberFormatInfo
            numberFormatInfo.NumberDecimalSeparator = "."
            Return numberFormatInfo
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Public Shared Function ParseDouble(ByVal text As String, ByVal ns As System.Globalization.NumberStyles) As Double
        Try
            Dim bParse As Boolean
            Dim doubleValue As Double
            Dim numberFormatInfo As System.Globalization.NumberFormatInfo
            numberFormatInfo = System.Windows.Forms.Application.CurrentCulture.NumberFormat
            ' Example: with ns = Float in a culture that uses a comma separator, "3.25" fails here
            ' and the en-US retry then reads it as 3.25.
            bParse = Double.TryParse(text, ns, numberFormatInfo, doubleValue)
            'Not the decimal separator specified in the regional settings, try with en-US decimal separator
            Dim cultureInfo As New System.Globalization.CultureInfo("en-US")
            If Not bParse Then
                bParse = Double.TryParse(text, ns, cultureInfo.NumberFormat, doubleValue)
            End If
            If bParse Then
                Return doubleValue
            Else
                ' Nothing in a Double function becomes 0.0, so text that neither culture accepts
                ' gives the same result as "0"; IsNumberValid tells the two cases apart.
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Shared Function IsNumberValid(ByVal ns As System.Globalization.NumberStyles, ByRef tryValue As String, ByRef value As Double) As Boolean
        Try
            Dim bParse As Boolean
            Dim numberFormatInfo As System.Globalization.NumberFormatInfo
            numberFormatInfo = System.Windows.Forms.Application.CurrentCulture.NumberFormat
            ' value receives the parsed number on success; tryValue is passed ByRef but is not
            ' changed here.
            bParse = Double.TryParse(tryValue, ns, numberFormatInfo, value)
            'Not the decimal separator specified in the regional settings, try with en-US decimal separator
            Dim cultureInfo As New System.Globalization.CultureInfo("en-US")
            If Not bParse Then
                bParse = Double.TryParse(tryValue, ns, cultureInfo.NumberFormat, value)
            End If
            Return bParse
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Gives every control of the collection, and all controls inside them, the cursor.
    ''' </summary>
    Public Shared Sub SetMousePointer(ByVal controls As Control.ControlCollection, ByVal cursor As Cursor)
        For Each c As Control In controls
            c.Cursor = cursor
            SetMousePointer(c.Controls, cursor)
        Next
    End Sub

End Class
