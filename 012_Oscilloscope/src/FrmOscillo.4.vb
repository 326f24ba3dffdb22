Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form


#Region " Fields "

#End Region

End Class
