Imports DriveInterface
Imports DriveConstants
Partial Public Class FrmOscillo
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region


End Class
