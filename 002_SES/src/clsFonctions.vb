Public Class clsFonctions
    Public Shared Function f_Mot_Passe_Encode(ByVal tmp_passe As String) As String
        Dim i As Integer
        Dim tmp_pass As String
        ' Mise en majuscule et suppression des esapces
        tmp_passe = tmp_passe.ToUpper.Trim
        tmp_pass = ""
        For i = tmp_passe.Length - 1 To 0 Step -1
            tmp_pass = tmp_pass & CStr(Asc(tmp_passe.Substring(i, 1)) + 104)
        Next
        Return tmp_pass
    End Function
    Public Shared Function f_Mot_Passe_Decode(ByVal tmp_passe As String) As String
        Dim i As Integer
        Dim tmp_pass As String
        ' Suppression des esapces
        tmp_passe = tmp_passe.Trim
        tmp_pass = ""
        For i = 0 To tmp_passe.Length - 1 Step 3
            tmp_pass = tmp_pass & CStr(Chr(CInt(tmp_passe.Substring(i, 3)) - 104))
        Next
        Return StrReverse(tmp_pass)
    End Function
    Public Shared Function f_Encode(ByVal tmp_passe As String) As String
        ' '''''''''''''''''''''''''''''''''''''''''''''''
        ' Module 2 : Encodage de la chaine tmp_passe
        ' '''''''''''''''''''''''''''''''''''''''''''''''
        Dim i As Integer
        Dim tmp_pass As String
        ' Mise en majuscule et suppression des esapces
        tmp_passe = tmp_passe.ToUpper.Trim
        tmp_pass = ""
        ' Boucle de changement de traitement
        For i = tmp_passe.Length - 1 To 0 Step -1
            ' Remplacement de chaque caractere par son code ASCII
            tmp_pass = tmp_pass & CStr(Asc(tmp_passe.Substring(i, 1)) + 104)
        Next
        Return tmp_pass
    End Function
    Public Shared Function f_Decode(ByVal tmp_passe As String) As String
        ' '''''''''''''''''''''''''''''''''''''''''''''''
        ' Module 2 : Decodage de la chaine tmp_passe
        ' '''''''''''''''''''''''''''''''''''''''''''''''
        Dim i As Integer
        Dim tmp_pass As String
        ' Suppression des esapces
        tmp_passe = tmp_passe.Trim
        tmp_pass = ""
        ' Boucle de changement de traitement en sens inverse
        For i = 0 To tmp_passe.Length - 1 Step 3
            ' Traitement inverse de la caleur du codage
            tmp_pass = tmp_pass & CStr(Chr(CInt(tmp_passe.Substring(i, 3)) - 104))
        Next
        ' Inversion de la chaine formee
        Return StrReverse(tmp_pass)
    End Function
    Public Shared Function Texte_EnleverAccents(sChaine As String) As String
        Dim bytesEnMemoire() As Byte = System.Text.Encoding.GetEncoding(1251).GetBytes(sChaine)
        Dim sChaineSansAccent As String = System.Text.Encoding.ASCII.GetString(bytesEnMemoire)
        Return sChaineSansAccent
    End Function
    Public Shared Function Text_UpperFirst(ByVal [text] As String) As String
        Dim ti As Globalization.TextInfo = System.Globalization.CultureInfo.CurrentCulture.TextInfo
        Return ti.ToTitleCase([text].ToLower())
    End Function

    Public Shared Function Recherche_Lapostrophe(ByVal tmp_Texte As String) As String
        Return tmp_Texte.Replace("'", "''")
    End Function
    Public Shared Function Replicate(ByVal nLen As Integer, ByVal c As String) As String
        Dim lp_i As Integer
        Dim ls_r As String
        ls_r = ""
        For lp_i = 1 To nLen
            ls_r = ls_r & c
        Next
        Replicate = ls_r
    End Function
End Class
