' Defines a billing article reference that belongs to an organisation and an article category, and
' it is stored through the FAC_REFERENCE_ARTICLES stored procedures. An instance is built from a
' data row (FillEntityFromDataRow), validated before saving (OnValidating), and then written by
' InternalSaveEntityToDatabase in the mode the base class passes. A shared dictionary caches
' loaded references, keyed by organisation, category and reference code. A successful save evicts
' that reference's cache entry and clears the TarifArticle cache. ReconduireTarifAnneeSuivante
' carries a reference's current tariff into a new tariff starting in the following year, as long
' as its accounts and VAT sector are still valid then.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

Namespace Objets
''' <summary>
''' Cette classe représente une référence d'article qui peut être proposée lors de vente de produit
''' ou de prestation de service.
''' </summary>
''' <remarks>
''' Elle permet de définir à l'intérieur des catégories d'articles des types d'articles pour que
''' le même type de produit ou de prestation puisse être tarifé. Ainsi il faudrait définir un type
''' d'article pour 'Frais de dossier' par exemple.
''' </remarks>
<Serializable()> _
Public NotInheritable Class ReferenceArticle
    Inherits BaseLordarenUpdatableDataEntity
    Implements ICopyable(Of ReferenceArticle)

#Region "Fields"

    ''' <summary>
    ''' Raw stored values. Code getters such as IdReference and CodeCategorie trim them on read. The
    ''' organisation code is kept by the base class, not here.
    ''' </summary>
    Private _IDReference As String
    Private _CdCategorie As String
    Private _LibReference As String
    Private _RefFournisseur As String
    Private _TypeSpecial As String
    Private _EstArticleCotisation As Boolean
    ''' <summary>
    ''' Zero stands for no service offer. FillEntityFromDataRow maps a null column to 0, and
    ''' CodeOffreService maps unknown codes to 0.
    ''' </summary>
    Private _CdOffreService As Integer
    Private _CodeExterne As String

#End Region

#Region "Shared read only members"

#End Region

#Region " Constructors & destructors "

    ''' <summary>
    ''' The four access rules go to the base entity, and every field starts as an empty string,
    ''' False or 0. Getters and the fast serializer therefore never meet Nothing on a new instance.
    ''' </summary>
    Public Sub New()
        MyBase.New( _
                RegleAutorisationEntite.ControleAccesParEntiteAjoutee, _
                RegleAutorisationEntite.AutorisationAccesParEntiteAjoutee, _
                RegleAutorisationEntite.AutorisationAccesParEntiteAjoutee, _
                RegleAutorisationEntite.AutorisationAccesParEntiteAjoutee)
        _IDReference = String.Empty
        _CdCategorie = String.Empty
        _LibReference = String.Empty
        _RefFournisseur = String.Empty
        _TypeSpecial = String.Empty
        _EstArticleCotisation = False
        _CdOffreService = 0
        _CodeExterne = String.Empty
    End Sub

    ''' <summary>
    ''' Used only by Load, which passes rowPosition 1. It hands the row to the base constructor with
    ''' the same access rules as the public constructor.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New( _
                RegleAutorisationEntite.ControleAccesParEntiteAjoutee, _
                RegleAutorisationEntite.AutorisationAccesParEntiteAjoutee, _
                RegleAutorisationEntite.AutorisationAccesParEntiteAjoutee, _
                RegleAutorisationEntite.AutorisationAccesParEntiteAjoutee, _
                dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Standard serialization constructor. All state is restored by the base class from info.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Fast serialization implementation "

    ''' <summary>
    ''' Writes the base data first, then this class's fields in a fixed order.
    ''' InternalDeserializeOwnedData must read them back in exactly the same order and with matching
    ''' types, or every later field is misread.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        MyBase.InternalSerializeOwnedData(writer, context)

        ' Strings go through WriteOptimized. The Boolean uses plain Write, and the Integer uses
        ' WriteOptimized, which pairs with ReadOptimizedInt32.
        writer.WriteOptimized(_IDReference)
        writer.WriteOptimized(_CdCategorie)
        writer.WriteOptimized(_LibReference)
        writer.WriteOptimized(_RefFournisseur)
        writer.WriteOptimized(_TypeSpecial)
        writer.Write(_EstArticleCotisation)
        writer.WriteOptimized(_CdOffreService)
        writer.WriteOptimized(_CodeExterne)
    End Sub

    ''' <summary>
    ''' Mirror of InternalSerializeOwnedData. Any field added there must be added here at the same
    ''' position.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            _IDReference = .ReadOptimizedString
            _CdCategorie = .ReadOptimizedString
            _LibReference = .ReadOptimizedString
            _RefFournisseur = .ReadOptimizedString
            _TypeSpecial = .ReadOptimizedString
            _EstArticleCotisation = .ReadBoolean
            _CdOffreService = .ReadOptimizedInt32
            _CodeExterne = .ReadOptimizedString
        End With
    End Sub

#End Region

#Region " Public Shared Methods "

#End Region

#Region " ICopyable(Of ReferenceArticle) "

    ''' <summary>
    ''' Relies on the base CopyCore producing an instance of the same runtime type, so the
    ''' DirectCast to ReferenceArticle succeeds.
    ''' </summary>
    Public Function Copy() As ReferenceArticle Implements ICopyable(Of ReferenceArticle).Copy
        Return DirectCast(MyBase.CopyCore, ReferenceArticle)
    End Function

#End Region

#Region " Data access methods "

    ''' <summary>
    ''' Re-reads the row with the current key (trimmed reference code, trimmed category code,
    ''' organisation code). If the key was changed in memory, the reload targets the new key.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            Return ReadData(Me.IdReference, Me.CodeCategorie, Me.CodeOrganisme)
        End Get
    End Property

    ''' <summary>
    ''' Each access returns a new worker from InterServicesDataWorker.NewInstance.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
        End Get
    End Property

    ''' <summary>
    ''' Sends every field to Action_FAC_REFERENCE_ARTICLES in a single call. The one-character mode
    ''' chosen by the base class tells the procedure which operation to run. The parameter sizes (10
    ''' for the code, 5 for category and organisation, 50 for the label) bound the values the
    ''' procedure receives.
    ''' </summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        Dim SqlPrmMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
        Dim SqlPrmIdReference As New SqlParameter("@IdReference", SqlDbType.VarChar, 10)
        Dim SqlPrmCdCategorie As New SqlParameter("@CdCategorie", SqlDbType.VarChar, 5)
        Dim SqlPrmCdOrganisme As New SqlParameter("@CdOrganisme", SqlDbType.Char, 5)
        Dim SqlPrmLibReference As New SqlParameter("@LibReference", SqlDbType.VarChar, 50)
        Dim SqlPrmRefFournisseur As New SqlParameter("@RefFournisseur", SqlDbType.VarChar, 20)
        Dim SqlPrmTypeSpecial As New SqlParameter("@TypeSpecial", SqlDbType.VarChar, 4)
        Dim SqlPrmEstArticleCotisation As New SqlParameter("@EstArticleCotisation", SqlDbType.Bit)
        Dim SqlPrmCdOffreService As New SqlParameter("@CdOffreService", SqlDbType.Int)
        Dim SqlPrmCodeExterne As New SqlParameter("@CodeExterne", SqlDbType.VarChar, 100)

        ' Each value goes through the base FillParameter before being bound, including the Boolean
        ' and the Integer.
        SqlPrmMode.Value = Me.FillParameter(mode)
        SqlPrmIdReference.Value = Me.FillParameter(Me.IdReference)
        SqlPrmCdCategorie.Value = Me.FillParameter(Me.CodeCategorie)
        SqlPrmCdOrganisme.Value = Me.FillParameter(Me.CodeOrganisme)
        SqlPrmLibReference.Value = Me.FillParameter(Me.LibelleReference)
        SqlPrmRefFournisseur.Value = Me.FillParameter(Me.ReferenceFournisseur)
        SqlPrmTypeSpecial.Value = Me.FillParameter(Me.TypeSpecial)
        SqlPrmEstArticleCotisation.Value = Me.FillParameter(Me.EstArticleCotisation)
        SqlPrmCdOffreService.Value = Me.FillParameter(Me.CodeOffreService)
        SqlPrmCodeExterne.Value = Me.FillParameter(Me.CodeExterne)

        ' Parameter names must match the stored procedure's signature. Their order in this call
        ' does not matter to SQL Server because they are named.
        Dim result As QueryResult = MyBase.ExecuteNonQuery(CommandType.StoredProcedure, _
                                    "dbo.Action_FAC_REFERENCE_ARTICLES", _
                                    SqlPrmMode, SqlPrmIdReference, SqlPrmCdCategorie, _
                                    SqlPrmCdOrganisme, SqlPrmLibReference, _
                                    SqlPrmRefFournisseur, SqlPrmTypeSpecial, _
                                    SqlPrmEstArticleCotisation, SqlPrmCdOffreService, SqlPrmCodeExterne)

        ' The cache is refreshed only when the base class reports success. The saved reference is
        ' dropped from this class's dictionary so the next lookup reloads it, and the whole tariff
        ' cache is cleared. Me.Categorie must resolve here whenever the reference cache exists,
        ' since ResetDictionary(cat, id) throws on a Nothing category.
        Dim bResult As Boolean = MyBase.ProcessEntityWithUpdateResults(result)
        If bResult Then
            ResetDictionary(Me.Categorie, Me.IdReference)
            TarifArticle.ResetDictionary()
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Maps a row from the read procedures onto the fields. The organisation code is written
    ''' through the base property because this class shadows CodeOrganisme as read-only.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        _IDReference = dRow("IDReference").ToString
        MyBase.CodeOrganisme = dRow("CdOrganisme").ToString
        _CdCategorie = dRow("CdCategorie").ToString
        _LibReference = dRow("LibReference").ToString
        ' Nullable columns become an empty string (or 0 for the service offer), so the fields hold
        ' no DBNull-derived text.
        _RefFournisseur = If(dRow.IsNull("RefFournisseur"), String.Empty, dRow("RefFournisseur").ToString)
        _TypeSpecial = If(dRow.IsNull("TypeSpecial"), String.Empty, dRow("TypeSpecial").ToString)
        ' Read without a null check, so the row must carry a value for this column.
        _EstArticleCotisation = CBool(dRow("EstArticleCotisation"))
        ' The value is converted through its string form. For example, a column holding 12 gives
        ' "12", which gives 12.
        _CdOffreService = If(dRow.IsNull("CdOffreService"), 0, CInt(dRow("CdOffreService").ToString))
        _CodeExterne = If(dRow.IsNull("CodeExterne"), String.Empty, dRow("CodeExterne").ToString)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, so the user sees one warning per
    ''' attempt and e.Validated is False. Checks that query the database come only after the
    ''' mandatory fields are known to be filled.
    ''' </summary>
    Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        MyBase.OnValidating(e)

        ' Tests the raw field. A code made only of spaces passes this check, although IdReference
        ' would return it trimmed to empty.
        If String.IsNullOrEmpty(_IDReference) Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de cette référence est obligatoire !")
            e.Validated = False
            Exit Sub
        End If

        If String.IsNullOrEmpty(Me.CodeOrganisme) Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code organisme propiétaire de cette référence est obligatoire !")
            e.Validated = False
            Exit Sub
        End If

        If String.IsNullOrEmpty(_CdCategorie) Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code catégorie de cette référence est obligatoire !")
            e.Validated = False
            Exit Sub
        End If

        If String.IsNullOrEmpty(_LibReference) Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé de cette référence est obligatoire !")
            e.Validated = False
            Exit Sub
        End If

        ' The duplicate-code check runs only for new entities, because an existing entity's own
        ' row would otherwise count as a duplicate. IdExists throws if Organisme or Categorie is
        ' Nothing.
        If Me.DataState = GallaTor.Objets.Core.DataState.Added Then
            If ReferenceArticle.IdExists(Me.Organisme, Me.Categorie, Me) Then
                UserMessage.MessageWarning(WarnTitleUidExists, _
                    "Le code '{0}' n'est pas valide car il est déjà utilisé dans un autre type de tarif !", _
                    _IDReference)
                e.Validated = False
                Exit Sub
            End If
        End If

        ' An external code is optional. When one is given, it must match the accounting prefix and
        ' be unique.
        If Not String.IsNullOrEmpty(_CodeExterne) Then
            Dim compta As Comptabilite = Me.Comptabilite
            If compta Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Impossible de déterminer la comptabilité utilisée pour cette référence !", _CodeExterne)
                e.Validated = False
                Exit Sub
            End If
            ' The options are taken at the accounting's DateDebutValidite, not at today's date.
            Dim opts As OptionsComptabilite = compta.GetOptions(compta.DateDebutValidite)
            If String.IsNullOrEmpty(opts.BellemexPrefixeCodeExterne) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Aucun préfixe de code externe n'est défini pour la comptabilité rattachée à cette référence ({0}) !", compta.IdComptabilite)
                e.Validated = False
                Exit Sub
            End If
            ' The comparison ignores case. With prefix 'FAC', the code 'fac123' passes and
            ' 'X-FAC1' is rejected.
            If Not _CodeExterne.StartsWith(opts.BellemexPrefixeCodeExterne, StringComparison.OrdinalIgnoreCase) Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Le code externe '{0}' n'est pas valide car il devrait commencer par '{1}' !", _CodeExterne, opts.BellemexPrefixeCodeExterne)
                e.Validated = False
                Exit Sub
            End If
            ' Calls the overload that takes the external code together with the current
            ' reference's organisation, category and code.
            If IdExists(_CodeExterne, Me) Then
                UserMessage.MessageWarning(WarnTitleUidExists, "Le code externe '{0}' n'est pas valide car il est déjà utilisé dans un autre type de tarif !", _CodeExterne)
                e.Validated = False
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refuses deletion and shows a critical message while EstUtilise is True. Otherwise deletion
    ''' is left to the base class.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If Me.EstUtilise Then
            UserMessage.MessageCritical(WarnTitleSuppressionImpossible, _
                "Le type d'article '{0}' ne peut être supprimé car il y a des tarifications rattachés !", _
                _IDReference)
            Return False
        Else
            Return MyBase.Delete
        End If
    End Function

#End Region

#Region " ISaveable implementation "

#End Region

#Region " Properties "

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            Return Me.IdReference
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Référence d'un article"
        End Get
    End Property

    ''' <summary>
    ''' The getter trims and turns Nothing into an empty string. The setter stores the value
    ''' untrimmed, so equality is tested on the raw text.
    ''' </summary>
    Public Property IdReference() As String
        Get
            Return If(String.IsNullOrEmpty(_IDReference), String.Empty, _IDReference.Trim)
        End Get
        Set(ByVal value As String)
            ' Change events fire only when the raw value actually differs, so assigning the same
            ' value twice raises nothing.
            If Not Object.Equals(_IDReference, value) Then
                MyBase.OnPropertyChanging("IdReference")
                _IDReference = value
                MyBase.OnPropertyChanged("IdReference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolved on every read through CategorieArticle.GetCategorieArticle, using the current
    ''' organisation and the raw category code.
    ''' </summary>
    Public Property Categorie() As CategorieArticle
        Get
            Return CategorieArticle.GetCategorieArticle(Me.Organisme, _CdCategorie)
        End Get
        Set(ByVal value As CategorieArticle)
            Dim cat As String
            If value Is Nothing Then
                cat = String.Empty
            Else
                ' A category from another organisation moves this reference to that organisation
                ' first, so the organisation and category codes stay consistent. Setting Nothing
                ' clears only the category code.
                If value.CodeOrganisme <> Me.CodeOrganisme Then MyBase.CodeOrganisme = value.CodeOrganisme
                cat = value.IdCategorie
            End If
            ' Both "Categorie" and "CodeCategorie" are notified, because the read-only code
            ' property changes together with the category.
            If Not Object.Equals(_CdCategorie, cat) Then
                MyBase.OnPropertyChanging("Categorie", "CodeCategorie")
                _CdCategorie = cat
                MyBase.OnPropertyChanged("Categorie", "CodeCategorie")
            End If
        End Set
    End Property

    Public ReadOnly Property CodeCategorie() As String
        Get
            Return If(String.IsNullOrEmpty(_CdCategorie), String.Empty, _CdCategorie.Trim)
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base member only to expose it as read-only with the InterServices Organisme
    ''' type. It still returns the base value.
    ''' </summary>
    Public Shadows ReadOnly Property Organisme() As Lordaren.InterServices.Objets.Organisme
        Get
            Return MyBase.Organisme
        End Get
    End Property

    Public Shadows ReadOnly Property CodeOrganisme() As String
        Get
            Return MyBase.CodeOrganisme
        End Get
    End Property

    Public Property LibelleReference() As String
        Get
            Return _LibReference
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_LibReference, value) Then
                MyBase.OnPropertyChanging("LibelleReference")
                _LibReference = value
                MyBase.OnPropertyChanged("LibelleReference")
            End If
        End Set
    End Property

    Public Property ReferenceFournisseur() As String
        Get
            Return _RefFournisseur
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_RefFournisseur, value) Then
                MyBase.OnPropertyChanging("ReferenceFournisseur")
                _RefFournisseur = value
                MyBase.OnPropertyChanged("ReferenceFournisseur")
            End If
        End Set
    End Property

    Public Property TypeSpecial() As String
        Get
            Return _TypeSpecial
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_TypeSpecial, value) Then
                MyBase.OnPropertyChanging("TypeSpecial")
                _TypeSpecial = value
                MyBase.OnPropertyChanged("TypeSpecial")
            End If
        End Set
    End Property

    Public Property EstArticleCotisation() As Boolean
        Get
            Return _EstArticleCotisation
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_EstArticleCotisation, value) Then
                MyBase.OnPropertyChanging("EstArticleCotisation")
                _EstArticleCotisation = value
                MyBase.OnPropertyChanged("EstArticleCotisation")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Looked up on every read from the stored code. With code 0 or an unknown code, the result
    ''' depends on OffreService.GetOffreService.
    ''' </summary>
    Public ReadOnly Property OffreService() As OffreService
        Get
            Return OffreService.GetOffreService(_CdOffreService)
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string instead of Nothing when no offer resolves, which keeps grid and
    ''' binding display simple.
    ''' </summary>
    Public ReadOnly Property OffreServiceIntitule() As String
        Get
            Dim svc As OffreService = Me.OffreService
            If svc Is Nothing Then
                Return String.Empty
            Else
                Return svc.Intitule
            End If
        End Get
    End Property

    ''' <summary>
    ''' Notifies all three dependent property names, because OffreService and OffreServiceIntitule
    ''' are derived from this code.
    ''' </summary>
    Public Property CodeOffreService() As Integer
        Get
            Return _CdOffreService
        End Get
        Set(ByVal value As Integer)
            ' Codes that OffreService.OffreServiceExists rejects are stored as 0. For example,
            ' assigning 42 when offer 42 does not exist leaves or sets 0 and raises no error.
            Dim v As Integer = If(OffreService.OffreServiceExists(value), value, 0)
            If Not Object.Equals(_CdOffreService, v) Then
                MyBase.OnPropertyChanging("OffreService", "CodeOffreService", "OffreServiceIntitule")
                _CdOffreService = v
                MyBase.OnPropertyChanged("OffreService", "CodeOffreService", "OffreServiceIntitule")
            End If
        End Set
    End Property

    Public Property CodeExterne() As String
        Get
            Return _CodeExterne
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_CodeExterne, value) Then
                MyBase.OnPropertyChanging("CodeExterne")
                _CodeExterne = value
                MyBase.OnPropertyChanged("CodeExterne")
            End If
        End Set
    End Property

    ''' <summary>
    ''' IsUsed is reached only when the code is non-blank and the category resolves, because IsUsed
    ''' throws on a Nothing category. The category is still resolved, with a cache lookup, even when
    ''' the code is blank.
    ''' </summary>
    Public ReadOnly Property EstUtilise() As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(_IDReference) _
            And Me.Categorie IsNot Nothing _
            AndAlso ReferenceArticle.IsUsed(Me.Organisme, Me.Categorie, Me)
        End Get
    End Property

    ''' <summary>
    ''' True when TarifArticle.Load finds a tariff for this reference at the current date and time.
    ''' Each read queries again.
    ''' </summary>
    Public ReadOnly Property PossedeTarifActif() As Boolean
        Get
            Dim dtj As Date = Date.Now
            Dim tarif As TarifArticle = TarifArticle.Load(dtj, Me)
            Return tarif IsNot Nothing
        End Get
    End Property

#End Region

#Region " Functions and sub "

    ''' <summary>
    ''' Reconduire le tarif actuel pour l'année suivante
    ''' </summary>
    ''' <returns>True si l'opération à réussi.</returns>
    ''' <remarks>
    ''' Cette fonction est déclarée ici plutôt que dans TarifArticle car toutes les informations seront récupérées
    ''' à partir du dernier tarif actif de l'article.
    ''' </remarks>
    Public Function ReconduireTarifAnneeSuivante() As Boolean
        ' Collects the tariffs to save so that closing the current tariff and creating the next
        ' one go through a single SaveToDatabase call.
        Dim tariflst As TarifArticleCollection
        ' Looks three months back so that a run early in a year still finds the previous year's
        ' tariff. For example, a run in February looks up the tariff in force the previous
        ' November.
        Dim dtj As Date = Date.Now.AddMonths(-3)
        Dim tarifActuel As TarifArticle = TarifArticle.Load(dtj, Me)
        If tarifActuel Is Nothing Then
            'S'il y a pas de tarif actif pour cette tarification, on n'a pas à savoir quoi reconduire dans la nouvelle année
            Return False
        End If
        ' Carries over only the latest tariff of the category. If a newer tariff already exists,
        ' nothing is created and False is returned.
        If Not tarifActuel.EstDernierDansCategorie Then
            'Le tarif actif n'est pas le dernier créé. Donc pas de reconduction.
            Return False
        End If
        tariflst = TarifArticleCollection.NewInstance
        Dim annActuelle As New Annee(tarifActuel.DateDebutValidite)
        ' Date.MinValue marks an open-ended tariff, and the new tariff receives the same marker.
        ' Only an open-ended current tariff is closed at the end of its year and saved again. A
        ' tariff that already has an end date is left unchanged.
        If tarifActuel.DateFinValidite = Date.MinValue Then
            'On modifie le tarif actuel pour calculer la date de fin de validité
            tarifActuel.DateFinValidite = annActuelle.DernierJour
            'On ajoute ce tarif dans la liste à sauvegarder 
            tariflst.Add(tarifActuel)
        End If
        ' The new tariff starts on the first day of the year after the one built from the current
        ' tariff's start date. This is not necessarily the year after today.
        Dim anneeSuivante As Annee = annActuelle + 1
        Dim dateDebutNouveauTarif As Date = anneeSuivante.PremierJour

        'Déterminer ce qu'il faut reprendre comme compte budgétaire, compte analytique et secteur TVA. 
        '   il faut les valeurs du tarif précédent tant qu'elles n'ont pas été désactivées par rapport à l'année actuelle.
        Dim CompteBudgetaire As CompteBudgetaire
        ' The budget account, analytic account and VAT sector must each still be valid on the new
        ' start date. If any one is not, the method returns False without saving anything, not
        ' even the closing of the current tariff.
        If tarifActuel.CompteBudgetaire.IsValidForDate(dateDebutNouveauTarif) Then
            CompteBudgetaire = tarifActuel.CompteBudgetaire
        Else
            Return False
        End If
        Dim CompteAnalytique As CompteAnalytique
        If tarifActuel.CompteAnalytique.IsValidForDate(dateDebutNouveauTarif) Then
            CompteAnalytique = tarifActuel.CompteAnalytique
        Else
            Return False
        End If
        Dim SecteurTva As SecteurTva
        If tarifActuel.Tva.IsValidForDate(dateDebutNouveauTarif) Then
            SecteurTva = tarifActuel.Tva
        Else
            Return False
        End If

        ' The new tariff copies the label, unit amount excluding tax, discount flag and billing
        ' rhythm. It takes its key from this reference, not from the old tariff.
        Dim tarifSuivant As New TarifArticle
        tarifSuivant.CodeOrganisme = Me.CodeOrganisme
        tarifSuivant.CodeReference = Me.IdReference
        tarifSuivant.CodeCategorie = Me.CodeCategorie
        tarifSuivant.Libelle = tarifActuel.Libelle
        tarifSuivant.MontantUnitHT = tarifActuel.MontantUnitHT
        tarifSuivant.DateDebutValidite = dateDebutNouveauTarif
        tarifSuivant.DateFinValidite = Date.MinValue
        tarifSuivant.Remisable = tarifActuel.Remisable
        tarifSuivant.CodeCompteBudgetaire = CompteBudgetaire.IdCompteBudgetaire
        tarifSuivant.CodeCompteAnalytique = CompteAnalytique.IdCompteAnalytique
        tarifSuivant.CodeIdSecteurTva = SecteurTva.IdSecteurTva
        tarifSuivant.RythmeFacturation = tarifActuel.RythmeFacturation

        tariflst.Add(tarifSuivant)

        'Sauvegarder le résultat final 
        If tariflst.SaveToDatabase Then
            ' True only when the collection save succeeds for both the closed tariff (when
            ' present) and the new one.
            Return True
        Else
            'Le message d'erreurs devrait déjà avoir été déclenché avec le nom du tarif
            Return False
        End If
    End Function
#End Region

#Region " Shared data access methods "


    ''' <summary>
    ''' Returns the row from sp_get_FAC_REFERENCE_ARTICLES for the three-part key, or whatever
    ''' GetDataRow yields when no row matches. Load treats Nothing as not found.
    ''' </summary>
    Private Shared Function ReadData( _
                          ByVal sIdReference As String, _
                          ByVal cdCategorie As String, _
                          ByVal cdOrganisme As String) As DataRow
        Dim worker As SqlServerWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
        Return worker.GetDataRow(CommandType.StoredProcedure, _
                                 "dbo.sp_get_FAC_REFERENCE_ARTICLES", New SqlParameter("@IdReference", sIdReference), New SqlParameter("@CdCategorie", cdCategorie), New SqlParameter("@CdOrganisme", cdOrganisme))
    End Function

    ''' <summary>
    ''' Wraps ReadData and builds an entity from the row, or returns Nothing. Used by the cache to
    ''' fill misses.
    ''' </summary>
    Private Shared Function Load( _
                          ByVal sIdReference As String, _
                          ByVal cdCategorie As String, _
                          ByVal cdOrganisme As String) As ReferenceArticle
        Dim dRow As DataRow = ReadData(sIdReference, cdCategorie, cdOrganisme)
        If dRow IsNot Nothing Then
            Return New ReferenceArticle(dRow, 1)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Asks sp_getused_FAC_REFERENCE_ARTICLES how many tariffs refer to this reference and returns
    ''' True for any count above zero. All three arguments are required.
    ''' </summary>
    Public Shared Function IsUsed( _
                        ByVal orga As Lordaren.InterServices.Objets.Organisme, _
                        ByVal cat As CategorieArticle, _
                        ByVal ref As ReferenceArticle) As Boolean
        If orga Is Nothing Then Throw New ArgumentNullException("orga")
        If cat Is Nothing Then Throw New ArgumentNullException("cat")
        If ref Is Nothing Then Throw New ArgumentNullException("ref")

        Dim worker As SqlServerWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
        Dim value As Object = worker.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getused_FAC_REFERENCE_ARTICLES", _
                                        New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                        New SqlParameter("@CdCategorie", cat.IdCategorie), _
                                        New SqlParameter("@CdReference", ref.IdReference))
        ' The scalar must convert to Integer. A DBNull or non-numeric result would make CType
        ' throw rather than return False.
        Return CType(value, Integer) > 0
    End Function

    ''' <summary>
    ''' Checks whether the reference's code already exists in the given organisation and category.
    ''' Only the code of ref is sent; its other fields are not used.
    ''' </summary>
    Public Shared Function IdExists( _
                        ByVal orga As Lordaren.InterServices.Objets.Organisme, _
                        ByVal cat As CategorieArticle, _
                        ByVal ref As ReferenceArticle) As Boolean
        If orga Is Nothing Then Throw New ArgumentNullException("orga")
        If cat Is Nothing Then Throw New ArgumentNullException("cat")
        If ref Is Nothing Then Throw New ArgumentNullException("ref")

        Dim worker As SqlServerWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
        Dim value As Object = worker.ExecuteScalar(CommandType.StoredProcedure, _
                                    "dbo.sp_getexists_FAC_REFERENCE_ARTICLES", _
                                    New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                                    New SqlParameter("@CdCategorie", cat.IdCategorie), _
                                    New SqlParameter("@IdReference", ref.IdReference))
        Return CType(value, Integer) > 0
    End Function

    ''' <summary>
    ''' Sends the external code together with the current reference's organisation, category and
    ''' code to the procedure. Any count above zero counts as a duplicate.
    ''' </summary>
    Public Shared Function IdExists(ByVal codeExt As String, ByVal curRef As ReferenceArticle) As Boolean
        If curRef Is Nothing Then Throw New ArgumentNullException(NameOf(curRef))
        Dim worker As SqlServerWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
        Dim value As Object = worker.ExecuteScalar(CommandType.StoredProcedure, _
                                    "dbo.sp_getexists_FAC_REFERENCE_ARTICLES_CodeExterne", _
                                    New SqlParameter("@CodeExterne", codeExt), _
                                    New SqlParameter("@CdOrganisme", curRef.CodeOrganisme), _
                                    New SqlParameter("@CdCategorie", curRef.CodeCategorie), _
                                    New SqlParameter("@IdReference", curRef.IdReference))
        Return CType(value, Integer) > 0
    End Function

#End Region

#Region " Caching "

    ''' <summary>
    ''' Private dictionary type that holds cached references by composite key. It has its own
    ''' constructors so that it stays serializable as a Dictionary subclass.
    ''' </summary>
    <Serializable()> _
    Private NotInheritable Class ReferenceArticleDictionary
        Inherits Dictionary(Of String, ReferenceArticle)

        Public Sub New()
            MyBase.New
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Shared across the process and created lazily. Setting it to Nothing is how ResetDictionary
    ''' empties the whole cache.
    ''' </summary>
    Private Shared _DicRef As ReferenceArticleDictionary

    ''' <summary>
    ''' Creates the dictionary on first access, so callers never see Nothing. Private code that must
    ''' not force creation reads _DicRef directly instead.
    ''' </summary>
    Private Shared ReadOnly Property Dictionary() As ReferenceArticleDictionary
        Get
            If _DicRef Is Nothing Then _DicRef = New ReferenceArticleDictionary
            Return _DicRef
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached reference or loads it on a miss. A code that does not exist is not
    ''' cached, so each later lookup for it queries the database again. An empty code returns
    ''' Nothing without any lookup.
    ''' </summary>
    Public Shared Function GetReferenceArticle( _
                                ByVal cat As CategorieArticle, _
                                ByVal sIdReference As String) As ReferenceArticle
        If cat Is Nothing Then Throw New ArgumentNullException("cat")

        If String.IsNullOrEmpty(sIdReference) Then
            Return Nothing
        End If

        Dim key As String = BuildKey(cat, sIdReference)
        Dim tmparticle As ReferenceArticle = Nothing
        ' The second TryGetValue after UpdateDictionary is the only way to know whether the load
        ' found a row, because UpdateDictionary returns nothing.
        If Dictionary.TryGetValue(key, tmparticle) Then
            Return tmparticle
        Else
            UpdateDictionary(cat, sIdReference, key)
            If Dictionary.TryGetValue(key, tmparticle) Then
                Return tmparticle
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Same miss-then-load path as GetReferenceArticle. A successful check therefore also leaves
    ''' the reference in the cache.
    ''' </summary>
    Public Shared Function ReferenceArticleExists( _
                            ByVal cat As CategorieArticle, _
                            ByVal sIdReference As String) As Boolean
        If cat Is Nothing Then Throw New ArgumentNullException("cat")

        If String.IsNullOrEmpty(sIdReference) Then
            Return False
        End If

        Dim key As String = BuildKey(cat, sIdReference)
        If Dictionary.ContainsKey(key) Then
            Return True
        Else
            UpdateDictionary(cat, sIdReference, key)
            If Dictionary.ContainsKey(key) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds only found references. Dictionary.Add throws if the key is already present, so callers
    ''' call this only after a miss.
    ''' </summary>
    Private Shared Sub UpdateDictionary(ByVal cat As CategorieArticle, ByVal sIdReference As String, ByVal tkey As String)
        Dim nouvelleReference As ReferenceArticle = ReferenceArticle.Load(sIdReference, cat.IdCategorie, cat.CodeOrganisme)
        If nouvelleReference IsNot Nothing Then
            Dictionary.Add(tkey, nouvelleReference)
        End If
    End Sub

    ''' <summary>
    ''' Key is organisation code ¤ category code ¤ trimmed reference code. For example, organisation
    ''' "A1", category "FR" and " X01 " give "A1¤FR¤X01". Callers with or without padding spaces
    ''' therefore share one entry.
    ''' </summary>
    Private Shared Function BuildKey(ByVal cat As CategorieArticle, ByVal sIdReference As String) As String
        Return cat.CodeOrganisme & "¤" & cat.IdCategorie & "¤" & sIdReference.Trim
    End Function

    ''' <summary>
    ''' Drops the whole cache. The next lookup creates an empty dictionary and reloads entries from
    ''' the database on demand.
    ''' </summary>
    Public Shared Sub ResetDictionary()
        _DicRef = Nothing
    End Sub

    ''' <summary>
    ''' Evicts a single entry after a save. It does nothing when the cache was never created, so no
    ''' empty dictionary is built just to remove from it.
    ''' </summary>
    Private Shared Sub ResetDictionary(ByVal cat As CategorieArticle, ByVal sIdReference As String)
        If _DicRef Is Nothing Then
            'Rien à faire
            Exit Sub
        Else
            ' Checked only once a cache exists, so a Nothing category passes silently when _DicRef
            ' is Nothing. Removing a key that is not cached just returns False from Remove.
            If cat Is Nothing Then Throw New ArgumentNullException("cat")
            If String.IsNullOrEmpty(sIdReference) Then
                Exit Sub
            End If
            Dim key As String = BuildKey(cat, sIdReference)
            _DicRef.Remove(key)
        End If
    End Sub
#End Region

End Class

End Namespace
