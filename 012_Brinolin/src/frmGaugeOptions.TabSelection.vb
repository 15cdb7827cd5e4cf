' Saves the index of the tab the user selects on this form into _og's GaugeOptionsTabpage, when
' _og and the tab control both exist.
Option Strict On
Option Explicit On 

Partial Public Class frmGaugeOptions
    Inherits System.Windows.Forms.Form


    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            If _og IsNot Nothing And TabControl1 IsNot Nothing Then
                ' A SelectedIndex of -1 cannot convert to Byte, so it throws and goes to the
                ' handler below.
                _og.GaugeOptionsTabpage = CType(TabControl1.SelectedIndex, Byte)
            End If
        Catch ex As Exception
            Brinolin.GUI.Controls.ClientHelper.HandleException(ex)
        End Try
    End Sub


End Class
