''' <summary>
''' Shows a structure carrying delegates, so that each list entry names its own handler.
''' ProcedureDeTest fills entries 0 and 1 of the three-slot MaListe with index strings and the two
''' shared functions. It then calls entry 0's parameterised handler with node 2, the list and an
''' empty byte array, followed by its parameterless handler. Both functions return True without
''' using their arguments, and entry 2 stays unset.
''' </summary>
Public Class Exemple

    Delegate Function FunctionDelegate() As Boolean
    Delegate Function FunctionWithParametersDelegate(ByVal ID As UInteger, ByRef Liste() As TypeListeObjets, ByRef Donnee() As Byte) As Boolean

    Structure TypeListeObjets
        Dim Index As String
        Dim SousIndex As String
        Dim MaProcedure1 As FunctionDelegate
        Dim MaProcedure2 As FunctionWithParametersDelegate
    End Structure

    Private MaListe(2) As TypeListeObjets

    Public Sub ProcedureDeTest()
        MaListe(0).Index = "Index1"
        MaListe(0).SousIndex = "Sous-index1"
        MaListe(0).MaProcedure1 = AddressOf FonctionLectureSansParametre
        MaListe(0).MaProcedure2 = AddressOf FonctionDeLectureAvecParametres

        MaListe(1).Index = "Index2"
        MaListe(1).SousIndex = "Sous-index2"
        MaListe(1).MaProcedure1 = AddressOf FonctionLectureSansParametre
        MaListe(1).MaProcedure2 = AddressOf FonctionDeLectureAvecParametres

        Dim Donnee() As Byte = Nothing
        Dim Resultat As Boolean = MaListe(0).MaProcedure2(2, MaListe, Donnee)
        Resultat = MaListe(0).MaProcedure1()
    End Sub

    Public Shared Function FonctionLectureSansParametre() As Boolean
        Return True
    End Function

    Public Shared Function FonctionDeLectureAvecParametres(ByVal NodeID As UInteger, ByRef Listeobjet() As TypeListeObjets, ByRef Data() As Byte) As Boolean
        Return True
    End Function

End Class
