' Declares the pig marking-code attribution letter as an archived breeding mailing for a Cheptel.
' It rebuilds the Cheptel from the edit-history entry, and its overrides return constants: a code,
' a title, a document type, a year range limited to 2009 and the Quarelia breeding service.
Imports Lordaren.Facturation
Imports Lordaren.Elevage.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions

Namespace Global.Lordaren.Elevage.Editions.Publipostages.Quarelia

	''' <summary>Attribution de l'indicatif de marquage porcin en Quarelia.</summary>
    Public NotInheritable Class PorcinAttributionMarquageQuarelia
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Constructeurs"

        ''' <summary>
        ''' Calls the year constructor with a fixed year of 1950.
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
        ''' A null entry raises ArgumentNullException. A non-EditHistoElevage entry raises
        ''' InvalidCastException through DirectCast. Otherwise the entry's LinkedCheptel is
        ''' returned.
        ''' </summary>
        Protected Overrides Function LoadEntity(ByVal edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, EditHistoElevage).LinkedCheptel
        End Function

        ''' <summary>
        ''' No other class in this folder returns this code.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 22901
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Porcs - Attribution Indicatif Marquage Porcin"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                ' The only class in this folder that returns DiversPorcin.
                Return TypeDocEdit.DiversPorcin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' Both bounds are 2009.
                Return Annee.GetAnnees(2009, 2009)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                ' Same organism code as every other mailing here.
                Return QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region


    End Class

End Namespace
