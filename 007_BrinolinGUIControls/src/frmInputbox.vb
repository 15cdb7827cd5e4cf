' Asks the user for a line of text in a dialog whose title, description and message come from the
' caller, with an optional starting value. Input is set only when OK is pressed with non-empty
' text, and the dialog then closes, so callers read Input after it closes. Cancel closes without
' setting it, leaving Nothing on a new dialog. Handler errors go to ClientHelper.HandleException,
' while constructor errors are rethrown wrapped.
Imports Brinolin.GUI.Helper

Partial Public Class frmInputbox
#Region " Constrcutors "

    Sub New(ByVal title As String, ByVal description As String, ByVal message As String)
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ''set labels etc
            Me.lblMessage.Text = message
            Me.DescriptionPanel1.Description = description
            Me.Text = title

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try

    End Sub

    Sub New(ByVal title As String, ByVal description As String, ByVal message As String, ByVal initValue As String)
        Try
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ''set labels etc
            Me.lblMessage.Text = message
            Me.DescriptionPanel1.Description = description
            Me.Text = title
            ' The starting value only fills the box; Input stays unset until OK copies the text.
            Me.txtName.Text = initValue

        Catch ex As Exception

            Throw New Exception(ex.Message, ex)

        End Try

    End Sub

#End Region

#Region " Properties "

    ' Property for the input string.
    Public ReadOnly Property Input() As String
        Get
            Try
                Return sName
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Get
    End Property
#End Region

#Region " Private Members "
    Private sName As String
#End Region

#Region " Private Members "

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try

            ' This reads as (Length > 0) = True. Empty text keeps the dialog open and shows a
            ' notice instead of closing.
            If Me.txtName.Text.Length > 0 = True Then

                sName = txtName.Text
                Me.Close()
            Else
                MessageBox.Show("You have not entered any text.", "Claudia 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception

            Call ClientHelper.HandleException(ex)

        End Try

    End Sub

    Private Sub frmInputbox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Set cursor to textbox and ready for input.
            txtName.Select()
            ' Select and Focus place the caret in the text box on load, so typing goes straight
            ' into it.
            txtName.Focus()

        Catch ex As Exception

            Call ClientHelper.HandleException(ex)

        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try
            ' Clearing the box leaves sName untouched, so Input keeps whatever it held before.
            txtName.Text = String.Empty
            Me.Close()

        Catch ex As Exception

            Call ClientHelper.HandleException(ex)

        End Try


    End Sub

#End Region

End Class
