Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Configuration
Imports SSOModel

Module ModBase

#Region " informations sur la connexion "

    ' Configuration desiree pour acceder a une base de donnees SQL SERVER
    '====================================================================
    Public strSQL As String = String.Empty
    ''' <summary>
    ''' Module fields are shared by every request in the application, so every page uses the same
    ''' instances.
    ''' </summary>
    Public c_clsSQL As clsSQL
    Public c_clsSQL_SES As clsSQL
    Public Function ParamSQL(ByVal nom As String, ByVal valeur As Object, ByVal tmp_DbType As DbType) As SqlClient.SqlParameter

        ' Déclarer l'objet
        Dim tmp_Param As New SqlClient.SqlParameter

        With tmp_Param
            .ParameterName = nom
            ' Setting Value infers a type; DbType is set after it so the explicit type wins. A
            ' Nothing value sends no parameter at all, so use DBNull.Value for SQL NULL.
            .Value = valeur
            .DbType = tmp_DbType
        End With

        ' Retourner le nouveau paramètre créé
        Return tmp_Param

    End Function
    Public Function ParamSQL(ByVal nom As String, ByVal valeur As Object) As SqlClient.SqlParameter

        ' Déclarer l'objet
        Dim tmp_Param As New SqlClient.SqlParameter

        With tmp_Param
            .ParameterName = nom
            .Value = valeur
        End With

        ' Retourner le nouveau paramètre créé
        Return tmp_Param

    End Function

#End Region

End Module
