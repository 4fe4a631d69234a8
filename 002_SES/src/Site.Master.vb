' Master page that, on each load, shows the signed-in employee's name, a password-expiry notice
' and a side menu whose groups are shown or highlighted from the clsSessionSES object kept in
' Session("SESINFO"). The employee is fetched through clsPageCYLAVEL.getUserCYLAVEL and cached in
' a field for the rest of the request. Content pages set the selected menu in that session object
' during their own Load, which ASP.NET runs before this master's Load, so setMenu sees their
' choice.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Site
    Inherits System.Web.UI.MasterPage

    ''' <summary>
    ''' Cached employee; stays Nothing until UserCYLAVEL is first read.
    ''' </summary>
    Private _UserCYLAVEL As Usager.Employe
    Public ReadOnly Property UserCYLAVEL() As Usager.Employe
        Get
            ' The session lookup happens only on the first read, and later reads in the same page
            ' instance return the cached object.
            If (_UserCYLAVEL Is Nothing) Then _UserCYLAVEL = clsPageCYLAVEL.getUserCYLAVEL(Session)
            Return _UserCYLAVEL
        End Get
    End Property
    Sub setAssignePasswordInfo()
        ' One day or less, including zero or a negative count, uses the singular "jour" in red; 2
        ' to 7 uses "jours" in red; above 7 uses white. For example, 5 gives a red "5 jours" and
        ' 30 gives a white "30 jours".
        If Me.UserCYLAVEL.loginExpireJours <= 1 Then
            Me.lblPassword.Text = String.Format("Votre mot de passe expire dans  <FONT SIZE='2' COLOR='red' > <b>{0} jour</b> </FONT> ({1})", Me.UserCYLAVEL.loginExpireJours.ToString, Me.UserCYLAVEL.loginExpireDate.ToString("yyyy-MM-dd HH:mm"))
        ElseIf Me.UserCYLAVEL.loginExpireJours <= 7 Then
            Me.lblPassword.Text = String.Format("Votre mot de passe expire dans  <FONT SIZE='2' COLOR='red' > <b>{0} jours</b> </FONT> ({1})", Me.UserCYLAVEL.loginExpireJours.ToString, Me.UserCYLAVEL.loginExpireDate.ToString("yyyy-MM-dd HH:mm"))
        Else
            Me.lblPassword.Text = String.Format("Votre mot de passe expire dans <FONT SIZE='2' COLOR='white' > <b>{0} jours</b> </FONT> ({1})", Me.UserCYLAVEL.loginExpireJours.ToString, Me.UserCYLAVEL.loginExpireDate.ToString("yyyy-MM-dd HH:mm"))
        End If

    End Sub
    Sub setMenu()
        ' With no session info, all six groups are hidden.
        If Session("SESINFO") Is Nothing Then
            Me.WebExplorerBar1.Groups(clsSessionSES.menuSES.Parametre).Visible = False
            Me.WebExplorerBar1.Groups(clsSessionSES.menuSES.WBS).Visible = False
            Me.WebExplorerBar1.Groups(clsSessionSES.menuSES.Taux).Visible = False
            Me.WebExplorerBar1.Groups(clsSessionSES.menuSES.Heure).Visible = False
            Me.WebExplorerBar1.Groups(clsSessionSES.menuSES.Rapport).Visible = False
            Me.WebExplorerBar1.Groups(clsSessionSES.menuSES.Administrateur).Visible = False
        Else
            Dim menu As clsSessionSES = Session("SESINFO")
            ' Groups are indexed by the menuSES value, so the enum values must match the group
            ' positions in the explorer bar.
            WebExplorerBar1.Groups(clsSessionSES.menuSES.Parametre).Visible = menu.isEnabledParametre
            WebExplorerBar1.Groups(clsSessionSES.menuSES.WBS).Visible = menu.isEnabledWBS
            WebExplorerBar1.Groups(clsSessionSES.menuSES.Taux).Visible = menu.isEnabledTaux
            WebExplorerBar1.Groups(clsSessionSES.menuSES.Heure).Visible = menu.isEnabledHeure
            WebExplorerBar1.Groups(clsSessionSES.menuSES.Rapport).Visible = menu.isEnabledRapport
            ' Report and administrator groups hold sub-items, so the group is expanded and left
            ' unselected, and the item at the index given by selectedMenuRapport or
            ' selectedMenuAdministrateur is selected instead.
            If menu.selectedMenu = clsSessionSES.menuSES.Rapport Or menu.selectedMenu = clsSessionSES.menuSES.Administrateur Then
                WebExplorerBar1.Groups(menu.selectedMenu).Expanded = True
                WebExplorerBar1.Groups(menu.selectedMenu).Selected = False
                WebExplorerBar1.Groups(menu.selectedMenu).Items(If(menu.selectedMenu = clsSessionSES.menuSES.Rapport, CInt(menu.selectedMenuRapport), CInt(menu.selectedMenuAdministrateur))).Selected = True
            Else
                ' Other groups are highlighted as a whole.
                WebExplorerBar1.Groups(menu.selectedMenu).Selected = True
            End If

        End If
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The name is HTML-encoded because the label renders its text as markup.
        Me.lblEmploye.Text = Server.HtmlEncode(Me.UserCYLAVEL.FullName)
        Me.setAssignePasswordInfo()
        Me.setMenu()

        ' The title colour is set only on the first request, not on postbacks.
        If Not Page.IsPostBack Then
            Me.lblTitle.ForeColor = Drawing.Color.White

        End If
    End Sub

End Class
