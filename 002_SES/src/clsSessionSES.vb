''' <summary>
''' Holds the state of one SES session: its identifiers and titles, which menu pages are enabled,
''' and which page is selected at each menu level. A new instance starts on the Accueil page with
''' every page enabled.
''' </summary>
Public Class clsSessionSES

#Region "Enum"
    Public Enum menuSES
        Accueil = 0
        Recherche = 1
        Parametre = 2
        WBS = 3
        Taux = 4
        Heure = 5
        Rapport = 6
        Administrateur = 7
    End Enum
    Public Enum menuRapportSES
        Parametre = 0
        Detail = 1
    End Enum
    Public Enum menuAdministrateurSES
        Discipline = 0
        Tempo = 1
    End Enum
#End Region

#Region "Variables - Propriétés"
    Public Property sesID As Integer = 10214
    Public Property sesTitre As String = "Le premier des SES à avoir été créer"
    Public Property projNo As String = ""
    Public Property projTitre As String = ""
    'Window
    Public Property isEnabledParametre As Boolean = True
    Public Property isEnabledWBS As Boolean = True
    Public Property isEnabledTaux As Boolean = True
    Public Property isEnabledHeure As Boolean = True
    Public Property isEnabledRapport As Boolean = True
    Public Property isEnabledAdministrateur As Boolean = True
    Public Property selectedMenu As menuSES = menuSES.Accueil
    ''' <summary>
    ''' Each menu level keeps its own selection. Changing selectedMenu does not reset the report or
    ''' administrator sub-page.
    ''' </summary>
    Public Property selectedMenuRapport As menuRapportSES = menuRapportSES.Parametre
    Public Property selectedMenuAdministrateur As menuAdministrateurSES = menuAdministrateurSES.Discipline
#End Region

End Class
