' Declares the GT variant of the sheep/goat order form as an archived breeding mailing for a
' Cheptel. The Cheptel is recovered from the edit-history entry, and the remaining overrides
' return constants: a code, a title, a document type, a year range limited to 2009 and the
' Quarelia breeding service.
Imports Lordaren.Facturation
Imports Lordaren.Elevage.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions
Imports Lordaren.Elevage.Objets.Sante

Namespace Global.Lordaren.Elevage.Editions.Publipostages.Quarelia

	''' <summary>Bon de commande Ovins/Caprins en Quarelia.</summary>
    Public NotInheritable Class OvinCaprinBonCommandeGT
        Inherits ElevageBaseArchivePublipostage(Of Objets.Belterex.Cheptel)

#Region "Constructeurs"

        ''' <summary>
        ''' Delegates to the year constructor with a fixed year of 1950.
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
        ''' Rejects a null entry. DirectCast throws InvalidCastException for any entry that is not
        ''' an EditHistoElevage, and otherwise the entry's LinkedCheptel is returned.
        ''' </summary>
        Protected Overrides Function LoadEntity(ByVal edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Belterex.Cheptel
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return DirectCast(edit, EditHistoElevage).LinkedCheptel
        End Function

        ''' <summary>
        ''' This value is what tells GT apart from the BS, I2 and PT forms, since their document
        ''' types are the same.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 21003
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Bon de commande (GT)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.BonCommandeOvinCaprin
            End Get
        End Property

        ''' <summary>
        ''' Start and end of the range are both 2009, so only that year is offered.
        ''' </summary>
        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                Return Annee.GetAnnees(2009, 2009)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                ' Same organism code as the other mailings in this folder.
                Return QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region


    End Class

End Namespace
