Namespace GUI.OLAPControls

    Partial Class OLAPChart

        Private Sub InitializeComponent()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

        End Sub

    End Class

End Namespace
