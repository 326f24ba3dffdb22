Partial Class FrmOscillo
    Inherits System.Windows.Forms.Form

End Class
