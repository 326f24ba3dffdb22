'Textes de l'interface selon la langue, lus dans Languages.txt (dossier de l'exécutable)
'Ligne : Langue|Form|Section|Item|Texte ; %1..%4 reçoivent P1..P4 ; langue inconnue -> 3 (anglais)
Partial Module GlobalProc
    Public Function Translate(ByVal Langue As Integer, ByVal Form As String, ByVal Section As String, ByVal Item As Integer, Optional ByVal P1 As String = "", Optional ByVal P2 As String = "", Optional ByVal P3 As String = "", Optional ByVal P4 As String = "") As String
        Dim Texte As String = Nothing
        ' The file is read again on each call.
        For Each Ligne As String In System.IO.File.ReadAllLines(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Languages.txt"))
            ' Splitting into at most five fields lets the text itself contain "|".
            Dim Champs() As String = Ligne.Split(New Char() {"|"c}, 5)
            If Champs.Length = 5 AndAlso Champs(1) = Form AndAlso Champs(2) = Section AndAlso Champs(3) = Item.ToString Then
                ' A line in the requested language ends the search. An English line is kept as a
                ' fallback, but only until an exact match is found.
                If Champs(0) = Langue.ToString Then Texte = Champs(4) : Exit For
                If Champs(0) = "3" Then Texte = Champs(4)
            End If
        Next
        ' When no line matches in either language, the result is "".
        If Texte Is Nothing Then Return ""
        Return Texte.Replace("%1", P1).Replace("%2", P2).Replace("%3", P3).Replace("%4", P4)
    End Function
End Module
