' Builds a one-year, single-group mailing of invoices on a Grp_LettreAbandonCvo group. It shares
' its add, remove and LoadEntity plumbing with the other Facture mailings in this folder. The
' filter differs: it keeps invoices with a withdrawn CVO, and adds an extra condition for
' campaigns before 2010.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.GroupeDocuments

Namespace Editions.Publipostages.FenbeLor

    Public NotInheritable Class LettreAbandonCvo
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)

#Region " Surcharges "
        ''' <summary> Constructeur par défaut </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            ' Chains to the main constructor with a fixed Annee(1950); the Obsolete attribute
            ' makes any direct call raise a compiler warning.
            Me.New(New Annee(1950))
        End Sub
#End Region
#Region " Constructeur "
        ''' <summary> Constructeur </summary>
        ''' <param name="annee">Année du document</param>
        Public Sub New(annee As Annee)
            MyBase.New(New Grp_LettreAbandonCvo(annee))
        End Sub
        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                Return True
            End Get
        End Property
#End Region

#Region " Gestion de la facture liée "
        Protected Overloads Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Returns the invoice linked to the history record; DirectCast throws
            ' InvalidCastException for any record that is not an EditHistoFact.
            Return DirectCast(edit, EditHistoFact).LinkedFacture
        End Function
#End Region

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

#Region " Règles de gestion "
        Public Overloads Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            MyBase.InternalAjouterElement(entity)
        End Sub
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            End If

            ' Both HasComplementCotisation and HasCvoRetiree must be True; if either is False, the
            ' method returns at once without reaching the base check.
            If Not entity.HasComplementCotisation Then Return False
            If Not entity.HasCvoRetiree Then Return False
            ' Si campagne inférieur à 2010 et facture avec cvo, on n'imprime la lettre d'abandon cvo que s'il y a un titre p. avant 2010
            If entity.Campagne < 2010 AndAlso entity.HasCvo AndAlso Not (entity.HasTitre And entity.AnneeTitre = 2009) Then Return False

            ' The year is matched on Notation2Chiffres. After that, invoices already flagged
            ' HasEditionLettreAbandonCvo are dropped, so an invoice qualifies only until that flag
            ' is set.
            If entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then Return False
            If entity.HasEditionLettreAbandonCvo Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
        Public Overloads Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            MyBase.InternalSupprimerElement(entity)
        End Sub
#End Region

    End Class

End Namespace
