' Provides the shared behaviour of the bovine sign mail-merge editions: subclasses supply only a
' document group and descriptive properties, while this class restricts editing to the one-off
' mode and builds output file names. Animals enter the merge one at a time through AjouterElement
' and SupprimerElement. Both check a set of bovine identifiers before forwarding to the base item
' list, so the set and the list must change together, and ClearItems empties both. The
' historized-edition hooks throw because this edition keeps no history to reload or update.
Imports System.Drawing
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Publipostages

    Public MustInherit Class PanneauBovinBasePublipostage
        Inherits BaseOfficeInteropMonoGroupPublipostage(Of BovinPresente)
        Implements IEditionPonctuelle(Of BovinPresente)
        ''' <summary>
        ''' Holds the identifiers of the bovines now in the base item list, so duplicates are
        ''' detected by IdBovin rather than by object reference.
        ''' </summary>
        Private _DicBovins As New HashSet(Of Int32)
        Private _Selected As Boolean = False

        Protected Sub New(ByVal uniqueGroup As GroupeDocuments.GrpBaseManifElevageBovin)
            MyBase.New(uniqueGroup)
        End Sub

#Region "Propriétés spécifiques de l'édition"

        Public MustOverride ReadOnly Property FormatPapier() As String

        Public MustOverride ReadOnly Property TypeImpression() As String

        Public MustOverride ReadOnly Property ImageExemple() As Bitmap

        Public MustOverride ReadOnly Property RacesPossibles() As String

        Public MustOverride ReadOnly Property CategoriesPossibles() As String

#End Region

#Region "Propriétés métier surchargées"

        ''' <summary>
        ''' Only one-off editing is enabled. Mass editing, reminders, reply tracking and document
        ''' choice are switched off and sealed, so a derived sign cannot turn them back on.
        ''' </summary>
        Public NotOverridable Overrides ReadOnly Property CanEditMasse() As Boolean
            Get
                Return False
            End Get
        End Property

        Public NotOverridable Overrides ReadOnly Property CanEditPonctuelle() As Boolean
            Get
                Return True
            End Get
        End Property

        Public NotOverridable Overrides ReadOnly Property CanEditRelance() As Boolean
            Get
                Return False
            End Get
        End Property

        Public NotOverridable Overrides ReadOnly Property CanSuiviReponse() As Boolean
            Get
                Return False
            End Get
        End Property

        Protected NotOverridable Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return False
            End Get
        End Property

#End Region

#Region "Implémentation des méthodes "

        ''' <summary>
        ''' Both historized-edition hooks throw NotSupportedException, so no code path that reloads
        ''' or updates a stored edition may reach this class.
        ''' </summary>
        Protected NotOverridable Overrides Function LoadEntity(ByVal edit As IEditHisto) As BovinPresente
            Throw New NotSupportedException("Les éditions relatives aux panneaux des manifestations d'élevage ne prennent pas en charge les éditions historisées.")
        End Function

        Protected NotOverridable Overrides Function UpdateEditToDatabase(ByVal edit As IEditHistoView) As Boolean
            Throw New NotSupportedException("Les éditions relatives aux panneaux des manifestations d'élevage ne prennent pas en charge les éditions historisées.")
        End Function

        Protected Overrides Function SaveFileName(ByVal item As BovinPresente) As String
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If
            ' Missing parts get fallbacks so a name is always produced; e.g. with no holding
            ' number, no bovine number and IdBovin 42 the result is "Cheptel_Non_Connu - Bovin
            ' ID=42".
            Dim stCheptel As String = If(item.NumeroCheptelDetenteur Is Nothing, "Cheptel_Non_Connu", item.NumeroCheptelDetenteur.Numero)
            Dim stBovin As String = If(item.NumeroBovin Is Nothing, "Bovin ID={0}".ToFormatInvariant(item.IdBovin), item.NumeroBovinComplet)
            Return "{0} - {1}".ToFormatInvariant(stCheptel, stBovin)
        End Function

        Protected Overrides Function SaveFileWordExtension(ByVal item As BovinPresente) As String
            Return "doc"
        End Function

        ''' <summary>
        ''' Because this method Shadows rather than overrides, the identifier set is reset only when
        ''' the call goes through a reference typed as this class or a subclass. A call through the
        ''' base type clears the list but leaves the set.
        ''' </summary>
        Public Shadows Sub ClearItems()
            MyBase.ClearItems()
            _DicBovins = New HashSet(Of Int32)
        End Sub

        Public Sub AjouterElement(ByVal entity As BovinPresente) Implements IEditionPonctuelle(Of BovinPresente).AjouterElement
            If entity Is Nothing Then
                Exit Sub
            End If
            ' An animal already present, even as another instance with the same IdBovin, is
            ' ignored, so adding it twice yields one sign.
            If _DicBovins.Contains(entity.IdBovin) Then
                Exit Sub
            End If
            ' The base list is updated before the set. If the base call throws, the identifier is
            ' not recorded and the animal can be added again.
            MyBase.InternalAjouterElement(entity)
            _DicBovins.Add(entity.IdBovin)
        End Sub

        Public Sub SupprimerElement(ByVal entity As BovinPresente) Implements IEditionPonctuelle(Of BovinPresente).SupprimerElement
            If entity Is Nothing Then
                Exit Sub
            End If
            ' Unknown identifiers are ignored, so removing an animal that was never added, or
            ' removing it twice, does nothing.
            If Not _DicBovins.Contains(entity.IdBovin) Then
                Exit Sub
            End If
            MyBase.InternalSupprimerElement(entity)
            _DicBovins.Remove(entity.IdBovin)
        End Sub

#End Region

#Region "Implémentation de l'interface IEditionPonctuelle"

        ''' <summary>
        ''' On renvoie toujours vrai puisque l'édition est toujours active pour le bovin concernée
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property Active() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' A plain stored flag with no change notification; nothing in this class reads it.
        ''' </summary>
        Public Property Selected() As Boolean
            Get
                Return _Selected
            End Get
            Set(ByVal value As Boolean)
                _Selected = value
            End Set
        End Property

#End Region

    End Class

End Namespace
