' Holds one security right of an employee: its ID and description, the project it targets, and
' seven Boolean flags, one per system. Employe.fillData builds one Droit per security row read for
' the employee. Employe.findIsDroitActif later looks the list up by droitID alone.
Namespace Usager
Public Class Droit
    Private m_droitID As Integer
    Private m_droitNom As String
    Private m_projID As Integer                    ' spécifie le projet (lorsque != 0) auquel le droit s'applique
    ''' <summary>
    ''' Employe.fillData sets each of these seven flags through getUserDroit. A flag is True when
    ''' the right's project is marked excluded for that system; otherwise it takes the employee's
    ''' own flag for that system.
    ''' </summary>
    Private m_projQuartesien As Boolean
    Private m_projDefiClient As Boolean
    Private m_projInfopro As Boolean
    Private m_projSAP As Boolean
    Private m_projArchive As Boolean
    Private m_projEntreTemps As Boolean
    Private m_projReseaux As Boolean

    ''' <summary>
    ''' findIsDroitActif compares only this value, so the description and flags play no part in that
    ''' lookup.
    ''' </summary>
    Public Property droitID() As Integer
        Get
            Return m_droitID
        End Get
        Set(value As Integer)
            m_droitID = value
        End Set
    End Property
    Public Property droitNom() As String
        Get
            Return m_droitNom
        End Get
        Set(value As String)
            m_droitNom = value
        End Set
    End Property
    Public Property projID() As Integer
        Get
            Return m_projID
        End Get
        Set(value As Integer)
            m_projID = value
        End Set
    End Property
    Public Property projQuartesien() As Boolean
        Get
            Return m_projQuartesien
        End Get
        Set(value As Boolean)
            m_projQuartesien = value
        End Set
    End Property
    Public Property projDefiClient() As Boolean
        Get
            Return m_projDefiClient
        End Get
        Set(value As Boolean)
            m_projDefiClient = value
        End Set
    End Property
    Public Property projInfopro() As Boolean
        Get
            Return m_projInfopro
        End Get
        Set(value As Boolean)
            m_projInfopro = value
        End Set
    End Property
    Public Property projSAP() As Boolean
        Get
            Return m_projSAP
        End Get
        Set(value As Boolean)
            m_projSAP = value
        End Set
    End Property
    Public Property projArchive() As Boolean
        Get
            Return m_projArchive
        End Get
        Set(value As Boolean)
            m_projArchive = value
        End Set
    End Property
    Public Property projEntreTemps() As Boolean
        Get
            Return m_projEntreTemps
        End Get
        Set(value As Boolean)
            m_projEntreTemps = value
        End Set
    End Property
    Public Property projReseaux() As Boolean
        Get
            Return m_projReseaux
        End Get
        Set(value As Boolean)
            m_projReseaux = value
        End Set
    End Property

    ''' <summary>
    ''' These defaults describe a right with no project and every flag off. fillData keeps them for
    ''' rows whose description is blank, after setting only the ID and description.
    ''' </summary>
    Public Sub New()
        Me.droitID = 0
        Me.droitNom = ""
        Me.projID = 0
        Me.projQuartesien = False
        Me.projDefiClient = False
        Me.projInfopro = False
        Me.projSAP = False
        Me.projArchive = False
        Me.projEntreTemps = False
        Me.projReseaux = False
    End Sub
End Class
End Namespace
