Imports Microsoft.VisualBasic
Imports System
Namespace SES

    ''' <summary>
    ''' Header of one proposal, held as plain properties with no validation. A new instance has
    ''' every ID at 0, every text empty and every percentage at 0.
    ''' </summary>
    Public Class objEntete

#Region " Déclaration des variables "

        ''' <summary>
        ''' Holds the header's own ID; 0 until a caller assigns one. The class has no other marker,
        ''' so a caller can tell whether an ID was set only by comparing it with 0.
        ''' </summary>
        Private m_id As Integer = 0
        ''' <summary>
        ''' Kept apart from m_projNo, m_projTitre and m_projChargerProjet. Setting any one of them
        ''' changes only that field, so the caller must keep the project fields consistent with each
        ''' other.
        ''' </summary>
        Private m_projID As Integer = 0
        ''' <summary>
        ''' Text fields start as empty strings, not Nothing, so string methods on a fresh instance's
        ''' getters do not fail. The setters accept Nothing, though, so after a set that guarantee
        ''' no longer holds.
        ''' </summary>
        Private m_projNo As String = ""
        Private m_projTitre As String = ""
        Private m_projChargerProjet As String = ""
        ''' <summary>
        ''' The client name and contact are free text stored as given, with no link to any client ID
        ''' in this class.
        ''' </summary>
        Private m_clientNom As String = ""
        Private m_clientContact As String = ""
        Private m_code As String = ""
        Private m_titre As String = ""
        Private m_description As String = ""
        ''' <summary>
        ''' Text like the other string fields: a number-like value such as "007" keeps its leading
        ''' zeros because it is never converted.
        ''' </summary>
        Private m_empNo As String = ""
        ''' <summary>
        ''' Integer IDs cannot be Nothing, so 0 is the only value that can mean none assigned.
        ''' </summary>
        Private m_bureauID As Integer = 0
        ''' <summary>
        ''' Like m_bureauID, these lookup IDs are never checked against anything, so an ID that
        ''' matches no record is stored without complaint.
        ''' </summary>
        Private m_etapeID As Integer = 0
        Private m_statutID As Integer = 0
        Private m_sorteItemID As Integer = 0
        Private m_tauxID As Integer = 0
        Private m_langueID As Integer = 0
        ''' <summary>
        ''' Stored as given, with no range check. Tools.getEscompteTaux divides by 100, so it
        ''' expects whole percentage numbers such as 10, not 0.10. At 0 it returns the rate
        ''' unchanged.
        ''' </summary>
        Private m_pourcEscompte As Decimal = 0
        ''' <summary>
        ''' The other percentages are stored like m_pourcEscompte, as whatever Decimal the caller
        ''' sets. Decimal keeps values such as 12.5 or 0.1 exact, with no binary rounding.
        ''' </summary>
        Private m_pourcImprevue As Decimal = 0
        Private m_pourcMajDepense As Decimal = 0
        Private m_pourcMajSousTraitant As Decimal = 0
        ''' <summary>
        ''' Now.Date is read when the object is created, so both dates hold that day's local date at
        ''' midnight, not the date the header is saved.
        ''' </summary>
        Private m_dateProposition As DateTime = Now.Date
        Private m_creationDate As DateTime = Now.Date
        ''' <summary>
        ''' Unlike the two dates, this gets no automatic value and stays empty until a caller sets
        ''' it.
        ''' </summary>
        Private m_creationPar As String = ""

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Each property is a plain pass-through to its field: the getter returns the field and the
        ''' setter stores the value unchanged, so negative IDs, Nothing strings and out-of-range
        ''' percentages are all kept.
        ''' </summary>
        Public Property ID() As Integer
            Get
                Return m_id
            End Get
            Set(ByVal Value As Integer)
                m_id = Value
            End Set
        End Property
        Public Property ProjID() As Integer
            Get
                Return m_projID
            End Get
            Set(ByVal Value As Integer)
                m_projID = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns whatever was last set, including Nothing, so callers that expect text should not
        ''' assume a non-null string once a setter has run.
        ''' </summary>
        Public Property ProjNo() As String
            Get
                Return m_projNo
            End Get
            Set(ByVal Value As String)
                m_projNo = Value
            End Set
        End Property
        Public Property ProjTitre() As String
            Get
                Return m_projTitre
            End Get
            Set(ByVal Value As String)
                m_projTitre = Value
            End Set
        End Property
        Public Property ProjChargerProjet() As String
            Get
                Return m_projChargerProjet
            End Get
            Set(ByVal Value As String)
                m_projChargerProjet = Value
            End Set
        End Property
        Public Property ClientNom() As String
            Get
                Return m_clientNom
            End Get
            Set(ByVal Value As String)
                m_clientNom = Value
            End Set
        End Property
        Public Property ClientContact() As String
            Get
                Return m_clientContact
            End Get
            Set(ByVal Value As String)
                m_clientContact = Value
            End Set
        End Property
        Public Property Code() As String
            Get
                Return m_code
            End Get
            Set(ByVal Value As String)
                m_code = Value
            End Set
        End Property
        Public Property Titre() As String
            Get
                Return m_titre
            End Get
            Set(ByVal Value As String)
                m_titre = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return m_description
            End Get
            Set(ByVal Value As String)
                m_description = Value
            End Set
        End Property
        Public Property EmpNo() As String
            Get
                Return m_empNo
            End Get
            Set(ByVal Value As String)
                m_empNo = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns 0 on a new instance; see m_bureauID for why 0 stands for no value.
        ''' </summary>
        Public Property BureauID() As Integer
            Get
                Return m_bureauID
            End Get
            Set(ByVal Value As Integer)
                m_bureauID = Value
            End Set
        End Property
        Public Property EtapeID() As Integer
            Get
                Return m_etapeID
            End Get
            Set(ByVal Value As Integer)
                m_etapeID = Value
            End Set
        End Property
        Public Property StatutID() As Integer
            Get
                Return m_statutID
            End Get
            Set(ByVal Value As Integer)
                m_statutID = Value
            End Set
        End Property
        Public Property SorteItemID() As Integer
            Get
                Return m_sorteItemID
            End Get
            Set(ByVal Value As Integer)
                m_sorteItemID = Value
            End Set
        End Property
        Public Property TauxID() As Integer
            Get
                Return m_tauxID
            End Get
            Set(ByVal Value As Integer)
                m_tauxID = Value
            End Set
        End Property
        Public Property LangueID() As Integer
            Get
                Return m_langueID
            End Get
            Set(ByVal Value As Integer)
                m_langueID = Value
            End Set
        End Property
        ''' <summary>
        ''' Round-trips exactly: setting 12.5 makes the getter return 12.5, with no scaling or
        ''' rounding by this class.
        ''' </summary>
        Public Property PourcEscompte() As Decimal
            Get
                Return m_pourcEscompte
            End Get
            Set(ByVal Value As Decimal)
                m_pourcEscompte = Value
            End Set
        End Property
        Public Property PourcImprevue() As Decimal
            Get
                Return m_pourcImprevue
            End Get
            Set(ByVal Value As Decimal)
                m_pourcImprevue = Value
            End Set
        End Property
        Public Property PourcMajDepense() As Decimal
            Get
                Return m_pourcMajDepense
            End Get
            Set(ByVal Value As Decimal)
                m_pourcMajDepense = Value
            End Set
        End Property
        Public Property PourcMajSousTraitant() As Decimal
            Get
                Return m_pourcMajSousTraitant
            End Get
            Set(ByVal Value As Decimal)
                m_pourcMajSousTraitant = Value
            End Set
        End Property
        ''' <summary>
        ''' The setter keeps any time part it is given, so a value with 14:30 stays 14:30, while the
        ''' default holds midnight. Comparing this with CreationDate can then differ by hours even
        ''' when the day is the same.
        ''' </summary>
        Public Property DateProposition() As DateTime
            Get
                Return m_dateProposition
            End Get
            Set(ByVal Value As DateTime)
                m_dateProposition = Value
            End Set
        End Property
        ''' <summary>
        ''' Settable, so a caller filling the object from stored data can replace the
        ''' construction-day default with the original creation date.
        ''' </summary>
        Public Property CreationDate() As DateTime
            Get
                Return m_creationDate
            End Get
            Set(ByVal Value As DateTime)
                m_creationDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Only a caller fills this; nothing in the class records who created the header.
        ''' </summary>
        Public Property CreationPar() As String
            Get
                Return m_creationPar
            End Get
            Set(ByVal Value As String)
                m_creationPar = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
