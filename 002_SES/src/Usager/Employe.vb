' Builds an Employe from a user name. fillData reads the employee's row with its office,
' discipline, supervisor and directeur/moe_mop/unité d'affaire chain, then asks the directory for
' password-age figures. It then picks a single EnuTypeEmploye and finally loads the employee's
' security rights as Droit objects. The type comes either from a fixed list of employee numbers or
' from five count queries run in turn, each overriding the previous one when true. Each right
' merges a project-level exclusion flag with the employee's own flag through getUserDroit.
' findIsDroitActif then answers whether a given right ID is held.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web

Namespace Usager
Public Class Employe
    ' *************************************************************************************
    Public Enum EnuTypeEmploye
        ''' <summary>
        ''' These numeric values are not compared anywhere here. Which member an employee gets
        ''' depends only on the order of the checks in fillData.
        ''' </summary>
        BOSS = 10
        UniteAffaire = 20
        MOP_MOE = 30
        Directeur = 40
        ChargerProjet = 50
        Normal = 60
        Admin = 90
    End Enum
    ' *************************************************************************************
    Private m_no As String
    Private m_userName As String
    Private m_fullName As String
    Private m_nom As String
    Private m_prenom As String
    Private m_bureauNo As Integer
    Private m_bureauNom As String
    Private m_disciplineNo As Integer
    Private m_disciplineNom As String
    Private m_telPoste As String
    Private m_courriel As String
    Private m_uniteAffaireID As Integer
    Private m_uniteAffaireNom As String
    Private m_uniteAffaireRespNo As String
    Private m_uniteAffaireAdjNo As String
    Private m_moemopID As Integer
    Private m_moemopNom As String
    Private m_moemopRespNo As String
    Private m_moemopRespApproExt As Boolean
    Private m_directeurID As Integer
    Private m_directeurNom As String
    Private m_directeurRespNo As String
    Private m_superviseurNo As String
    Private m_superviseurNom As String
    Private m_superviseurCourriel As String
    ''' <summary>
    ''' Holds the days of password validity left, minus one, as computed from getLDAP_LoginExpire in
    ''' fillData.
    ''' </summary>
    Private m_loginExpireJours As Integer
    Private m_loginExpireDate As Date
    Private m_loginLastDateChanged As Date
    Private m_typeEmploye As EnuTypeEmploye

    Public Property No() As String
        Get
            Return m_no
        End Get
        Set(value As String)
            m_no = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return m_userName
        End Get
        Set(value As String)
            m_userName = value
        End Set
    End Property
    Public Property FullName() As String
        Get
            Return m_fullName
        End Get
        Set(value As String)
            m_fullName = value
        End Set
    End Property
    Public Property Nom() As String
        Get
            Return m_nom
        End Get
        Set(value As String)
            m_nom = value
        End Set
    End Property
    Public Property Prenom() As String
        Get
            Return m_prenom
        End Get
        Set(value As String)
            m_prenom = value
        End Set
    End Property
    Public Property BureauNo() As Integer
        Get
            Return m_bureauNo
        End Get
        Set(value As Integer)
            m_bureauNo = value
        End Set
    End Property
    Public Property BureauNom() As String
        Get
            Return m_bureauNom
        End Get
        Set(value As String)
            m_bureauNom = value
        End Set
    End Property
    Public Property DisciplineNo() As Integer
        Get
            Return m_disciplineNo
        End Get
        Set(value As Integer)
            m_disciplineNo = value
        End Set
    End Property
    Public Property DisciplineNom() As String
        Get
            Return m_disciplineNom
        End Get
        Set(value As String)
            m_disciplineNom = value
        End Set
    End Property
    Public Property TelPoste() As String
        Get
            Return m_telPoste
        End Get
        Set(value As String)
            m_telPoste = value
        End Set
    End Property
    Public Property Courriel() As String
        Get
            Return m_courriel
        End Get
        Set(value As String)
            m_courriel = value
        End Set
    End Property
    Public Property uniteAffaireID() As Integer
        Get
            Return m_uniteAffaireID
        End Get
        Set(value As Integer)
            m_uniteAffaireID = value
        End Set
    End Property
    Public Property uniteAffaireNom() As String
        Get
            Return m_uniteAffaireNom
        End Get
        Set(value As String)
            m_uniteAffaireNom = value
        End Set
    End Property
    Public Property uniteAffaireRespNo() As String
        Get
            Return m_uniteAffaireRespNo
        End Get
        Set(value As String)
            m_uniteAffaireRespNo = value
        End Set
    End Property
    Public Property uniteAffaireAdjNo() As String
        Get
            Return m_uniteAffaireAdjNo
        End Get
        Set(value As String)
            m_uniteAffaireAdjNo = value
        End Set
    End Property
    Public Property moemopID() As Integer
        Get
            Return m_moemopID
        End Get
        Set(value As Integer)
            m_moemopID = value
        End Set
    End Property
    Public Property moemopNom() As String
        Get
            Return m_moemopNom
        End Get
        Set(value As String)
            m_moemopNom = value
        End Set
    End Property
    Public Property moemopRespNo() As String
        Get
            Return m_moemopRespNo
        End Get
        Set(value As String)
            m_moemopRespNo = value
        End Set
    End Property
    Public Property directeurID() As Integer
        Get
            Return m_directeurID
        End Get
        Set(value As Integer)
            m_directeurID = value
        End Set
    End Property
    Public Property directeurNom() As String
        Get
            Return m_directeurNom
        End Get
        Set(value As String)
            m_directeurNom = value
        End Set
    End Property
    Public Property directeurRespNo() As String
        Get
            Return m_directeurRespNo
        End Get
        Set(value As String)
            m_directeurRespNo = value
        End Set
    End Property
    Public Property superviseurNo() As String
        Get
            Return m_superviseurNo
        End Get
        Set(value As String)
            m_superviseurNo = value
        End Set
    End Property
    Public Property superviseurNom() As String
        Get
            Return m_superviseurNom
        End Get
        Set(value As String)
            m_superviseurNom = value
        End Set
    End Property
    Public Property superviseurCourriel() As String
        Get
            Return m_superviseurCourriel
        End Get
        Set(value As String)
            m_superviseurCourriel = value
        End Set
    End Property
    Public Property loginExpireJours() As Integer
        Get
            Return m_loginExpireJours
        End Get
        Set(value As Integer)
            m_loginExpireJours = value
        End Set
    End Property
    Public Property loginExpireDate() As Date
        Get
            Return m_loginExpireDate
        End Get
        Set(value As Date)
            m_loginExpireDate = value
        End Set
    End Property
    Public Property loginLastDateChanged() As Date
        Get
            Return m_loginLastDateChanged
        End Get
        Set(value As Date)
            m_loginLastDateChanged = value
        End Set
    End Property
    Public Property TypeEmploye() As EnuTypeEmploye
        Get
            Return m_typeEmploye
        End Get
        Set(value As EnuTypeEmploye)
            m_typeEmploye = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by fillData with one Droit per security row linked to the employee, in sec_id order.
    ''' findIsDroitActif scans this list.
    ''' </summary>
    Private m_Droits As New List(Of Droit)
    Public Property Droits() As List(Of Droit)
        Get
            Return m_Droits
        End Get
        Set(value As List(Of Droit))
            m_Droits = value
        End Set
    End Property

    ''' <summary>
    ''' Gives every text field an empty string and every number zero, so a fresh object never holds
    ''' Nothing there. Both login dates start at the current time, and the type starts as Normal.
    ''' </summary>
    Public Sub New()
        Me.No = ""
        Me.Nom = ""
        Me.Prenom = ""
        Me.UserName = ""
        Me.FullName = ""
        Me.BureauNo = 0
        Me.BureauNom = ""
        Me.DisciplineNo = 0
        Me.DisciplineNom = ""
        Me.TelPoste = ""
        Me.Courriel = ""

        Me.uniteAffaireID = 0
        Me.uniteAffaireNom = ""
        Me.uniteAffaireRespNo = ""
        Me.uniteAffaireAdjNo = ""

        Me.moemopID = 0
        Me.moemopNom = ""
        Me.moemopRespNo = ""
        m_moemopRespApproExt = False

        Me.directeurID = 0
        Me.directeurNom = ""
        Me.directeurRespNo = ""

        Me.superviseurNo = ""
        Me.superviseurNom = ""
        Me.superviseurCourriel = ""

        Me.loginExpireJours = 0
        Me.loginExpireDate = Now()
        Me.loginLastDateChanged = Now()
        Me.TypeEmploye = Usager.Employe.EnuTypeEmploye.Normal

        Me.Droits = New List(Of Droit)()
    End Sub

    ''' <summary>
    ''' Returns Nothing for an empty name or when no matching row exists. Otherwise it builds the
    ''' object in this order: employee fields, login expiry, employee type, then rights. Both
    ''' queries fill the same DataSet under the table names EMP and Droits. A failure in a role
    ''' check propagates as the exception rethrown by that check.
    ''' </summary>
    Public Shared Function fillData(ByVal userName As String) As Employe
        Dim ds As New DataSet

        ' A Nothing or zero-length name returns at once, before any query runs.
        If userName Is Nothing OrElse userName.Length = 0 Then
            Return Nothing
        End If

        ' ------------------------------------------------------------
        ' Selectionner l'employe
        ' ------------------------------------------------------------
        strSQL = "SELECT " +
                        "E.emp_no AS No, E.emp_nom, E.emp_prenom, E.emp_usager_cylavel, E.emp_prenom + ' ' + E.emp_nom AS FullName, " + _
                        "E.emp_telposte AS TelPoste, E.emp_email_interne AS Courriel, " + _
                        "B.bureau_no AS BureauNo, B.bureau_nom AS BureauNom, " + _
                        "DISC.discipline_no AS DisciplineNo, DISC.discipline_nom AS DisciplineNom, " + _
                        "SUP.emp_no AS superviseurNo, SUP.emp_prenom + ' ' + SUP.emp_nom  AS superviseurNom, SUP.emp_email_interne AS superviseurCourriel, " + _
                        "UA.ua_id AS uniteAffaireID, UA.ua_nom AS uniteAffaireNom, UA.ref_emp_no_remplacant AS uniteAffaireRespNo, UA.ref_emp_no_adj_adm AS uniteAffaireAdjNo, " + _
                        "M.di_id AS moemopID, M.di_nom AS moemopNom, M.ref_emp_no_remplacant AS moemopRespNo, " + _
                                   "M.charge_approbation_externe AS moemopRespApproExt, " + _
                        "D.d_id AS directeurID, D.d_nom AS directeurNom, D.ref_emp_no_remplacant AS directeurRespNo " + _
                    "FROM " + _
                        "CG_EMPLOYE AS E " + _
                        "INNER JOIN UA.Directeur AS D ON D.d_id=E.ref_di_id_UA " + _
                        "INNER JOIN UA.moe_mop AS M ON M.di_id=D.ref_di_id " + _
                        "INNER JOIN UA.Unite_affaire AS UA ON UA.ua_id=M.ref_ua_id " + _
                        "INNER JOIN CG_EMPLOYE AS SUP ON SUP.emp_no=E.ref_supervis_no_remplacant " + _
                        "INNER JOIN CG_BUREAU AS B ON B.bureau_no=E.ref_bureau_no " + _
                        "INNER JOIN CG_DISCIPLINE AS DISC ON DISC.discipline_no=E.ref_discipline_no " + _
                        "INNER JOIN CG_EMPLOYE AS EMP_UA ON EMP_UA.emp_no=UA.ref_emp_no_remplacant " + _
                        "INNER JOIN CG_EMPLOYE AS EMP_M ON EMP_M.emp_no=M.ref_emp_no_remplacant  " + _
                        "INNER JOIN CG_EMPLOYE AS EMP_D ON EMP_D.emp_no=D.ref_emp_no_remplacant " + _
                    "WHERE E.emp_usager_cylavel='" + userName.Replace("'", "''") + "'"
        ' Every join is INNER. An employee lacking a supervisor, office, discipline or full
        ' directeur, moe_mop and unité d'affaire chain therefore yields no row. So does one whose
        ' chain responsables are missing from CG_EMPLOYE. Single quotes in the name are doubled so
        ' they stay inside the SQL literal.
        c_clsSQL.Fill_RO(strSQL, ds, "EMP")

        ' Only the first row is read below, so any further rows for the same name are ignored.
        If ds.Tables("EMP").Rows.Count = 0 Then
            Return Nothing
        End If

        Dim cylavelEMP As New Employe()

        With ds.Tables("EMP").Rows(0)
            cylavelEMP.No = .Item("No").ToString
            cylavelEMP.Nom = .Item("emp_nom").ToString
            cylavelEMP.Prenom = .Item("emp_prenom").ToString
            cylavelEMP.UserName = .Item("emp_usager_cylavel").ToString
            cylavelEMP.FullName = .Item("FullName").ToString
            ' Unlike the text fields, the numeric columns are assigned without ToString. They rely
            ' on implicit conversion of the column value to Integer.
            cylavelEMP.BureauNo = .Item("BureauNo")
            cylavelEMP.BureauNom = .Item("BureauNom").ToString
            cylavelEMP.DisciplineNo = .Item("DisciplineNo")
            cylavelEMP.DisciplineNom = .Item("DisciplineNom").ToString
            cylavelEMP.TelPoste = .Item("TelPoste").ToString
            cylavelEMP.Courriel = .Item("Courriel").ToString

            cylavelEMP.uniteAffaireID = .Item("uniteAffaireID")
            cylavelEMP.uniteAffaireNom = .Item("uniteAffaireNom").ToString
            cylavelEMP.uniteAffaireRespNo = .Item("uniteAffaireRespNo").ToString
            cylavelEMP.uniteAffaireAdjNo = .Item("uniteAffaireAdjNo").ToString

            cylavelEMP.moemopID = .Item("moemopID")
            cylavelEMP.moemopNom = .Item("moemopNom").ToString
            cylavelEMP.moemopRespNo = .Item("moemopRespNo").ToString

            cylavelEMP.directeurID = .Item("directeurID")
            cylavelEMP.directeurNom = .Item("directeurNom").ToString
            cylavelEMP.directeurRespNo = .Item("directeurRespNo").ToString

            cylavelEMP.superviseurNo = .Item("superviseurNo").ToString
            cylavelEMP.superviseurNom = .Item("superviseurNom").ToString
            cylavelEMP.superviseurCourriel = .Item("superviseurCourriel").ToString

            ' ***********************************************************************************************************
            ' validation de l'expiration du login
            ' ***********************************************************************************************************
            Dim loginArrayInfo As ArrayList = getLDAP_LoginExpire(cylavelEMP.UserName)
            ' The list holds three values: item 0 is the last password change, item 1 the days
            ' left, item 2 the expiry date. Days left is stored minus one. Example: a change ten
            ' days before today at 14:00 gives a 9-day span from today's midnight, so 45 - 9 = 36
            ' is returned and 35 is stored.
            cylavelEMP.loginLastDateChanged = CDate(loginArrayInfo.Item(0))
            cylavelEMP.loginExpireJours = CInt(loginArrayInfo.Item(1)) - 1
            cylavelEMP.loginExpireDate = CDate(loginArrayInfo.Item(2))

            ' ***********************************************************************************************************
            ' déterminer le type d'employé
            ' ***********************************************************************************************************

            Dim empNo As String = cylavelEMP.No
            ' Normal is the fallback when neither the fixed list nor any role check applies.
            cylavelEMP.TypeEmploye = Usager.Employe.EnuTypeEmploye.Normal
            Select Case empNo
                ' These three employee numbers become Admin directly, and none of the role queries
                ' below runs for them.
                Case "3712", "3615", "4350"
                    cylavelEMP.TypeEmploye = Usager.Employe.EnuTypeEmploye.Admin

                ' The five checks run one after another, and each true result overwrites the type.
                ' The last true check wins: BOSS over UniteAffaire over MOP_MOE over Directeur
                ' over ChargerProjet. Example: someone who is both a directeur and holds right 306
                ' ends as BOSS. Every check is its own database query, so this branch runs five
                ' queries.
                Case Else
                    ' Charger-projet?
                    If isChargerProjet(cylavelEMP.No) = True Then
                        cylavelEMP.TypeEmploye = Usager.Employe.EnuTypeEmploye.ChargerProjet
                    End If

                    ' Directeur?
                    If isDirecteur(cylavelEMP.No) = True Then
                        cylavelEMP.TypeEmploye = Usager.Employe.EnuTypeEmploye.Directeur
                    End If

                    ' MOP-MOE?
                    ' C'est un MOE/MOP qui administre la création de projet, la création de fiche temps,
                    ' la sortie d'états financier, la clôture des projets, etc
                    If isMOP_MOE(cylavelEMP.No) = True Then
                        cylavelEMP.TypeEmploye = Usager.Employe.EnuTypeEmploye.MOP_MOE
                    End If

                    ' Unite d'affaire?
                    ' C'est un Directeur d'unité d'affaire qui autorise les projets lorqu'ils ont à être exclus
                    ' (ex: projet 666 Administratif, Maladie, Congé, Vacances, etc.)
                    If isUniteAffaire(cylavelEMP.No) = True Then
                        cylavelEMP.TypeEmploye = Usager.Employe.EnuTypeEmploye.UniteAffaire
                    End If

                    ' Boss?
                    ' C'est le responsable de la gestion de la sécurité
                    If isBOSS(cylavelEMP.No) = True Then
                        cylavelEMP.TypeEmploye = Usager.Employe.EnuTypeEmploye.BOSS
                    End If

            End Select

            ' ***********************************************************************************************************
            ' Information sur les droits de l'employé
            ' ***********************************************************************************************************
            strSQL = "SELECT " + _
                        "S.sec_id, S.sec_description, S.ref_proj_id, " + _
                        "S.sec_quartesien_exclu, S.sec_defi_client_exclu, S.sec_infopro_exclu, S.sec_sap_exclu, S.sec_archive_exclu, S.sec_ft_exclu, S.sec_reseaux_exclu, " + _
                        "D.sec_droit_quartesien, D.sec_droit_defi_client, D.sec_droit_infopro, D.sec_droit_sap, D.sec_droit_archive, D.sec_droit_ft, D.sec_droit_reseaux " + _
                    "FROM " + _
                        "CG_SECURITE AS S " + _
                        "INNER JOIN CG_SECURITE_DROIT AS D ON D.ref_sec_id=S.sec_id " + _
                    "WHERE D.ref_emp_no='" + cylavelEMP.No.Replace("'", "''") + "' " + _
                    "ORDER BY S.sec_id"
            ' Adds a Droits table to the same DataSet, with one row per security entry linked to
            ' this employee number.
            c_clsSQL.Fill_RO(strSQL, ds, "Droits")
            For j As Integer = 0 To ds.Tables("Droits").Rows.Count - 1
                ' ----------------------------------------------------------------
                ' Remplir les droits du USER
                ' ----------------------------------------------------------------
                With ds.Tables("Droits").Rows(j)
                    ' A Droit is created and added for every row, including rows with a blank
                    ' description.
                    Dim nouveauDroit As New Droit()
                    nouveauDroit.droitID = .Item("sec_id")
                    nouveauDroit.droitNom = .Item("sec_description").ToString()

                    ' A blank or whitespace description skips the project and flag columns. The
                    ' entry then keeps projID 0 and all flags False, but it is still added with
                    ' its ID.
                    If (nouveauDroit.droitNom.Trim() <> "") Then
                        nouveauDroit.projID = .Item("ref_proj_id")
                        ' Each pair is the project's per-system exclusion flag and the employee's
                        ' own right for that system, merged by getUserDroit.
                        nouveauDroit.projQuartesien = getUserDroit(.Item("sec_quartesien_exclu"), .Item("sec_droit_quartesien"))
                        nouveauDroit.projDefiClient = getUserDroit(.Item("sec_defi_client_exclu"), .Item("sec_droit_defi_client"))
                        nouveauDroit.projInfopro = getUserDroit(.Item("sec_infopro_exclu"), .Item("sec_droit_infopro"))
                        nouveauDroit.projSAP = getUserDroit(.Item("sec_sap_exclu"), .Item("sec_droit_sap"))
                        nouveauDroit.projArchive = getUserDroit(.Item("sec_archive_exclu"), .Item("sec_droit_archive"))
                        nouveauDroit.projEntreTemps = getUserDroit(.Item("sec_ft_exclu"), .Item("sec_droit_ft"))
                        nouveauDroit.projReseaux = getUserDroit(.Item("sec_reseaux_exclu"), .Item("sec_droit_reseaux"))

                    End If

                    cylavelEMP.Droits.Add(nouveauDroit)
                End With
            Next
        End With

        Return cylavelEMP
    End Function

    ''' <summary>
    ''' Returns a three-item list for fillData: the password's last change, the days of validity
    ''' left, and the expiry date. Validity is a fixed 45 days from the pwdLastSet attribute of the
    ''' directory account found by SAMAccountName. Any failure is caught and replaced by values
    ''' computed from the current time. These include a missing LdapPath setting, no matching
    ''' account (FindOne then returns Nothing), or a missing attribute.
    ''' </summary>
    Private Shared Function getLDAP_LoginExpire(ByVal userName As String) As ArrayList
        Dim dateModifPwd As Date
        Dim validiteJour As Integer

        Dim returnValue As New ArrayList()

        Try
            ' The directory root comes from the LdapPath entry in appSettings.
            Dim ldapDomain As String = System.Configuration.ConfigurationManager.AppSettings("LdapPath")
            Dim directoryEntry As New System.DirectoryServices.DirectoryEntry(ldapDomain)
            Dim directorySearcher As DirectoryServices.DirectorySearcher = New DirectoryServices.DirectorySearcher(directoryEntry)
            directorySearcher.Filter = "(SAMAccountName=" & userName & ")"
            Dim searchResult As DirectoryServices.SearchResult = directorySearcher.FindOne

            validiteJour = 45
            ' pwdLastSet is a Windows file time, and FromFileTime converts it to local time.
            dateModifPwd = DateTime.FromFileTime(CType(searchResult.Properties("pwdLastSet").Item(0), Long))

            returnValue.Add(dateModifPwd)
            ' The span runs from today's midnight to the change time, and Days truncates. So a
            ' change earlier today counts as 0 days, and 45 is returned.
            returnValue.Add(validiteJour - System.DateTime.Today().Subtract(dateModifPwd).Days)
            returnValue.Add(DateAdd("d", validiteJour, dateModifPwd))
        Catch ex As Exception
            ' The fallback gives a change date of now, 0 days left and an expiry of now. Today
            ' minus Now is under one day, so Days is 0 and fillData stores -1.
            dateModifPwd = Now()

            returnValue.Add(dateModifPwd)
            returnValue.Add(0 - System.DateTime.Today().Subtract(dateModifPwd).Days)
            returnValue.Add(DateAdd("d", 0, dateModifPwd))
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Result table: excluded True gives True whatever the employee's flag; excluded False gives
    ''' the employee's flag.
    ''' </summary>
    Private Shared Function getUserDroit(ByVal projExclu As Boolean, ByVal userDroit As Boolean) As Boolean
        Dim returnValue As Boolean = False
        If projExclu = True Then
            returnValue = True
        Else
            returnValue = userDroit
        End If

        Return returnValue
    End Function

    ' *************************************************************************************
    Private Shared Function isChargerProjet(ByVal empNo As String) As Boolean
        ' Returns True when at least one CG_PROJET row names this employee as remplacant or
        ' adjoint and has status 1, 3 or 6.
        Dim returnValue As Boolean = False
        Dim rd As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing
        Try
            strSQL = "SELECT count(proj_id) as total FROM CG_PROJET WHERE (ref_emp_no_remplacant=@empNo OR ref_emp_no_adjoint=@empNo) AND ref_statut_proj in(1,3,6)"
            cmd = New SqlCommand(strSQL, clsGCN_CN.GCN_ObtenirConnexion())
            cmd.Parameters.AddWithValue("@empNo", empNo)
            ' A COUNT query returns exactly one row, so SingleRow loses nothing, and Read normally
            ' succeeds.
            rd = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If (rd.Read()) Then
                If CInt(rd.Item("total")) <> 0 Then
                    returnValue = True
                End If
            End If
            rd.Close()

            Return returnValue
        Catch ex As Exception
            ' The rethrown exception carries the method name and the original message, but not the
            ' original exception object, its type or its stack trace.
            Throw New Exception("Usager.Employe.isChargerProjet() :: " + ex.Message)
        Finally
            ' Finally also runs after the Return inside Try, so the command and reader are
            ' disposed on success as well as failure.
            If cmd IsNot Nothing Then cmd.Dispose()
            If rd IsNot Nothing Then rd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the employee is remplacant on at least one active (d_actif=1) UA.Directeur
    ''' row. It follows the same read, wrap and dispose pattern as isChargerProjet.
    ''' </summary>
    Private Shared Function isDirecteur(ByVal empNo As String) As Boolean
        Dim returnValue As Boolean = False
        Dim rd As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing
        Try
            strSQL = "SELECT count(d_id) as total FROM UA.Directeur WHERE ref_emp_no_remplacant=@empNo AND d_actif=1"
            cmd = New SqlCommand(strSQL, clsGCN_CN.GCN_ObtenirConnexion())
            cmd.Parameters.AddWithValue("@empNo", empNo)
            rd = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rd.Read() Then
                If CInt(rd.Item("total")) <> 0 Then
                    returnValue = True
                End If
            End If
            rd.Close()
            Return returnValue
        Catch ex As Exception
            Throw New Exception("Usager.Employe.isDirecteur() :: " + ex.Message)
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
            If rd IsNot Nothing Then rd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the employee is remplacant on at least one active (di_actif=1) UA.moe_mop
    ''' row. The pattern matches isChargerProjet.
    ''' </summary>
    Private Shared Function isMOP_MOE(ByVal empNo As String) As Boolean
        Dim returnValue As Boolean = False
        Dim rd As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing
        Try
            strSQL = "SELECT count(di_id) as total FROM UA.moe_mop WHERE ref_emp_no_remplacant=@empNo AND di_actif=1"
            cmd = New SqlCommand(strSQL, clsGCN_CN.GCN_ObtenirConnexion())
            cmd.Parameters.AddWithValue("@empNo", empNo)
            rd = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If (rd.Read()) Then
                If CInt(rd.Item("total")) <> 0 Then
                    returnValue = True
                End If
            End If
            rd.Close()
            Return returnValue
        Catch ex As Exception
            Throw New Exception("Usager.Employe.isMOP_MOE() :: " + ex.Message)
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
            If rd IsNot Nothing Then rd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the employee is remplacant on at least one active (ua_actif=1)
    ''' UA.Unite_affaire row. The pattern matches isChargerProjet.
    ''' </summary>
    Private Shared Function isUniteAffaire(ByVal empNo As String) As Boolean
        Dim returnValue As Boolean = False
        Dim rd As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing
        Try
            strSQL = "SELECT count(ua_id) as total FROM UA.Unite_affaire WHERE ref_emp_no_remplacant=@empNo AND ua_actif=1"
            cmd = New SqlCommand(strSQL, clsGCN_CN.GCN_ObtenirConnexion())
            cmd.Parameters.AddWithValue("@empNo", empNo)
            rd = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rd.Read() Then
                If CInt(rd.Item("total")) <> 0 Then
                    returnValue = True
                End If
            End If
            rd.Close()
            Return returnValue
        Catch ex As Exception
            Throw New Exception("Usager.Employe.isUniteAffaire() :: " + ex.Message)
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
            If rd IsNot Nothing Then rd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the employee has a CG_SECURITE_DROIT link to the security entry whose
    ''' sec_id is 306. That same entry would also appear in Droits, so findIsDroitActif(306) gives
    ''' the same answer once fillData is done.
    ''' </summary>
    Private Shared Function isBOSS(ByVal empNo As String) As Boolean
        Dim returnValue As Boolean = False
        Dim rd As IDataReader = Nothing
        Dim cmd As SqlCommand = Nothing
        Try
            strSQL = "SELECT count(S.sec_id) as total FROM CG_SECURITE AS S INNER JOIN CG_SECURITE_DROIT AS D ON D.ref_sec_id=S.sec_id " + _
                     "WHERE D.ref_emp_no=@empNo AND S.sec_id=306"
            cmd = New SqlCommand(strSQL, clsGCN_CN.GCN_ObtenirConnexion())
            cmd.Parameters.AddWithValue("@empNo", empNo)
            rd = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rd.Read() Then
                If CInt(rd.Item("total")) <> 0 Then
                    returnValue = True
                End If
            End If
            rd.Close()
            Return returnValue
        Catch ex As Exception
            Throw New Exception("Usager.Employe.isBOSS() :: " + ex.Message)
        Finally
            If cmd IsNot Nothing Then cmd.Dispose()
            If rd IsNot Nothing Then rd.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Scans Droits in order and stops at the first entry whose droitID equals the argument.
    ''' Description and flags are ignored, so blank-description entries still count. An empty list
    ''' returns False.
    ''' </summary>
    Public Function findIsDroitActif(ByVal idToFind As Integer) As Boolean
        Dim returnValue = False

        For Each d As Droit In Droits
            If d.droitID = idToFind Then
                returnValue = True
                Exit For
            End If
        Next

        Return returnValue
    End Function
End Class
End Namespace
