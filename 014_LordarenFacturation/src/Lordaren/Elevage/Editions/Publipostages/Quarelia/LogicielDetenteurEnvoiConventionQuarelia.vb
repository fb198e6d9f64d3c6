' Declares an archived breeding mailing for a Cheptel, built on ElevageBaseArchivePublipostage. It
' reloads its Cheptel from an edit-history entry and otherwise only exposes fixed metadata: a
' model code, a title, a document type, a year range limited to 2009 and the Quarelia breeding
' service as organism.
Imports Lordaren.Facturation
Imports GallaTor.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions
Imports Lordaren.Elevage.Objets.Belterex

Namespace Global.Lordaren.Elevage.Editions.Publipostages.Quarelia

	''' <summary>Envoi de convention Quarelia.</summary>
    Public NotInheritable Class LogicielDetenteurEnvoiConventionQuarelia
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Constructeurs"

        ''' <summary>
        ''' Chains to the year constructor with a fixed year of 1950.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> _
        Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)
        End Sub

#End Region

#Region "Edition"

        ''' <summary>
        ''' A null entry is rejected first. Any entry that is not an EditHistoElevage makes
        ''' DirectCast throw InvalidCastException. The result is the entry's LinkedCheptel.
        ''' </summary>
        Protected Overrides Function LoadEntity(ByVal edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, EditHistoElevage).LinkedCheptel
        End Function

        ''' <summary>
        ''' Fixed code. Each publipostage class in this folder returns a different value.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 20904
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Bovins - Courrier d'adhésion notification PFO"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.DiversBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' Both bounds are 2009, so the range holds only that year.
                Return Annee.GetAnnees(2009, 2009)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                ' Taken from QuareliaGlobals, like every other mailing in this folder.
                Return QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region


    End Class

End Namespace
