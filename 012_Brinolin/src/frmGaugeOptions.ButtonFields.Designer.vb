Partial Class frmGaugeOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdApply As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdOK As Brinolin.GUI.Controls.CustomButton
    Friend WithEvents cmdReset As Brinolin.GUI.Controls.CustomButton

End Class
