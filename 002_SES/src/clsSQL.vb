Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Wraps one connection string and runs queries, stored procedures and key lookups against it.
''' Every call builds its own SqlConnection, so nothing stays open between calls.
''' </summary>
Public Class clsSQL

#Region " Déclaration des variables "

    ' Déclaration des variables

    Private m_ConnexionString As String = ""
    Private m_Serveur As String = ""
    Private m_DataBase As String = ""
    Private m_Utilisateur As String = ""
    Private m_Mot_Passe As String = ""

#End Region

#Region " Propriétées "

    Public Property Serveur() As String
        Get
            Return m_Serveur
        End Get
        Set(ByVal Value As String)
            m_Serveur = Value
        End Set
    End Property
    Public Property DataBase() As String
        Get
            Return m_DataBase
        End Get
        Set(ByVal Value As String)
            m_DataBase = Value
        End Set
    End Property
    Public Property Utilisateur() As String
        Get
            Return m_Utilisateur
        End Get
        Set(ByVal Value As String)
            m_Utilisateur = Value
        End Set
    End Property
    Public Property Mot_Passe() As String
        Get
            Return m_Mot_Passe
        End Get
        Set(ByVal Value As String)
            m_Mot_Passe = Value
        End Set
    End Property
    Public Property ConnexionString() As String
        Get
            Return m_ConnexionString
        End Get
        Set(ByVal Value As String)
            m_ConnexionString = Value
        End Set
    End Property

#End Region

#Region " Constructeur(s) "

    Public Sub New(ByVal tmp_Serveur As String, ByVal tmp_DataBase As String, ByVal tmp_Utilisateur As String, ByVal tmp_Mot_Passe As String)

        m_Serveur = tmp_Serveur
        m_DataBase = tmp_DataBase
        m_Utilisateur = tmp_Utilisateur
        m_Mot_Passe = tmp_Mot_Passe

        ' Built once here from the four values. Changing Serveur, DataBase, Utilisateur or
        ' Mot_Passe afterwards does not rebuild it; only setting ConnexionString changes the
        ' connection used. The key lookups still read m_Serveur and m_DataBase directly.
        m_ConnexionString = "Initial Catalog=" & m_DataBase & ";Data source=" & m_Serveur & ";User ID=" & m_Utilisateur & ";password=" & m_Mot_Passe & ";"

    End Sub

#End Region

#Region " Datasets "

    Public Enum EtatObjet
        Normal = 0
        Ajoute = 1
        Modifie = 2
        Supprime = 3
        Perime = 4
    End Enum
    ''' <summary>
    ''' Only Verifier runs the sp_primarykeys lookup in the overloads that take this argument; any
    ''' other value skips it.
    ''' </summary>
    Public Enum Clef_Primaire
        Verifier = 1
        Ne_Pas_Verifier = 0
    End Enum

    ''' <summary>
    ''' Editable fill. The adapter and command builder go back to the caller through ByRef and are
    ''' not disposed here, so the caller owns them and saves changes through the adapter.
    ''' </summary>
    Public Sub Fill_RW(ByVal tmp_Requete As String, ByRef tmp_DS As DataSet, ByVal tmp_Nom_Table As String, ByRef tmp_DA As SqlClient.SqlDataAdapter, ByRef tmp_CB As SqlClient.SqlCommandBuilder)

        ' Supprimer la table si elle existe déjà dans le dataset
        If tmp_DS.Tables(tmp_Nom_Table) IsNot Nothing Then
            ' Dropped first so Fill builds a fresh table and schema instead of adding rows to the
            ' old one.
            tmp_DS.Tables.Remove(tmp_Nom_Table)
        End If

        ' Créer le dataadapter ainsi que le commanbuilder
        tmp_DA = New SqlClient.SqlDataAdapter(tmp_Requete, m_ConnexionString)
        tmp_CB = New SqlClient.SqlCommandBuilder(tmp_DA)

        ' Remplir le adapter
        Try
            ' A failed fill is tried once more; if that also fails, the exception leaves the
            ' method and no key is set.
            tmp_DA.Fill(tmp_DS, tmp_Nom_Table)
        Catch ex As Exception
            tmp_DA.Fill(tmp_DS, tmp_Nom_Table)
        End Try


#Region " Associer les colonnes clés primaires de la table à la table "

        ' Liste des primary keys de la table
        Dim tmp_Requete_Nom_Table As String = tmp_Requete
        ' The table name is the first word after the first "from" in the query, matched
        ' case-insensitively. Example: "SELECT * FROM dbo.Items WHERE ID = 1" gives "dbo.Items".
        ' The name must be followed by a space or end the query, and "from" must not appear
        ' earlier in the text. The schema prefix is then dropped, so "dbo.Items" is looked up as
        ' "Items".
        Dim tmp_Index As Integer = tmp_Requete_Nom_Table.ToLower.IndexOf("from")
        tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(tmp_Index + 4)
        tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.TrimStart
        tmp_Index = tmp_Requete_Nom_Table.ToLower.IndexOf(" ")
        If tmp_Index <> -1 Then
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(0, tmp_Index)
        End If
        tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Trim
        tmp_Index = tmp_Requete_Nom_Table.IndexOf(".", 0)
        If tmp_Index <> -1 Then
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(tmp_Index + 1)
        End If

        ' Executer le store procedure sp_primarykeys
        Dim m_ds_PK As New DataSet
        ' Server and catalog come from the fields, not from the connection string, so they must
        ' name the same database the fill used.
        Dim m_cmd_PK As New SqlClient.SqlCommand("sp_primarykeys", New SqlClient.SqlConnection(m_ConnexionString))
        m_cmd_PK.CommandType = CommandType.StoredProcedure
        m_cmd_PK.Parameters.AddWithValue("@table_server", m_Serveur)
        m_cmd_PK.Parameters.AddWithValue("@table_name", tmp_Requete_Nom_Table)
        m_cmd_PK.Parameters.AddWithValue("@table_catalog", m_DataBase)
        Dim m_da_PK As New SqlClient.SqlDataAdapter(m_cmd_PK)

        If m_ds_PK.Tables("sp_primarykeys") IsNot Nothing Then
            m_ds_PK.Tables.Remove("sp_primarykeys")
        End If

        Try
            m_da_PK.Fill(m_ds_PK, "sp_primarykeys")
        Catch ex As Exception
            m_da_PK.Fill(m_ds_PK, "sp_primarykeys")
        Finally

            ' Si le sp_primarykeys a des données
            If m_ds_PK.Tables("sp_primarykeys") IsNot Nothing AndAlso m_ds_PK.Tables("sp_primarykeys").Rows.Count <> 0 Then

                ' Déclarer le tableau pour mettre les primary keys
                Dim m_PK(0 To m_ds_PK.Tables("sp_primarykeys").Rows.Count - 1) As DataColumn

                ' Réinsérer les PK correctes
                For m_i As Integer = 0 To m_ds_PK.Tables("sp_primarykeys").Rows.Count - 1
                    ' Each returned COLUMN_NAME must be a column of the filled table, so every key
                    ' column has to be in the select list. Key columns are taken in the order the
                    ' rows come back.
                    m_PK(m_i) = tmp_DS.Tables(tmp_Nom_Table).Columns.Item(m_ds_PK.Tables("sp_primarykeys").Rows(m_i).Item("COLUMN_NAME"))
                Next
                ' Rows.Find depends on this key. If the query returned duplicate values for these
                ' columns, this assignment throws, because a primary key must be unique.
                tmp_DS.Tables(tmp_Nom_Table).PrimaryKey = m_PK
            End If

            ' Libérer la mémoire
            m_cmd_PK.Dispose()
            m_da_PK.Dispose()
            m_ds_PK.Dispose()
        End Try

#End Region


    End Sub

    ''' <summary>
    ''' Read-only fill: the adapter is disposed and no command builder is made, so nothing is kept
    ''' for saving changes.
    ''' </summary>
    Public Sub Fill_RO(ByVal tmp_Requete As String, ByRef tmp_DS As DataSet, ByVal tmp_Nom_Table As String)

        ' Supprimer la table si elle existe déjà dans le dataset
        If tmp_DS.Tables(tmp_Nom_Table) IsNot Nothing Then
            tmp_DS.Tables.Remove(tmp_Nom_Table)
        End If

        ' Créer le dataadapter ainsi que le commanbuilder
        Dim tmp_DA As New SqlClient.SqlDataAdapter(tmp_Requete, m_ConnexionString)

        ' Remplir le adapter
        Try
            tmp_DA.Fill(tmp_DS, tmp_Nom_Table)
        Catch ex As Exception
            tmp_DA.Fill(tmp_DS, tmp_Nom_Table)
        Finally

            ' Libérer la mémoire
            tmp_DA.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Same as the read-only fill above, plus the key lookup when Verifier is passed.
    ''' </summary>
    Public Sub Fill_RO(ByVal tmp_Requete As String, ByRef tmp_DS As DataSet, ByVal tmp_Nom_Table As String, ByVal tmp_Verifier_Clef_Primaire As Clef_Primaire)

        ' Supprimer la table si elle existe déjà dans le dataset
        If tmp_DS.Tables(tmp_Nom_Table) IsNot Nothing Then
            tmp_DS.Tables.Remove(tmp_Nom_Table)
        End If

        ' Créer le dataadapter ainsi que le commanbuilder
        Dim tmp_DA As New SqlClient.SqlDataAdapter(tmp_Requete, m_ConnexionString)

        ' Remplir le adapter
        Try
            tmp_DA.Fill(tmp_DS, tmp_Nom_Table)
        Catch ex As Exception
            tmp_DA.Fill(tmp_DS, tmp_Nom_Table)
        End Try

#Region " Associer les colonnes clés primaires de la table à la table "

        If tmp_Verifier_Clef_Primaire = clsSQL.Clef_Primaire.Verifier Then

            ' Liste des primary keys de la table
            Dim tmp_Requete_Nom_Table As String = tmp_Requete
            Dim tmp_Index As Integer = tmp_Requete_Nom_Table.ToLower.IndexOf("from")
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(tmp_Index + 4)
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.TrimStart
            tmp_Index = tmp_Requete_Nom_Table.ToLower.IndexOf(" ")
            If tmp_Index <> -1 Then
                tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(0, tmp_Index)
            End If
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Trim
            ' The schema prefix is dropped here, so "dbo.Items" is looked up as "Items"; only the
            ' part after the first dot is kept.
            tmp_Index = tmp_Requete_Nom_Table.IndexOf(".", 0)
            If tmp_Index <> -1 Then
                tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(tmp_Index + 1)
            End If

            ' Executer le store procedure sp_primarykeys
            Dim m_ds_PK As New DataSet
            Dim m_cmd_PK As New SqlClient.SqlCommand("sp_primarykeys", New SqlClient.SqlConnection(m_ConnexionString))
            m_cmd_PK.CommandType = CommandType.StoredProcedure
            m_cmd_PK.Parameters.AddWithValue("@table_server", m_Serveur)
            m_cmd_PK.Parameters.AddWithValue("@table_name", tmp_Requete_Nom_Table)
            m_cmd_PK.Parameters.AddWithValue("@table_catalog", m_DataBase)
            Dim m_da_PK As New SqlClient.SqlDataAdapter(m_cmd_PK)

            If m_ds_PK.Tables("sp_primarykeys") IsNot Nothing Then
                m_ds_PK.Tables.Remove("sp_primarykeys")
            End If

            Try
                m_da_PK.Fill(m_ds_PK, "sp_primarykeys")
            Catch ex As Exception
                m_da_PK.Fill(m_ds_PK, "sp_primarykeys")
            Finally

                ' Si le sp_primarykeys a des données
                If m_ds_PK.Tables("sp_primarykeys") IsNot Nothing AndAlso m_ds_PK.Tables("sp_primarykeys").Rows.Count <> 0 Then

                    ' Déclarer le tableau pour mettre les primary keys
                    Dim m_PK(0 To m_ds_PK.Tables("sp_primarykeys").Rows.Count - 1) As DataColumn

                    ' Réinsérer les PK correctes
                    For m_i As Integer = 0 To m_ds_PK.Tables("sp_primarykeys").Rows.Count - 1
                        m_PK(m_i) = tmp_DS.Tables(tmp_Nom_Table).Columns.Item(m_ds_PK.Tables("sp_primarykeys").Rows(m_i).Item("COLUMN_NAME"))
                    Next
                    tmp_DS.Tables(tmp_Nom_Table).PrimaryKey = m_PK
                End If

                ' Libérer la mémoire
                m_cmd_PK.Dispose()
                m_da_PK.Dispose()
                m_ds_PK.Dispose()
            End Try
        End If

#End Region

        ' Libérer la mémoire
        tmp_DA.Dispose()

    End Sub

    ''' <summary>
    ''' Runs a stored procedure and stores its result in a table named after the procedure. A table
    ''' left under that name by an earlier call is replaced.
    ''' </summary>
    Public Sub Fill_Command(ByVal tmp_StoreP_Nom As String, ByRef tmp_DS As DataSet, ByVal ParamArray tmp_Params() As SqlParameter)

        ' Déclarer les objets
        Dim tmp_Command As New SqlCommand

        ' Supprimer la table si elle existe déjà dans le dataset
        If tmp_DS.Tables(tmp_StoreP_Nom) IsNot Nothing Then
            tmp_DS.Tables.Remove(tmp_StoreP_Nom)
        End If

        tmp_Command = New SqlCommand(tmp_StoreP_Nom, New SqlConnection(m_ConnexionString))

        With tmp_Command
            .CommandText = tmp_StoreP_Nom
            .CommandType = CommandType.StoredProcedure
            ' With no parameters the array is empty, UBound returns -1 and the loop does not run.
            ' A SqlParameter can belong to only one command, so callers must pass new parameter
            ' objects on every call.
            For tmp_Compteur As Integer = 0 To UBound(tmp_Params)               ' On boucle sur tous les paramètres
                .Parameters.Add(tmp_Params(tmp_Compteur))                       ' On ajoute les paramètres à la commande
            Next
        End With

        ' Créer le dataadapter ainsi que le commanbuilder
        Dim tmp_DA As New SqlDataAdapter
        tmp_DA.SelectCommand = tmp_Command

        ' Remplir le adapter
        Try
            tmp_DA.Fill(tmp_DS, tmp_StoreP_Nom)
        Catch ex As Exception
            tmp_DA.Fill(tmp_DS, tmp_StoreP_Nom)
        Finally

            ' Libérer la mémoire
            tmp_DA.Dispose()
            tmp_Command.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Replaces the caller's reference with a new table named after the procedure; the table object
    ''' passed in is not modified.
    ''' </summary>
    Public Sub Fill_Command(ByVal tmp_StoreP_Nom As String, ByRef tblObject As DataTable, ByVal ParamArray tmp_Params() As SqlParameter)

        ' Déclarer les objets
        Dim tmp_Command As New SqlCommand

        tblObject = New DataTable(tmp_StoreP_Nom)

        tmp_Command = New SqlCommand(tmp_StoreP_Nom, New SqlConnection(m_ConnexionString))

        With tmp_Command
            .CommandText = tmp_StoreP_Nom
            .CommandType = CommandType.StoredProcedure
            For tmp_Compteur As Integer = 0 To UBound(tmp_Params)               ' On boucle sur tous les paramètres
                .Parameters.Add(tmp_Params(tmp_Compteur))                       ' On ajoute les paramètres à la commande
            Next
        End With

        ' Créer le dataadapter ainsi que le commanbuilder
        Dim tmp_DA As New SqlDataAdapter
        tmp_DA.SelectCommand = tmp_Command

        ' Remplir le adapter
        Try
            tmp_DA.Fill(tblObject)
        Catch ex As Exception
            tmp_DA.Fill(tblObject)
        Finally

            ' Libérer la mémoire
            tmp_DA.Dispose()
            tmp_Command.Dispose()
        End Try
    End Sub
#End Region

#Region " Command "

    ''' <summary>
    ''' CommandType stays Text, so the string is sent as SQL and parameters bind only where the text
    ''' names them. Returns the rows-affected count from ExecuteNonQuery, which is -1 when the
    ''' statement reports none.
    ''' </summary>
    Public Function Command_Execute(ByVal tmp_Requete_OU_StoreP_Nom As String, ByVal ParamArray tmp_Params() As SqlParameter) As Integer

        ' Déclaration des variables
        Dim tmp_retour As Integer

        ' Déclaration des objets
        Dim tmp_Command As New SqlClient.SqlCommand(tmp_Requete_OU_StoreP_Nom, New SqlClient.SqlConnection(m_ConnexionString))

        ' Créer les paramètres
        For tmp_Compteur As Integer = 0 To UBound(tmp_Params)                           ' On boucle sur tous les paramètres
            tmp_Command.Parameters.Add(tmp_Params(tmp_Compteur))                        ' On ajoute les paramètres à la commande
        Next

        ' Effectuer la requete
        Try
            tmp_Command.Connection.Open()                                               ' On ouvre la connexion vers la database
            tmp_retour = tmp_Command.ExecuteNonQuery()                                  ' Exécuter la requete
        Catch tmp_Erreur As Exception
            ' Only the message is kept. The caller gets a plain Exception without the original
            ' type, SQL error number or stack trace.
            Throw New Exception(tmp_Erreur.Message)
        Finally
            tmp_Command.Connection.Close()                                              ' On ferme la connexion vers la database
            tmp_Command.Dispose()

        End Try

        ' Retourner la valeur de retour
        Return tmp_retour                                                               ' On retourne la valeur de retour

    End Function
    ''' <summary>
    ''' List form of the method above. An empty list runs the text with no parameters; a Nothing
    ''' list throws before the connection opens.
    ''' </summary>
    Public Function Command_Execute(query As String, paramsList As List(Of SqlParameter)) As Integer

        Dim retVal As Integer

        ' Declare objects
        Dim oCmd As New SqlClient.SqlCommand(query, New SqlClient.SqlConnection(m_ConnexionString))

        ' Add parameters
        For i As Integer = 0 To paramsList.Count - 1   ' Loop through parameters
            oCmd.Parameters.Add(paramsList(i))          ' On ajoute les paramètres à la commande
        Next

        ' Execute command
        Try
            oCmd.Connection.Open()                                               ' On ouvre la connexion vers la database
            retVal = oCmd.ExecuteNonQuery()                                  ' Exécuter la requete
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            oCmd.Connection.Close()                                              ' On ferme la connexion vers la database
            oCmd.Dispose()
        End Try

        ' Retourner la valeur de retour
        Return retVal                                                               ' On retourne la valeur de retour

    End Function
    ''' <summary>
    ''' Returns the first column of the first row as an Integer. No rows gives 0, because
    ''' Convert.ToInt32 turns Nothing into 0; a NULL value throws.
    ''' </summary>
    Public Function Command_ExecuteReturn(ByVal tmp_Requete_OU_StoreP_Nom As String, ByVal ParamArray tmp_Params() As SqlParameter) As Integer

        ' Déclaration des variables
        Dim tmp_retour As Integer = 0

        ' Déclaration des objets
        Dim tmp_Command As New SqlClient.SqlCommand(tmp_Requete_OU_StoreP_Nom, New SqlClient.SqlConnection(m_ConnexionString))

        ' Créer les paramètres
        For tmp_Compteur As Integer = 0 To UBound(tmp_Params)                           ' On boucle sur tous les paramètres
            tmp_Command.Parameters.Add(tmp_Params(tmp_Compteur))                        ' On ajoute les paramètres à la commande
        Next

        ' Effectuer la requete
        Try
            tmp_Command.Connection.Open()                                               ' On ouvre la connexion vers la database
            tmp_retour = Convert.ToInt32(tmp_Command.ExecuteScalar())                   ' Exécuter la requete
        Catch ex As Exception
            tmp_Command.Connection.Close()                                              ' On ferme la connexion avant de réessayer
            tmp_Command.Connection.Open()                                               ' On ouvre la connexion vers la database
            tmp_retour = Convert.ToInt32(tmp_Command.ExecuteScalar())                   ' Exécuter la requete
        Finally
            tmp_Command.Connection.Close()                                              ' On ferme la connexion vers la database
            tmp_Command.Dispose()

        End Try

        ' Retourner la valeur de retour
        Return tmp_retour                                                               ' On retourne la valeur de retour

    End Function

    Public Function Command_Execute_Erreur(ByVal tmp_StoreP_Nom As String, ByVal ParamArray tmp_Params() As SqlParameter) As Integer

        ' Déclarer les objets
        Dim tmp_Command As New SqlClient.SqlCommand(tmp_StoreP_Nom, New SqlClient.SqlConnection(m_ConnexionString))

        ' Créer les paramètres
        For tmp_Compteur As Integer = 0 To UBound(tmp_Params)                           ' On boucle sur tous les paramètres
            tmp_Command.Parameters.Add(tmp_Params(tmp_Compteur))                        ' On ajoute les paramètres à la commande
        Next
        tmp_Command.CommandType = CommandType.StoredProcedure
        tmp_Command.Parameters.Add("@Erreur", SqlDbType.Int, 1)
        tmp_Command.Parameters("@Erreur").Direction = ParameterDirection.Output

        ' Effectuer la requete
        Try
            tmp_Command.Connection.Open()                                               ' On ouvre la connexion vers la database
            tmp_Command.ExecuteNonQuery()                                               ' Exécuter la requete
        Catch ex As Exception
            tmp_Command.Connection.Close()                                              ' On ferme la connexion avant de réessayer
            tmp_Command.Connection.Open()                                               ' On ouvre la connexion vers la database
            tmp_Command.ExecuteNonQuery()                                               ' Exécuter la requete
        Finally
            tmp_Command.Connection.Close()
            ' On ferme la connexion vers la database
            tmp_Command.Dispose()
        End Try

        ' Retourner la valeur de retour
        Return CInt(tmp_Command.Parameters("@Erreur").Value)                            ' On retourne la valeur de retour

    End Function

#End Region

#Region " Datatables "

    ''' <summary>
    ''' New table each call, so no rows or schema from an earlier fill carry over; the caller's
    ''' previous reference is replaced.
    ''' </summary>
    Public Sub Fill_RO(ByVal sqlQuery As String, ByRef tblObject As DataTable, ByVal tblName As String)

        ' Créer la table
        tblObject = New DataTable(tblName)

        ' Créer le dataadapter
        Dim tmp_DA As New SqlClient.SqlDataAdapter(sqlQuery, m_ConnexionString)

        ' Remplir la table
        Try
            tmp_DA.Fill(tblObject)
        Catch ex As Exception
            tmp_DA.Fill(tblObject)
        Finally

            ' Libérer la mémoire
            tmp_DA.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Like the overload above, plus the key lookup when Verifier is passed.
    ''' </summary>
    Public Sub Fill_RO(ByVal sqlQuery As String, ByRef tblObject As DataTable, ByVal tblName As String, ByVal tmp_Verifier_Clef_Primaire As Clef_Primaire)

        ' Créer la table
        tblObject = New DataTable(tblName)

        ' Créer le dataadapter
        Dim tmp_DA As New SqlClient.SqlDataAdapter(sqlQuery, m_ConnexionString)

        ' Remplir la table
        Try
            tmp_DA.Fill(tblObject)
        Catch ex As Exception
            tmp_DA.Fill(tblObject)
        End Try

        If tmp_Verifier_Clef_Primaire = clsSQL.Clef_Primaire.Verifier Then

            ' Liste des primary keys de la table
            Dim tmp_Requete_Nom_Table As String = sqlQuery
            ' Same name parsing as the DataSet overloads: the first word after the first "from",
            ' then only the part after the first dot.
            Dim tmp_Index As Integer = tmp_Requete_Nom_Table.ToLower.IndexOf("from")
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(tmp_Index + 4)
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.TrimStart
            tmp_Index = tmp_Requete_Nom_Table.ToLower.IndexOf(" ")
            If tmp_Index <> -1 Then
                tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(0, tmp_Index)
            End If
            tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Trim
            tmp_Index = tmp_Requete_Nom_Table.IndexOf(".", 0)
            If tmp_Index <> -1 Then
                tmp_Requete_Nom_Table = tmp_Requete_Nom_Table.Substring(tmp_Index + 1)
            End If

            ' Executer le store procedure sp_primarykeys
            Dim m_ds_PK As New DataSet
            Dim m_cmd_PK As New SqlClient.SqlCommand("sp_primarykeys", New SqlClient.SqlConnection(m_ConnexionString))
            m_cmd_PK.CommandType = CommandType.StoredProcedure
            m_cmd_PK.Parameters.AddWithValue("@table_server", m_Serveur)
            m_cmd_PK.Parameters.AddWithValue("@table_name", tmp_Requete_Nom_Table)
            m_cmd_PK.Parameters.AddWithValue("@table_catalog", m_DataBase)
            Dim m_da_PK As New SqlClient.SqlDataAdapter(m_cmd_PK)

            If m_ds_PK.Tables("sp_primarykeys") IsNot Nothing Then
                m_ds_PK.Tables.Remove("sp_primarykeys")
            End If

            Try
                m_da_PK.Fill(m_ds_PK, "sp_primarykeys")
            Catch ex As Exception
                m_da_PK.Fill(m_ds_PK, "sp_primarykeys")
            Finally

                ' Si le sp_primarykeys a des données
                If m_ds_PK.Tables("sp_primarykeys") IsNot Nothing AndAlso m_ds_PK.Tables("sp_primarykeys").Rows.Count <> 0 Then

                    ' Déclarer le tableau pour mettre les primary keys
                    Dim m_PK(0 To m_ds_PK.Tables("sp_primarykeys").Rows.Count - 1) As DataColumn

                    ' Réinsérer les PK correctes
                    For m_i As Integer = 0 To m_ds_PK.Tables("sp_primarykeys").Rows.Count - 1
                        ' Every key column must be in the select list, and duplicate key values
                        ' make the PrimaryKey assignment throw.
                        m_PK(m_i) = tblObject.Columns.Item(m_ds_PK.Tables("sp_primarykeys").Rows(m_i).Item("COLUMN_NAME"))
                    Next
                    tblObject.PrimaryKey = m_PK
                End If

                ' Libérer la mémoire
                m_cmd_PK.Dispose()
                m_da_PK.Dispose()
                m_ds_PK.Dispose()
            End Try
        End If

        ' Libérer la mémoire
        tmp_DA.Dispose()

    End Sub

#End Region


End Class
