''' <summary>
''' Sélecteur de signal (ouvert par un clic gauche sur Txt_SignalOnCHn) ; son contenu vient avec le choix des signaux.
''' </summary>
Public Class FrmSelectObject
    Inherits System.Windows.Forms.Form
End Class
