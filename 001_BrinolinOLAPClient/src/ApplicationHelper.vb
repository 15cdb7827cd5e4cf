' Provides build-wide flags that conditional compilation fixes, and a prompt that decides whether
' a manually written query may be replaced by an automatic one.
Imports Brinolin.OLAP.Data
Imports Brinolin.OLAP.Client.Constant
Imports Brinolin.OLAP.Constants
Public Class ApplicationHelper

    ''' <summary>
    ''' True only when the TRIAL symbol is defined at compile time; nothing is checked at run time.
    ''' </summary>
    Public Shared ReadOnly Property IsTrialVersion() As Boolean
        Get
#If (TRIAL) Then
            Return True

#Else
            Return False
#End If
        End Get
    End Property

    Public Shared ReadOnly Property IsServerApplication() As Boolean
        Get
#If (CLAUDIASERVER) Then
            Return True

#Else
            Return False
#End If
        End Get
    End Property

    ''' <summary>
    ''' Returns True without asking when od.UserMDX is False; otherwise it asks the user and returns
    ''' False only on No, with FORMTEXT as the caption.
    ''' </summary>
    Public Shared Function ConvertManualQuery(ByVal od As OLAPData) As Boolean
        Dim convertToAutomatic As Boolean = True
        Try
            If od.UserMDX Then
                Dim result As DialogResult = MessageBox.Show("This action is not allowed since you have manually created a query." + ControlChars.NewLine + ControlChars.NewLine + _
                "Do you want to create a query automatically instead?", FORMTEXT, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    convertToAutomatic = True
                Else
                    convertToAutomatic = False
                End If
            End If
            Return convertToAutomatic
        Catch ex As Exception
            Throw New ApplicationException(ex.Message, ex)
        End Try
    End Function
End Class
