''' <summary>
''' Base des pages de l'application : donne l'employé connecté, lu comme Site.UserCYLAVEL le lit.
''' </summary>
Public Class clsPageCYLAVEL
    Inherits System.Web.UI.Page

    Private _UserCYLAVEL As Usager.Employe

    Public ReadOnly Property UserCYLAVEL() As Usager.Employe
        Get
            If (_UserCYLAVEL Is Nothing) Then
                _UserCYLAVEL = CType(Session("USERCWP"), Usager.Employe)
                If _UserCYLAVEL Is Nothing AndAlso IsNothing(Session("USERNAME")) = False Then
                    _UserCYLAVEL = Usager.Employe.fillData(Session("USERNAME").ToString)
                    Me.Session.Add("USERCWP", _UserCYLAVEL)
                End If
            End If
            Return _UserCYLAVEL
        End Get
    End Property

End Class
