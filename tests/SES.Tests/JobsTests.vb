Imports System.IO
Imports System.Net

' Un test par tâche du site, par HTTP, connecté par le stand-in SSO comme un utilisateur.
Public Class JobsTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test method, so this constructor runs
    ''' before each test. It makes sure the site is up before any request is sent.
    ''' </summary>
    Public Sub New()
        DataTests.StartApplication()
    End Sub

    ''' <summary>
    ''' This climbs five folders up from the folder holding the test binaries. The error-page test
    ''' finds the application's error log and the mail log from this root, so it depends on how deep
    ''' the build output sits.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))

    <Fact>
    Public Sub Agent_SignsInReturnsAndSignsOut()
        ' SignIn returns only after the login round trip. Landing on /wbs.aspx shows that the page
        ' first asked for is the one the user gets back to.
        Dim client = SiteClient.SignIn("lroy", "wbs.aspx")
        Assert.Equal("/wbs.aspx", client.LastUrl.AbsolutePath)
        ' Visite suivante : l'agent relit le témoin SSO sans repasser par la connexion.
        client.GetPage(SiteClient.Site & "agent.aspx?ReturnUrl=%2frpt0.aspx")
        Assert.Equal("/rpt0.aspx", client.LastUrl.AbsolutePath)
        ' Un sid altéré renvoie à la connexion SSO.
        Dim other As New SiteClient()
        ' This new client has no cookies, so the forged usr, sid and ts values are the only
        ' identity the agent receives. Being sent to /login.aspx shows the agent refuses them
        ' rather than opening a session.
        other.GetPage(SiteClient.Site & "agent.aspx?usr=abc&sid=altere&ts=xyz&ReturnUrl=%2fdefault.aspx")
        Assert.Equal("/login.aspx", other.LastUrl.AbsolutePath)
        ' Logging off through the agent must end the session, so the next protected page sends the
        ' same client back to the login page.
        client.GetPage(SiteClient.Site & "agent.aspx?logoff=true")
        client.GetPage(SiteClient.Site & "default.aspx")
        Assert.Equal("/login.aspx", client.LastUrl.AbsolutePath)
    End Sub

    <Fact>
    Public Sub Master_ShowsEmployeePasswordExpiryAndMenu()
        Dim marc = SiteClient.SignIn("mgagnon", "rpt1.aspx")
        Assert.Contains("Marc Gagnon", marc.LastHtml)
        ' The expiry warning for this account is drawn in red, while the second account below,
        ' with a longer delay, gets white, so both colours of the warning are checked.
        Assert.Matches("COLOR='red' > <b>4 jours</b>", marc.LastHtml)
        ' aria-current marks the menu entry of the page being shown.
        Assert.Matches("<a href=""/rpt1.aspx"" aria-current=""page"">", marc.LastHtml)
        ' Après le rapport, la page Discipline marque Discipline et non l'élément du rapport.
        marc.GetPage("discipline.aspx")
        Assert.Matches("<a href=""/discipline.aspx"" aria-current=""page"">", marc.LastHtml)
        ' A second SignIn builds a separate client with its own cookie container, so the two
        ' sessions never share cookies.
        Dim louise = SiteClient.SignIn("lroy")
        Assert.Contains("COLOR='white' > <b>34 jours</b>", louise.LastHtml)
    End Sub

    <Fact>
    Public Sub MenuPages_ShowTheSessionEstimate()
        Dim client = SiteClient.SignIn("lroy")
        ' Every menu page goes through the same master. Each one must show the session's estimate
        ' in the header and mark its own menu entry as current. The HTML is decoded first because
        ' the header text can come out encoded.
        For Each page In {"default.aspx", "recherche.aspx", "rpt0.aspx", "rpt1.aspx"}
            client.GetPage(page)
            Assert.Contains("10214 - Le premier des SES", WebUtility.HtmlDecode(client.LastHtml))
            Assert.Contains("<a href=""/" & page & """ aria-current=""page"">", client.LastHtml)
        Next
    End Sub

    <Fact>
    Public Sub ParamGarledor_SavesAndCancelReloads()
        ' Loaded with id=2, the title field must be empty.
        Dim client = SiteClient.SignIn("jtremblay", "paramGarledor.aspx?id=2")
        Assert.True(String.IsNullOrEmpty(client.FieldValue("txtTitre")))
        client.GetPage("paramGarledor.aspx?id=1")
        Dim titre = client.FieldValue("txtTitre")
        ' The '<' in the title checks that the text survives HTML encoding. The discount is typed
        ' with a decimal comma and reads back after reload as "7.50".
        client.PostBack("txtTitre=Titre < 2", "txtPourcEscompte=7,5", "wdDateProposition=2025-06-30", "btnSave=Enregistrer")
        Assert.Contains("Enregisté avec succès!", client.LastHtml)
        ' A fresh GET is used instead of the postback response, so the values are proven stored
        ' and not just echoed back.
        client.GetPage("paramGarledor.aspx?id=1")
        Assert.Equal("Titre < 2", client.FieldValue("txtTitre"))
        ' The same title shows in a rendered label, so its '<' must come out escaped there.
        Assert.Contains("1 - Titre &lt; 2", client.LastHtml)
        Assert.Equal("7.50", client.FieldValue("txtPourcEscompte"))
        Assert.Equal("2025-06-30", client.FieldValue("wdDateProposition"))
        ' Cancel throws away the typed title and reloads the stored one.
        client.PostBack("txtTitre=Jamais enregistré", "btnCancel=Annuler")
        Assert.Equal("Titre < 2", client.FieldValue("txtTitre"))
        ' The original title is written back so other tests still find the usual data.
        client.PostBack("txtTitre=" & titre, "btnSave=Enregistrer")
        ' Un code trop long pour la base : l'erreur s'affiche au lieu du succès.
        client.PostBack("btnBoxClose=Fermer")
        ' 60 characters is too long for the column, so the save fails. The page must then show an
        ' error and not the success text.
        client.PostBack("txtCode=" & New String("X"c, 60), "btnSave=Enregistrer")
        Assert.DoesNotContain("Enregisté avec succès!", client.LastHtml)
        Assert.Contains("Erreur", client.LastHtml)
        ' Depuis le menu, sans id : le premier Save insère un en-tête, le second le met à jour.
        Dim sql = DataTests.SqlSES()
        ' The rows are counted before and after, to prove that two saves from the page opened
        ' without an id create exactly one row.
        Dim nombre = sql.Command_ExecuteReturn("SELECT count(id) FROM SES.SES_Entete")
        client.GetPage("paramGarledor.aspx")
        client.PostBack("txtTitre=Nouveau SES", "wdDateProposition=2026-12-01", "wdCreationDate=2026-12-01", "txtCreationPar=Julie Tremblay", "btnSave=Enregistrer")
        client.PostBack("btnBoxClose=Fermer")
        client.PostBack("txtTitre=Nouveau SES corrigé", "btnSave=Enregistrer")
        Assert.Contains("Enregisté avec succès!", client.LastHtml)
        Assert.Equal(nombre + 1, sql.Command_ExecuteReturn("SELECT count(id) FROM SES.SES_Entete"))
        ' The row holding the corrected title is the one with the highest id. So the second save
        ' updated the inserted row instead of inserting another one.
        Assert.Equal(sql.Command_ExecuteReturn("SELECT max(id) FROM SES.SES_Entete"),
                     sql.Command_ExecuteReturn("SELECT id FROM SES.SES_Entete WHERE titre=@titre", New SqlClient.SqlParameter("@titre", "Nouveau SES corrigé")))
    End Sub

    <Fact>
    Public Sub TauxGarledor_AddsRefusesZeroRateAndDeletes()
        ' With id=0 the destination grid has no rows. Count finds every input whose name ends in
        ' "$gridDestination$sel".
        Dim client = SiteClient.SignIn("jtremblay", "tauxGarledor.aspx?id=0")
        Assert.Equal(0, Count(client.LastHtml, "gridDestination$sel"))
        client.GetPage("tauxGarledor.aspx?id=1")
        Dim avant = Count(client.LastHtml, "gridDestination$sel")
        ' Ticking row 2 of the rate list and adding it gives one more destination row, and the
        ' stored rates for id 1 then include that entry's name.
        client.PostBack("gridTauxListe$sel=2", "btnAdd=Ajouter")
        Assert.Equal(avant + 1, Count(client.LastHtml, "gridDestination$sel"))
        Assert.Contains(SES.sqlTaux.Garledor.loadData(1).Rows.Cast(Of DataRow), Function(r) r("nom").ToString() = "Technicien")
        ' Louise Roy (ligne 1) a un taux nul : refusée et nommée dans la boîte.
        client.PostBack("gridTauxListeEmploye$sel=0", "gridTauxListeEmploye$sel=1", "btnAddEmploye=Ajouter")
        Assert.Equal(avant + 2, Count(client.LastHtml, "gridDestination$sel"))
        Assert.Matches("lblboxMessage2""[^>]*>Roy, Louise<", client.LastHtml)
        ' The two new rows sit at the zero-based indexes avant and avant+1, so removing both
        ' brings the count back to where it started.
        client.PostBack("gridDestination$sel=" & avant, "gridDestination$sel=" & (avant + 1), "btnDelete=Retirer")
        Assert.Equal(avant, Count(client.LastHtml, "gridDestination$sel"))
    End Sub

    <Fact>
    Public Sub Wbs_AddRenameDeleteAndRefusals()
        ' enid=0 and id=0 open the dialog for a new entry under parent 4. Posting an empty code
        ' and an empty description shows both validation messages at once.
        Dim client = SiteClient.SignIn("jtremblay", "QUASATOR/wbsEdit.aspx?enid=0&id=0&parentid=4")
        client.PostBack("txtCode=", "txtNom=", "btnEnregistrer=Enregistrer")
        Assert.Contains("Vous devez entrer un code.", client.LastHtml)
        Assert.Contains("Vous devez entrer une description.", client.LastHtml)
        ' Un code trop long pour la base : le dialogue reste ouvert avec son message.
        client.PostBack("txtCode=" & New String("9"c, 60), "txtNom=Essai de WBS", "btnEnregistrer=Enregistrer")
        Assert.Contains("Un problème est survenu", WebUtility.HtmlDecode(client.LastHtml))
        Assert.DoesNotContain("closeFormTiny();</script>", client.LastHtml)
        ' A valid save writes closeFormTiny() to close the dialog.
        client.PostBack("txtCode=7", "txtNom=Essai de WBS", "btnEnregistrer=Enregistrer")
        Assert.Contains("closeFormTiny();", client.LastHtml)
        Dim wbs = SES.sqlWBS.loadDataTable(0).Rows.Cast(Of DataRow).Single(Function(r) r("nom").ToString() = "Essai de WBS")
        ' The stored code is the parent's code with the typed code added: code 7 under parent 4
        ' gives "3.7".
        Assert.Equal("3.7", wbs("codeWBS"))
        ' The dialog is reopened with the new row's id, so this save renames the row instead of
        ' creating one.
        client.GetPage("QUASATOR/wbsEdit.aspx?enid=0&id=" & wbs("id").ToString() & "&parentid=4")
        client.PostBack("txtNom=WBS renommé", "btnEnregistrer=Enregistrer")
        ' The list for id=1 must not show that label, while the full list shows the renamed entry.
        client.GetPage("wbs.aspx?id=1")
        Assert.DoesNotContain("Ingénierie", WebUtility.HtmlDecode(client.LastHtml))
        client.GetPage("wbs.aspx")
        Assert.Contains("WBS renommé", WebUtility.HtmlDecode(client.LastHtml))
        ' Deleting entry 1 is refused while it still has child WBS, and the Yes button is rendered
        ' disabled. Entry 3 instead warns about hours already booked against it.
        client.GetPage("wbsDelete.aspx?enid=0&id=1")
        Assert.Contains("Vous devez supprimer les WBS associés", WebUtility.HtmlDecode(client.LastHtml))
        Assert.Matches("name=""btnYes""[^>]*disabled", client.LastHtml)
        client.GetPage("wbsDelete.aspx?enid=0&id=3")
        Assert.Contains("Il y a des heures associées à ce WBS", WebUtility.HtmlDecode(client.LastHtml))
        client.GetPage("wbsDelete.aspx?enid=0&id=" & wbs("id").ToString())
        ' The new entry has no children and no hours, so Yes deletes it and closes the dialog.
        client.PostBack("btnYes=Oui")
        Assert.Contains("closeFormTiny();", client.LastHtml)
        client.GetPage("wbs.aspx")
        ' The Refresh postback reloads the list, so the deleted entry must be gone from it.
        client.PostBack("btnRefresh=Rafraîchir")
        Assert.DoesNotContain("WBS renommé", WebUtility.HtmlDecode(client.LastHtml))
    End Sub

    <Fact>
    Public Sub HeureGarledor_KeepsAnEditAfterSave()
        Dim client = SiteClient.SignIn("lroy", "heureGarledor.aspx")
        ' The cell is named by its full grid field name. It must keep 7.5 after the save, and
        ' again after a second save that changes nothing. It is parsed with InvariantCulture
        ' because the page renders it with a decimal point.
        client.PostBack("whdg$e2$col1=7.5", "btnSave=Enregistrer")
        Assert.Equal(7.5D, Decimal.Parse(client.FieldValue("whdg$e2$col1"), Globalization.CultureInfo.InvariantCulture))
        client.PostBack("btnSave=Enregistrer")
        Assert.Equal(7.5D, Decimal.Parse(client.FieldValue("whdg$e2$col1"), Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub HeureModele_DisciplineRefillsSubDisciplines()
        Dim client = SiteClient.SignIn("lroy", "heureModele.aspx")
        ' The discipline list opens on value 0.
        Assert.Matches("<option selected=""selected"" value=""0"">", client.LastHtml)
        Dim electrique = SES.Liste.Discipline().Rows.Cast(Of DataRow).First(Function(r) r("nom").ToString().StartsWith("Électri"))
        Dim sous = SES.Liste.SousDiscipline(CInt(electrique("id"))).Rows.Cast(Of DataRow).Last()
        ' Posting __EVENTTARGET with the list's full field name raises its change event, as an
        ' auto-postback would. The sub-discipline list is refilled, and the last sub-discipline of
        ' that discipline ends up selected.
        client.PostBack("ddDiscipline=" & electrique("id").ToString(), "__EVENTTARGET=" & client.FieldName("ddDiscipline"))
        Assert.Contains("<option selected=""selected"" value=""" & sous("id").ToString() & """>", client.LastHtml)
    End Sub

    <Fact>
    Public Sub Discipline_RefreshShowsARowAddedMeanwhile()
        Dim client = SiteClient.SignIn("lroy", "discipline.aspx")
        ' The rows are inserted straight into the database, so the open page can only learn of
        ' them through Refresh. The Finally block removes them even when the assertion fails.
        Dim sql As New clsSQL("127.0.0.1", "SES", "SES_APP", "SES2026PWD")
        sql.Command_Execute("INSERT INTO WP.Discipline (id, nom_FR, actif) VALUES (99, N'Discipline ajoutée', 1)")
        ' Une sous-discipline active sous une discipline inactive ne bloque pas la grille.
        sql.Command_Execute("INSERT INTO WP.Discipline (id, nom_FR, actif) VALUES (98, N'Discipline inactive', 0)")
        ' An active sub-discipline under an inactive discipline must not stop the grid from
        ' rendering.
        sql.Command_Execute("INSERT INTO WP.SousDiscipline (id, ref_Discipline_id, nom_FR, actif) VALUES (98, 98, N'Sous-discipline orpheline', 1)")
        Try
            client.PostBack("btnRefresh=Rafraîchir")
            Assert.Contains("Discipline ajoutée", WebUtility.HtmlDecode(client.LastHtml))
        Finally
            sql.Command_Execute("DELETE FROM WP.SousDiscipline WHERE id=98")
            sql.Command_Execute("DELETE FROM WP.Discipline WHERE id IN (98, 99)")
        End Try
    End Sub

    <Fact>
    Public Sub DisciplineDialogs_EditSavesAndDeleteWarnsOfHours()
        ' The edit is checked by reading it back through the data layer, not through the page.
        Dim client = SiteClient.SignIn("jtremblay", "disciplineEdit.aspx?id=4&parentid=0")
        client.PostBack("txtCode=3", "txtNom=Surveillance modifiée", "btnEnregistrer=Enregistrer")
        Assert.Contains("closeFormTiny();", client.LastHtml)
        Assert.Equal("Surveillance modifiée", SES.sqlWBS.loadDataClass(4, 0, 0).Nom)
        ' Discipline 3 has hours booked against it, so its delete dialog opens with a warning.
        client.GetPage("disciplineDelete.aspx?enid=0&id=3")
        Assert.Contains("Avertissement - Il y a des heures", WebUtility.HtmlDecode(client.LastHtml))
    End Sub

    <Fact>
    Public Sub SimplePages_Open()
        ' These pages only have to render a form at their own path, without a redirect.
        Dim client = SiteClient.SignIn("lroy", "taux.aspx")
        Assert.Equal("/taux.aspx", client.LastUrl.AbsolutePath)
        Assert.Contains("<form", client.LastHtml)
        client.GetPage("QUASATOR/Form1.aspx")
        Assert.Equal("/QUASATOR/Form1.aspx", client.LastUrl.AbsolutePath)
        Assert.Contains("<form", client.LastHtml)
    End Sub

    <Fact>
    Public Sub Stats_ShowsBothCookiesDecrypted()
        Dim client = SiteClient.SignIn("lroy", "stats.aspx")
        ' The stats page prints a value read from each cookie. Seeing the user name in both lines
        ' shows that both cookies were decrypted.
        Assert.Contains("Username: lroy", client.LastHtml)
        Assert.Contains("Name: lroy", client.LastHtml)
    End Sub

    <Fact>
    Public Sub Logoff_SignsOut()
        Dim client = SiteClient.SignIn("lroy")
        client.GetPage("logoff.aspx")
        ' After logoff.aspx, the container no longer holds the .SESAUTH cookie for the site.
        Assert.Null(client.Cookies.GetCookies(New Uri(SiteClient.Site))(".SESAUTH"))
    End Sub

    <Fact>
    Public Sub ErrorPage_LogsAndMails()
        ' Both files sit under Root. Their sizes before the request mark where the new output
        ' begins.
        Dim logFile = Path.Combine(Root, "002_SES", "src", "App_Data", "ErrorLog.txt")
        Dim mailFile = Path.Combine(Root, ".run", "mail.log")
        ' The error log may not exist yet, so its starting size counts as 0. FileInfo.Length
        ' throws if the mail log is missing, so that file must already exist.
        Dim logAvant = If(File.Exists(logFile), New FileInfo(logFile).Length, 0)
        Dim mailAvant = New FileInfo(mailFile).Length
        ' A non-numeric id makes the edit page fail. The request then ends on the error page,
        ' which names the path that failed.
        Dim client = SiteClient.SignIn("lroy", "QUASATOR/wbsEdit.aspx?id=abc")
        Assert.Contains("Oups! Un problème est survenu", WebUtility.HtmlDecode(client.LastHtml))
        Assert.Contains("Application : /QUASATOR/wbsEdit.aspx", WebUtility.HtmlDecode(client.LastHtml))
        Assert.True(New FileInfo(logFile).Length > logAvant)
        ' Only the text past the old length is searched, so an older mail with the same subject
        ' cannot make this pass.
        Assert.Contains("Subject: Bug - SES", File.ReadAllText(mailFile).Substring(CInt(mailAvant)))
        Dim sql As New clsSQL("127.0.0.1", "SES", "SES_APP", "SES2026PWD")
        ' The same mail must also be recorded in the mail table.
        Assert.True(sql.Command_ExecuteReturn("SELECT count(id) FROM SES.SES_Courriel WHERE msgSujet=N'Bug - SES'") > 0)
    End Sub

    <Fact>
    Public Sub WebAppStyle_ShowsTheTemplateAroundItsPage()
        Dim client As New SiteClient()
        ' A plain client with no sign-in opens the page of a second application on another port.
        client.GetPage("http://127.0.0.1:8082/default.aspx")
        Assert.Contains("Page d'exemple", client.LastHtml)
        Assert.Contains("WebExplorerBar1", client.LastHtml)
    End Sub

    Private Shared Function Count(html As String, name As String) As Integer
        ' The number of name attributes ending in "$" followed by the given name. The name is
        ' escaped, so the "$" inside "gridDestination$sel" is matched literally.
        Return System.Text.RegularExpressions.Regex.Matches(html, "name=""[^""]*\$" & System.Text.RegularExpressions.Regex.Escape(name) & """").Count
    End Function

End Class
