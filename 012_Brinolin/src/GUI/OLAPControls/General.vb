' Shared helpers for the OLAP forms: adding a description panel to a form, doubling single quotes
' for MDX string literals, and asking whether a manually written query may be replaced by a
' generated one. AdjustSingleQuot relies on the private IsEven to test the length of each run of
' quotes.
Imports Brinolin.GUI.Controls
Imports Brinolin.General.Attributes

Namespace GUI.OLAPControls
Friend Class General

    Public Shared Sub AddDesc(ByVal frm As Form, ByVal text As String)
        Try
            Dim pnlDesc As New DescriptionPanel(text)

            frm.Controls.Add(pnlDesc)
            ' The height is set after the panel has been added to the form's controls.
            pnlDesc.Height = 48
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Makes every run of single quotes even in length by adding one quote to each odd run; for
    ''' example "it's" becomes "it''s" while "a''b" is left unchanged.
    ''' </summary>
    Public Shared Function AdjustSingleQuot(ByVal text As String) As String
        Try

            ' This function re-structure single quote in text according to MDX
            ' rule that two single quotes should be entered if you wish to include
            ' one single quotation mark in the string
            Dim iCount As Integer = 0

            Dim charTemp() As Char = text.ToCharArray

            ' Scanning backward lets an insert at i+1 leave the positions still to visit
            ' unchanged, so indexes into the original character array stay valid.
            For i As Integer = charTemp.Length - 1 To 0 Step -1

                Dim iChar As Char = CType(charTemp.GetValue(i), Char)

                If iChar = "'" Then
                    iCount += 1
                Else
                    ' Even counts are not reset, but adding an even number does not change parity,
                    ' so the test still reflects only the run just ended.
                    If Not IsEven(iCount) Then
                        text = text.Insert(i + 1, "'")
                        iCount = 0
                    End If
                End If
            Next

            ' A run reaching the start of the text has no preceding character to trigger the
            ' insert, so it is handled here; "'''" becomes "''''".
            If Not IsEven(iCount) Then
                text = text.Insert(0, "'")
            End If

            Return text

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    <Objective("To determine whether row number is even or not"), _
 History("Alex Example", "2002-06-09", "First version")> _
    Private Shared Function IsEven(ByVal Number As Integer) As Boolean
        Try

            Try
                ' Only called with non-negative quote counts, for which Mod 2 yields 0 or 1.
                If Number Mod 2 = 0 Then
                    Return True
                Else
                    Return False

                End If

            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns True without asking when the query was not written by hand; otherwise it returns
    ''' True only if the user chooses Yes to having a query generated instead.
    ''' </summary>
    Public Shared Function ConvertManualQuery(ByVal od As OLAP.Data.OLAPData) As Boolean
        Dim bRet As Boolean = True
        Try
            If od.UserMDX Then
                Dim res As DialogResult = MessageBox.Show( _
                                "This action is not allowed since you have manually created a query." & vbCrLf & vbCrLf & _
                                "Do you want to create a query automatically instead?", _
                                "Claudia 2005", _
                                MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Question)
                If res = DialogResult.Yes Then
                    bRet = True
                Else
                    bRet = False
                End If
            End If
            Return bRet
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function


End Class


End Namespace
