' Declares the pig equipment order form as an archived breeding mailing for a Cheptel. The Cheptel
' is loaded from the edit-history entry, and the overrides return fixed values: a code, a title, a
' document type, a year range limited to 2009 and the Quarelia breeding service.
Imports Lordaren.Facturation
Imports Lordaren.Elevage.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions
Imports Lordaren.Elevage.Objets.Sante

Namespace Global.Lordaren.Elevage.Editions.Publipostages.Quarelia

	''' <summary>Bon de commande porcin en Quarelia.</summary>
    Public NotInheritable Class PorcinBonCommandeEleveur
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Constructeurs"

        ''' <summary>
        ''' Routes to the year constructor with a fixed year of 1950.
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
        ''' Null is rejected with ArgumentNullException. An entry of any other type than
        ''' EditHistoElevage makes DirectCast throw InvalidCastException. Otherwise the entry's
        ''' LinkedCheptel is returned.
        ''' </summary>
        Protected Overrides Function LoadEntity(ByVal edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, EditHistoElevage).LinkedCheptel
        End Function

        ''' <summary>
        ''' Distinct from the code of every other class in this folder.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 22001
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Porcs - Bon de commande matériel"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                ' The only class in this folder that returns BonCommandePorcin.
                Return TypeDocEdit.BonCommandePorcin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' Start and end of the range are both 2009.
                Return Annee.GetAnnees(2009, 2009)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                ' Taken from QuareliaGlobals, like the other Quarelia mailings.
                Return QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region

    End Class

End Namespace
