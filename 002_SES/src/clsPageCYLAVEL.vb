''' <summary>
''' Base des pages de l'application : donne l'employé connecté, lu comme Site.UserCYLAVEL le lit.
''' </summary>
Public Class clsPageCYLAVEL
    Inherits System.Web.UI.Page

    Private _UserCYLAVEL As Usager.Employe

    Public ReadOnly Property UserCYLAVEL() As Usager.Employe
        Get
            If (_UserCYLAVEL Is Nothing) Then _UserCYLAVEL = getUserCYLAVEL(Session)
            Return _UserCYLAVEL
        End Get
    End Property

    ''' <summary>
    ''' L'employé gardé en session sous USERCWP, sinon lu pour USERNAME et gardé ; Site.UserCYLAVEL
    ''' le lit aussi.
    ''' </summary>
    Public Shared Function getUserCYLAVEL(ByVal session As HttpSessionState) As Usager.Employe
        Dim user As Usager.Employe = CType(session("USERCWP"), Usager.Employe)
        If user Is Nothing AndAlso IsNothing(session("USERNAME")) = False Then
            user = Usager.Employe.fillData(session("USERNAME").ToString)
            session.Add("USERCWP", user)
        End If
        Return user
    End Function

End Class
