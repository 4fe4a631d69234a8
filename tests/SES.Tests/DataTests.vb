Imports System.Data.SqlClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Démarrage de l'application et règles qui passent par la base (le stand-in SQL Server) :
' employé, clsSQL, SES.sqlEntete.
Public Class DataTests

    Private Shared started As Boolean = False

    Public Sub New()
        StartApplication()
    End Sub

    ' Démarre l'application dans le processus des tests, une fois, avec les réglages d'App.config.
    Friend Shared Sub StartApplication()
        If Not started Then
            Call New Global_asax().Application_Start(Nothing, EventArgs.Empty)
            started = True
        End If
    End Sub

    Friend Shared Function SqlSES() As clsSQL
        Return New clsSQL("127.0.0.1", "SES", "SES_APP", "SES2026PWD")
    End Function

    <Fact>
    Public Sub Start_OpensBothCatalogsFromSettings()
        ' Dalrimex : l'employé et ses jointures ; SES : les listes.
        Dim emp = Usager.Employe.fillData("lroy")
        Assert.Equal("Louise Roy", emp.FullName)
        Assert.Equal("Québec", emp.BureauNom)
        Assert.Contains(SES.Liste.Discipline().Rows.Cast(Of DataRow), Function(r) CInt(r("id")) = 0)
    End Sub

    <Fact>
    Public Sub Employe_RolePrecedenceRightsAndExpiry()
        Assert.Null(Usager.Employe.fillData(""))
        Assert.Null(Usager.Employe.fillData("inconnu"))
        ' 3712 est Admin par son numéro même s'il dirige l'unité, la MOE et la direction.
        Dim julie = Usager.Employe.fillData("jtremblay")
        Assert.Equal(Usager.Employe.EnuTypeEmploye.Admin, julie.TypeEmploye)
        ' Chargé de projet et titulaire du droit 306 : BOSS l'emporte.
        Dim marc = Usager.Employe.fillData("mgagnon")
        Assert.Equal(Usager.Employe.EnuTypeEmploye.BOSS, marc.TypeEmploye)
        Assert.True(marc.findIsDroitActif(306))
        Dim louise = Usager.Employe.fillData("lroy")
        Assert.Equal(Usager.Employe.EnuTypeEmploye.Normal, louise.TypeEmploye)
        Assert.False(louise.findIsDroitActif(306))
        ' Une exclusion sur l'entrée de sécurité donne le droit malgré celui de l'employé.
        Dim projet = julie.Droits.First(Function(d) d.droitID = 110)
        Assert.True(projet.projArchive)
        Assert.False(marc.Droits.First(Function(d) d.droitID = 100).projDefiClient)
        ' pwdLastSet de l'annuaire : 45 jours de validité, moins un.
        Assert.Equal(34, louise.loginExpireJours)
        Assert.Equal(louise.loginLastDateChanged.AddDays(45), louise.loginExpireDate)
    End Sub

    <Fact>
    Public Sub ClsSQL_FillAndCommandErrorPaths()
        Dim sql = SqlSES()
        Dim ds As New DataSet
        sql.Fill_RO("SELECT id, nom_FR FROM WP.Discipline", ds, "D", clsSQL.Clef_Primaire.Verifier)
        Assert.Equal("id", ds.Tables("D").PrimaryKey.Single().ColumnName, ignoreCase:=True)
        Assert.Throws(Of SqlException)(Sub() sql.Fill_RO("SELECT nope FROM WP.Discipline", ds, "E"))
        ' La reprise d'une lecture scalaire qui échoue rend l'erreur de la base.
        Assert.Throws(Of SqlException)(Function() sql.Command_ExecuteReturn("SELECT count(nope) FROM WP.Discipline"))
        Assert.Throws(Of SqlException)(Function() sql.Command_Execute_Erreur("SES.nope"))
        ' Command_Execute ne garde que le message dans une Exception simple.
        Dim ex = Assert.Throws(Of Exception)(Function() sql.Command_Execute("UPDATE WP.Nope SET x=1"))
        Assert.Contains("nope", ex.Message.ToLower())
        Assert.Equal(0, sql.Command_Execute("UPDATE WP.Discipline SET actif=1 WHERE id=@id", New SqlParameter("@id", -1)))
        Assert.Equal(0, sql.Command_ExecuteReturn("SELECT count(id) FROM WP.Discipline WHERE id=-1"))
    End Sub

    <Fact>
    Public Sub SqlEntete_SaveLoadAndErrorString()
        Assert.Equal("Erreur : L'objet pour la sauvegarde est vide.", SES.sqlEntete.saveData(Nothing, "test"))
        Assert.Null(SES.sqlEntete.loadData(0))
        Dim entete = SES.sqlEntete.loadData(1)
        Dim titre = entete.Titre
        entete.Titre = "Titre du test"
        entete.PourcEscompte = 12.5D
        Assert.Equal("", SES.sqlEntete.saveData(entete, "test"))
        Dim relu = SES.sqlEntete.loadData(1)
        Assert.Equal("Titre du test", relu.Titre)
        Assert.Equal(12.5D, SES.sqlEntete.getPourcEscompte(1))
        entete.Titre = titre
        SES.sqlEntete.saveData(entete, "test")
    End Sub

    <Fact>
    Public Sub Courriel_SkipsEmptyAddressesAndReportsAFailedSend()
        Email.Courriel.Envoyer("127.0.0.1", "contact@entreprise.example", "developpement.bug@entreprise.example;", "Test - liste", "Corps")
        ' Aucun serveur SMTP n'écoute à cette adresse : l'échec remonte à l'appelant.
        Assert.ThrowsAny(Of Net.Mail.SmtpException)(Sub() Email.Courriel.Envoyer("127.0.0.2", "contact@entreprise.example", "developpement.bug@entreprise.example", "Test - échec", "Corps"))
    End Sub

End Class
