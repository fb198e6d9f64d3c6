Option Explicit On
Option Strict On

Imports System.Data
Imports System.Data.Common
Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.NetFx
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Settings
Imports GallaTor.UI.Core
Imports GallaTor.Office
Imports Lordaren.Core
Imports Lordaren.Core.Objets
Imports Lordaren.ComptaMuse.Objets
Imports Lordaren.Bellemex
Imports Lordaren.Bellemex.Objets
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Lordaren.SqlServer.Data
Imports Microsoft.Data.SqlClient

Namespace Objets


  ''' <summary>
  ''' Représente un tarif pour un article/produit/service.
  ''' </summary>
  <Serializable>
  Public NotInheritable Class TarifArticle
    Inherits BaseLordarenUpdatableDataEntity
    Implements ICopyable(Of TarifArticle)
    Implements IComparable(Of TarifArticle)

    Private _Libelle As String
    Private _MontantUnitHT As Decimal
    Private _DtDebValidite As Date
    Private _DtFinValidite As Date
    Private _CdCategorie As String
    Private _CdReference As String
    Private _Remisable As Boolean
    Private _CdCompteBudgetaire As Integer
    Private _CdCompteAnalytique As Integer
    Private _CdSecteurTva As Integer

    ' Identifiant technique dans la table produit de transvertion (Bellemex).
    Private _IdentifiantTechnique As String

    ' Rythme de facturation du tarif
    Private _RythmeFacturation As String

    ' Rang du tarif pour une categorie/reference et un organisme.
    ' Initialisé lors du 1er accès à la propriété.
    Private _Rang As Int32

    ' Montant HT de l'ancien tarif correspondant. Dans le cas d'un 1er tarif, montant à 0 (zéro).
    ' Initialisé lors du 1er accès à la propriété.
    Private _OldMontantHT As Decimal

    ' Nombre total de tarifs pour une categorie/reference
    Private _NbTarifs As Int32

    ' Produit correspondant de la base BELLEMEX
    Private _ProdtBellemex As Produit
    Private _LoadedProdBellemex As Boolean

    ' Produit/article correspondant du plan comptable MUSE
    Private _ProdMuse As ProduitMuse
    Private _LoadedProdMuse As Boolean


    ''' <summary>
    ''' Date.MinValue marks an unset date and 0 an unset account or VAT sector; OnValidating relies
    ''' on these markers.
    ''' </summary>
    Sub New()
      MyBase.New(RegleAutorisationEntite.ModifExerciceComptable Or RegleAutorisationEntite.MontantNonValide, RegleAutorisationEntite.MontantNonValide, RegleAutorisationEntite.MontantNonValide, RegleAutorisationEntite.MontantNonValide)
      _Libelle = String.Empty
      _DtDebValidite = Date.MinValue
      _DtFinValidite = Date.MinValue
      _CdCategorie = String.Empty
      _CdReference = String.Empty
      _Remisable = False
      _CdCompteBudgetaire = 0
      _CdCompteAnalytique = 0
      _CdSecteurTva = 0
      _IdentifiantTechnique = String.Empty
      _RythmeFacturation = String.Empty
      _Rang = 0
      _OldMontantHT = 0
      _NbTarifs = 0
      _ProdtBellemex = Nothing
      _LoadedProdBellemex = False
      _ProdMuse = Nothing
      _LoadedProdMuse = False
    End Sub

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      MyBase.New(RegleAutorisationEntite.ModifExerciceComptable Or RegleAutorisationEntite.MontantNonValide, RegleAutorisationEntite.MontantNonValide, RegleAutorisationEntite.MontantNonValide, RegleAutorisationEntite.MontantNonValide, dRow, rowPosition)
    End Sub

#Region " Serialisation "

    ''' <summary>
    ''' Constructeur utile à la Serialisation
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

      MyBase.New(info, context)

    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)

    End Sub

    ''' <summary>
    ''' Serialize tous les champs privés de la class.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      MyBase.InternalSerializeOwnedData(writer, context)

      ' The write order here must match the read order in InternalDeserializeOwnedData exactly,
      ' field for field and type for type. Adding, removing or reordering a field means changing
      ' both methods together, and streams written with the former layout will no longer read
      ' back.
      writer.WriteOptimized(_Libelle)
      writer.WriteOptimized(_MontantUnitHT)
      writer.WriteOptimized(_DtDebValidite)
      writer.WriteOptimized(_DtFinValidite)
      writer.WriteOptimized(_CdCategorie)
      writer.WriteOptimized(_CdReference)
      writer.Write(_Remisable)
      writer.WriteOptimized(_CdCompteBudgetaire)
      writer.WriteOptimized(_CdCompteAnalytique)
      writer.WriteOptimized(_CdSecteurTva)
      writer.WriteOptimized(_IdentifiantTechnique)
      writer.WriteOptimized(_RythmeFacturation)
      writer.WriteOptimized(_Rang)
      writer.WriteOptimized(_OldMontantHT)
      writer.WriteOptimized(_NbTarifs)
      ' The lazily loaded products and their loaded flags travel with the object, so a
      ' deserialized instance does not query a product again if it was already loaded.
      writer.WriteObject(_ProdtBellemex)
      writer.Write(_LoadedProdBellemex)
      writer.WriteObject(_ProdMuse)
      writer.Write(_LoadedProdMuse)

    End Sub

    ''' <summary>
    ''' Déserialize tous les champs privés de la class.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

      If reader Is Nothing Then
        Throw New ArgumentNullException("reader")
      End If

      MyBase.InternalDeserializeOwnedData(reader, context)

      With reader
        ' Reads must follow the order written in InternalSerializeOwnedData.
        _Libelle = .ReadOptimizedString()
        _MontantUnitHT = .ReadOptimizedDecimal()
        _DtDebValidite = .ReadOptimizedDateTime()
        _DtFinValidite = .ReadOptimizedDateTime()
        _CdCategorie = .ReadOptimizedString()
        _CdReference = .ReadOptimizedString()
        _Remisable = reader.ReadBoolean()
        _CdCompteBudgetaire = .ReadOptimizedInt32()
        _CdCompteAnalytique = .ReadOptimizedInt32()
        _CdSecteurTva = .ReadOptimizedInt32()
        _IdentifiantTechnique = reader.ReadOptimizedString()
        _RythmeFacturation = reader.ReadOptimizedString()
        _Rang = reader.ReadOptimizedInt32()
        _OldMontantHT = reader.ReadOptimizedDecimal()
        _NbTarifs = reader.ReadOptimizedInt32()
        _ProdtBellemex = DirectCast(reader.ReadObject(), Produit)
        _LoadedProdBellemex = reader.ReadBoolean()
        _ProdMuse = CType(reader.ReadObject(), ProduitMuse)
        _LoadedProdMuse = reader.ReadBoolean()
      End With

    End Sub

#End Region


    ''' <summary>
    ''' Retourne une nouvelle instance complétement identique (et non référencée) à
    ''' l'instance courante de cette classe.
    ''' </summary>
    Public Overloads Function Copy() As TarifArticle Implements ICopyable(Of TarifArticle).Copy
      Return DirectCast(MyBase.CopyCore(), TarifArticle)
    End Function

    ''' <summary>
    ''' Compare l'Id de cette classe avec l'Id d'un autre instance.
    ''' </summary>
    ''' <param name="other">Une autre instance à tester lors de la comparaison.</param>
    Public Overloads Function CompareTo(ByVal other As TarifArticle) As Int32 Implements IComparable(Of TarifArticle).CompareTo

      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If

      ' Ordering is by id, not by validity date. The comparison operators below follow this order
      ' and throw on Nothing.
      Return Me.IdTarifArticle.CompareTo(other.IdTarifArticle)

    End Function

    ''' <summary>
    ''' Identity is the database id alone. Two instances with the same id are equal and hash alike
    ''' whatever their other fields, and unsaved instances, which have id 0 (see EstAncienTarif),
    ''' are all equal to one another.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      Dim other As TarifArticle = TryCast(obj, TarifArticle)
      If other Is Nothing Then Return False
      Return Me.IdTarifArticle = other.IdTarifArticle
    End Function

    Public Overrides Function GetHashCode() As Integer
      Return Me.IdTarifArticle.GetHashCode()
    End Function

    ''' <summary>
    ''' Chargement ou rechargement des données de la base.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        Return ReadData(Me.IdTarifArticle)
      End Get
    End Property

    ''' <summary>
    ''' Retourne la worker pour mettre à jour cet objet dans la base de données.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
      Get
        Return InterServicesDataWorker.NewInstance()
      End Get
    End Property

    ''' <summary>
    ''' Fill privated members from database readed data.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

      If dRow Is Nothing Then
        Throw New ArgumentNullException("dRow")
      End If

      SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDTarifArticle")))
      Me.CodeOrganisme = dRow("CdOrganisme").ToString()
      _Libelle = dRow("Libelle").ToString()
      _MontantUnitHT = CDec(dRow("MontantUnitHT"))
      _DtDebValidite = CDate(dRow("DtDebValidite"))
      ' A null end date becomes Date.MinValue, which throughout this class means an open-ended
      ' tarif.
      _DtFinValidite = If(dRow.IsNull("DtFinValidite"), Date.MinValue, CDate(dRow("DtFinValidite")))
      _CdCategorie = dRow("CdCategorie").ToString()
      _CdReference = dRow("CdReference").ToString()
      _Remisable = CBool(dRow("Remisable"))
      ' Null accounts become 0, which means no account; the account checks in OnValidating skip 0.
      _CdCompteBudgetaire = If(dRow.IsNull("CdCompteBudgetaire"), 0, CInt(dRow("CdCompteBudgetaire")))
      _CdCompteAnalytique = If(dRow.IsNull("CdCompteAnalytique"), 0, CInt(dRow("CdCompteAnalytique")))
      _CdSecteurTva = CInt(dRow("CdSecteurTva"))
      _IdentifiantTechnique = If(dRow.IsNull("IdentifiantTechnique"), String.Empty, dRow("IdentifiantTechnique").ToString())
      _RythmeFacturation = dRow("RythmeFacturation").ToString()

      ' The lazy product caches are cleared so that a reload, which may change the technical
      ' identifier or the end date, looks the products up again.
      _ProdtBellemex = Nothing
      _LoadedProdBellemex = False
      _ProdMuse = Nothing
      _LoadedProdMuse = False

    End Sub

    ''' <summary>Sauvegarder en base cette entité métier</summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
      Dim pIdTarifArticle As New SqlParameter("@IdTarifArticle", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdTarifArticle))}
      Dim qr As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_TARIF_ARTICLE",
        New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
        pIdTarifArticle,
        New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodeOrganisme)},
        New SqlParameter("@Libelle", SqlDbType.VarChar, 50) With {.Value = FillParameter(Me._Libelle)},
        New SqlParameter("@MontantUnitHT", SqlDbType.Decimal) With {.Precision = 10, .Scale = 4, .Value = FillParameter(Me._MontantUnitHT)},
        New SqlParameter("@DtDebValidite", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtDebValidite)},
        New SqlParameter("@DtFinValidite", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtFinValidite)},
        New SqlParameter("@CdCategorie", SqlDbType.VarChar, 5) With {.Value = FillParameter(Me._CdCategorie)},
        New SqlParameter("@CdReference", SqlDbType.VarChar, 10) With {.Value = FillParameter(Me._CdReference)},
        New SqlParameter("@Remisable", SqlDbType.Bit) With {.Value = FillParameter(Me._Remisable)},
        New SqlParameter("@CdCompteBudgetaire", SqlDbType.Int) With {.Value = If(Me._CdCompteBudgetaire = 0, DBNull.Value, CObj(Me._CdCompteBudgetaire))},
        New SqlParameter("@CdCompteAnalytique", SqlDbType.Int) With {.Value = If(Me._CdCompteAnalytique = 0, DBNull.Value, CObj(Me._CdCompteAnalytique))},
        New SqlParameter("@CdSecteurTVA", SqlDbType.Int) With {.Value = FillParameter(Me._CdSecteurTva)},
        New SqlParameter("@IdentifiantTechnique", SqlDbType.VarChar, 15) With {.Value = FillParameter(Me._IdentifiantTechnique)},
        New SqlParameter("@RythmeFacturation", SqlDbType.Char, 1) With {.Value = FillParameter(Me._RythmeFacturation)})
      Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
      ' Sur une insertion, la procédure rend la clé créée.
      If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdTarifArticle.Value))
      Return success
    End Function

    Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)

      If e Is Nothing Then Throw New ArgumentNullException("e")

      MyBase.OnValidating(e)

      ' The mandatory-field checks stop at the first failure, so the user sees one warning at a
      ' time.
      If String.IsNullOrEmpty(Me.CodeOrganisme) Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code organisme propiétaire de ce tarif est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      If String.IsNullOrEmpty(_CdReference) Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code reférence de ce tarif est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      If _CdSecteurTva = 0 Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le secteur TVA est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      If String.IsNullOrEmpty(_Libelle) Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le libellé de ce tarif est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      If _DtDebValidite = Date.MinValue Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité de ce tarif est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      ' Date.MinValue means open-ended. When an end date is set it must be strictly after the
      ' start date, so the shortest valid period ends the day after it starts.
      If _DtFinValidite <> Date.MinValue Then
        If _DtFinValidite <= _DtDebValidite Then
          UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité de ce tarif ne peut être inférieure ou égale à la date de début de validité !")
          e.Validated = False
          Exit Sub
        End If
      End If

      If String.IsNullOrEmpty(_RythmeFacturation) Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le rythme de facturation de ce tarif est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      ' Check Secteur Tva
      If _CdSecteurTva > 0 Then
        ' The sector and account checks below do not exit, so several warnings can be shown in one
        ' pass and the overlap and invoice checks still run.
        Dim sect As SecteurTva = SecteurTva.GetSecteurTva(_CdSecteurTva)
        ' Only the tarif's start date is checked. The sector must begin on or before it and, when
        ' it has an end date, end on or after it.
        If sect.DateDebutValidite > _DtDebValidite Or (sect.DateFinValidite <> Date.MinValue And sect.DateFinValidite < _DtDebValidite) Then
          UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le secteur TVA '{0}' n'est pas actif à la date du {1} et ne peut par conséquent pas être affecté à ce tarif !", sect.LibelleComplet, _DtDebValidite.ToShortDateString())
          e.Validated = False
        End If
      End If

      ' check Compte Budgetaire
      If _CdCompteBudgetaire > 0 Then
        ' Same activity rule as for the VAT sector, applied to the budget account at the tarif's
        ' start date.
        Dim cpt As CompteBudgetaire = Me.CompteBudgetaire
        If cpt.DateDebutValidite > _DtDebValidite Or (cpt.DateFinValidite <> Date.MinValue And cpt.DateFinValidite < _DtDebValidite) Then
          UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le compte budgetaire '{0}' n'est pas actif à la date du {1} et ne peut par conséquent pas être affecté à ce tarif !", cpt.LibelleComplet, _DtDebValidite.ToShortDateString())
          e.Validated = False
        End If
      End If

      ' check Compte Analytique
      If _CdCompteAnalytique > 0 Then
        Dim cpt As CompteAnalytique = Me.CompteAnalytique
        ' Same activity rule, applied to the analytic account.
        If cpt.DateDebutValidite > _DtDebValidite Or (cpt.DateFinValidite <> Date.MinValue And cpt.DateFinValidite < _DtDebValidite) Then
          UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le compte analytique '{0}' n'est pas actif à la date du {1} et ne peut par conséquent pas être affecté à ce tarif !", cpt.LibelleComplet, _DtDebValidite.ToShortDateString())
          e.Validated = False
        End If
      End If

      ' Overlap and invoice coherence are both checked in the database, so reaching this point
      ' costs two queries.
      If EstChevauchement(Me) Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de ce tarif est incompatible avec les autres périodes de ce type de tarif !")
        e.Validated = False
        Exit Sub
      End If

      If EstIncoherentDateFacture(Me) Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de ce tarif est incompatible avec des factures utilisant ce tarif !")
        e.Validated = False
      End If

    End Sub

    ''' <summary>
    ''' Empêche de supprimer une tarif déjà utilisé dans une facture.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
      ' Deletion is refused, with a critical message, as soon as one invoice uses the tarif; the
      ' database is queried on each call.
      If Me.EstUtilise Then
        UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "Le tarif '{1} ({0})' ne peut être supprimé car il est utilisé dans des factures !", Me.IdTarifArticle, Me.Libelle)
        Return False
      Else
        Return MyBase.Delete()
      End If
    End Function

    ''' <summary>
    ''' Retourne l'identifiant technique absolu (ou semi-absolu) de cette instance entité/objet métier.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
      Get
        Return Me.IdTarifArticle.ToNumberInvariantString()
      End Get
    End Property

    ''' <summary>
    ''' Retourne le type métier de la classe en cours.
    ''' </summary>
    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Tarif d'un article"
      End Get
    End Property

    ''' <summary>
    ''' Retourne l'id du tarif d'un article dans la base.
    ''' </summary>
    Public ReadOnly Property IdTarifArticle() As Integer
      Get
        Return CInt(Me.DatabasePrimaryKeyValue)
      End Get
    End Property

    ''' <summary>
    ''' Retourne ou définit l'ogranisme proprietaire/gestionnaire du tarif.
    ''' </summary>
    Public Overloads Property Organisme() As Organisme
      Get
        Return MyBase.Organisme
      End Get
      Set(ByVal value As Organisme)
        MyBase.Organisme = value
      End Set
    End Property

    ''' <summary>
    ''' Retourne ou définit le code de l'ogranisme proprietaire/gestionnaire du tarif.
    ''' </summary>
    Public Overloads Property CodeOrganisme() As String
      Get
        Return MyBase.CodeOrganisme
      End Get
      Set(ByVal value As String)
        MyBase.CodeOrganisme = value
      End Set
    End Property

    ''' <summary>
    ''' Retourne ou définit le libellé du tarif.
    ''' </summary>
    Public Property Libelle() As String
      Get
        Return Me._Libelle
      End Get
      Set(ByVal value As String)
        If Not Object.Equals(_Libelle, value) Then
          Me.OnPropertyChanging("Libelle", "LibellePrixHT")
          _Libelle = value
          Me.OnPropertyChanged("Libelle", "LibellePrixHT")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne ou définit le montant unit. HT de cet article/tarif.
    ''' </summary>
    Public Property MontantUnitHT() As Decimal
      Get
        Return Me._MontantUnitHT
      End Get
      Set(ByVal value As Decimal)
        If Not _MontantUnitHT.Equals(value) Then
          Me.OnPropertyChanging("MontantUnitHT", "LibellePrixHT", "LibelleReferencePrixHT", "EstNouveauMontant")
          _MontantUnitHT = value
          Me.OnPropertyChanged("MontantUnitHT", "LibellePrixHT", "LibelleReferencePrixHT", "EstNouveauMontant")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Chaîne de caractères contenant le libellé du tarif et son montant.
    ''' Ce libellé ne doit pas être utilisé pour écrire dans la base.
    ''' Il sert uniquement à un affichage correct du libellé dans l'interface utilisateur.
    ''' Par conséquent, la valeur de cette propriétée ne doit servir que pour être lu et en aucun cas être définie par programmation ou autre !
    ''' </summary>
    Public ReadOnly Property LibellePrixHT() As String
      Get
        ' Empty when the label is empty or the amount is zero, so a zero-priced tarif shows no
        ' label. Example: label " Forfait " and 12.5 give "Forfait [ 12.50 ]", with the amount in
        ' the current culture's currency format.
        Return If(String.IsNullOrEmpty(_Libelle) Or _MontantUnitHT = 0.0D, String.Empty, ("{1} [ {0:C2} ]".ToFormat(_MontantUnitHT, _Libelle.Trim)))
      End Get
    End Property

    ''' <summary>
    ''' Chaîne de caractères contenant le libellé de la reférence, le libellé du tarif et son montant.
    ''' Ce reférence/libellé ne doit pas être utilisé pour écrire dans la base.
    ''' Il sert uniquement à un affichage correct du libellé dans l'interface utilisateur.
    ''' Par conséquent, la valeur de cette propriétée ne doit servir que pour être lu et en aucun cas être définie par programmation ou autre !
    ''' </summary>
    Public ReadOnly Property LibelleReferencePrixHT() As String
      Get
        ' Same rule as LibellePrixHT, with the category/reference code in front. Example:
        ' "AB___123 : Forfait [ 12.50 ]", with the amount in the current culture's currency
        ' format.
        Return If(String.IsNullOrEmpty(_Libelle) Or _MontantUnitHT = 0.0D Or String.IsNullOrEmpty(Me.CodeCatRefComplet), String.Empty, ("{2} : {1} [ {0:C2} ]".ToFormat(_MontantUnitHT, _Libelle.Trim, CodeCatRefComplet)))
      End Get
    End Property

    ''' <summary>
    ''' Retourne ou définit la date de début de validité de ce tarif.
    ''' </summary>
    Public Property DateDebutValidite() As Date
      Get
        Return Me._DtDebValidite
      End Get
      Set(ByVal value As Date)
        If Not _DtDebValidite.Equals(value) Then
          Me.OnPropertyChanging("DateDebutValidite")
          _DtDebValidite = value
          Me.OnPropertyChanged("DateDebutValidite")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne ou définit la date de fin de validité de ce tarif.
    ''' </summary>
    Public Property DateFinValidite() As Date
      Get
        Return Me._DtFinValidite
      End Get
      Set(ByVal value As Date)
        If Not _DtFinValidite.Equals(value) Then
          Me.OnPropertyChanging("DateFinValidite")
          _DtFinValidite = value
          Me.OnPropertyChanged("DateFinValidite")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne ou définit le code categorie de l'article/produit .
    ''' </summary>
    Public Property CodeCategorie() As String
      Get
        ' The getter trims, but the setter stores the value as given and compares it untrimmed.
        ' Assigning the same code with extra spaces therefore still raises change notifications.
        If (String.IsNullOrEmpty(_CdCategorie)) Then Return String.Empty
        Return _CdCategorie.Trim
      End Get
      Set(ByVal value As String)
        If Not Object.Equals(_CdCategorie, value) Then
          Me.OnPropertyChanging("CodeCategorie", "CodeCatRefComplet", "Categorie", "Reference")
          _CdCategorie = value
          Me.OnPropertyChanged("CodeCategorie", "CodeCatRefComplet", "Categorie", "Reference")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne ou définit le code reference de l'article/produit .
    ''' </summary>
    Public Property CodeReference() As String
      Get
        If (String.IsNullOrEmpty(_CdReference)) Then Return String.Empty
        Return _CdReference.Trim
      End Get
      Set(ByVal value As String)
        If Not Object.Equals(_CdReference, value) Then
          Me.OnPropertyChanging("CodeReference", "CodeCatRefComplet", "Reference")
          _CdReference = value
          Me.OnPropertyChanged("CodeReference", "CodeCatRefComplet", "Reference")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne le code catégorie et le code reférence complet de cet article/produit
    ''' séparés par des '_'.
    ''' </summary>
    Public ReadOnly Property CodeCatRefComplet() As String
      Get
        Dim _return As String = String.Empty
        ' The category is trimmed and padded with underscores to five characters, then the trimmed
        ' reference follows. Example: "AB" and "123" give "AB___123". A category of five
        ' characters or more is not shortened.
        _return &= Me.CodeCategorie.PadRight(5, "_"c) & Me.CodeReference
        Return _return
      End Get
    End Property

    ''' <summary>
    ''' Retourne ou définit si cet article/tarif est remisable.
    ''' </summary>
    Public Property Remisable() As Boolean
      Get
        Return Me._Remisable
      End Get
      Set(ByVal value As Boolean)
        If Not _Remisable.Equals(value) Then
          Me.OnPropertyChanging("Remisable")
          _Remisable = value
          Me.OnPropertyChanged("Remisable")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne le compte budgetaire de cet article/tarif.
    ''' </summary>
    Public ReadOnly Property CompteBudgetaire() As CompteBudgetaire
      Get
        Return Facturation.Objets.CompteBudgetaire.GetCompteBudgetaire(_CdCompteBudgetaire)
      End Get
    End Property

    ''' <summary>
    ''' Retourne ou définit l'Id du compte budgetaire de ce tarif/article.
    ''' </summary>
    Public Property CodeCompteBudgetaire() As Integer
      Get
        Return Me._CdCompteBudgetaire
      End Get
      Set(ByVal value As Integer)

        Dim compte As Integer
        ' An id with no existing account is stored as 0 (no account) instead of raising, so an
        ' invalid assignment silently clears the account.
        If Facturation.Objets.CompteBudgetaire.CompteBudgetaireExists(value) Then
          compte = value
        Else
          compte = 0
        End If

        If Not _CdCompteBudgetaire.Equals(compte) Then
          Me.OnPropertyChanging("CodeCompteBudgetaire", "CompteBudgetaire", "NumeroCompteBudgetaire", "LibelleCompteBudgetaire")
          _CdCompteBudgetaire = compte
          Me.OnPropertyChanged("CodeCompteBudgetaire", "CompteBudgetaire", "NumeroCompteBudgetaire", "LibelleCompteBudgetaire")
        End If

      End Set
    End Property

    ''' <summary>
    ''' Retourne le numero du compte budgetaire de ce tarif/article.
    ''' </summary>
    Public ReadOnly Property NumeroCompteBudgetaire() As String
      Get
        Dim compte As CompteBudgetaire = Me.CompteBudgetaire
        If compte IsNot Nothing Then
          Return compte.NumeroCompte
        Else
          Return String.Empty
        End If

      End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé du compte budgetaire de ce tarif/article.
    ''' </summary>
    Public ReadOnly Property LibelleCompteBudgetaire() As String
      Get
        Dim compte As CompteBudgetaire = Me.CompteBudgetaire
        If compte IsNot Nothing Then
          Return compte.Libelle
        Else
          Return String.Empty
        End If

      End Get
    End Property

    ''' <summary>
    ''' Retourne le compte analytique de cet article/tarif.
    ''' </summary>
    Public ReadOnly Property CompteAnalytique() As CompteAnalytique
      Get
        Return Facturation.Objets.CompteAnalytique.GetCompteAnalytique(_CdCompteAnalytique)
      End Get
    End Property

    ''' <summary>
    ''' Retourne ou définit l'Id du compte analytique.
    ''' </summary>
    Public Property CodeCompteAnalytique() As Integer
      Get
        Return Me._CdCompteAnalytique
      End Get
      Set(ByVal value As Integer)

        Dim compte As Integer
        ' Unknown ids are stored as 0, as for the budget account.
        If Facturation.Objets.CompteAnalytique.CompteAnalytiqueExists(value) Then
          compte = value
        Else
          compte = 0
        End If

        If Not _CdCompteAnalytique.Equals(compte) Then
          Me.OnPropertyChanging("CodeCompteAnalytique", "CompteAnalytique", "NumeroCompteAnalytique", "LibelleCompteAnalytique")
          _CdCompteAnalytique = compte
          Me.OnPropertyChanged("CodeCompteAnalytique", "CompteAnalytique", "NumeroCompteAnalytique", "LibelleCompteAnalytique")
        End If

      End Set
    End Property

    ''' <summary>
    ''' Retourne le numero du compte analytique de ce tarif/article.
    ''' </summary>
    Public ReadOnly Property NumeroCompteAnalytique() As String
      Get
        Dim compte As CompteAnalytique = Me.CompteAnalytique
        If compte IsNot Nothing Then
          Return compte.NumeroCompte
        Else
          Return String.Empty
        End If

      End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé du compte analytique de ce tarif/article.
    ''' </summary>
    Public ReadOnly Property LibelleCompteAnalytique() As String
      Get
        Dim compte As CompteAnalytique = Me.CompteAnalytique
        If compte IsNot Nothing Then
          Return compte.Libelle
        Else
          Return String.Empty
        End If

      End Get
    End Property

    ''' <summary>
    ''' Retourne la TVA et le secteur TVA de l'article.
    ''' </summary>
    Public ReadOnly Property Tva() As SecteurTva
      Get
        Return SecteurTva.GetSecteurTva(_CdSecteurTva)
      End Get
    End Property

    ''' <summary>
    ''' Retourne ou définit l'Id du secteur TVA de ce tarif.
    ''' </summary>
    Public Property CodeIdSecteurTva() As Integer
      Get
        Return Me._CdSecteurTva
      End Get
      Set(ByVal value As Integer)

        ' Unknown sector ids are stored as 0, which OnValidating then rejects as a missing VAT
        ' sector.
        Dim newValue As Integer = If(SecteurTva.SecteurTvaExists(value), value, 0)
        If Not Me._CdSecteurTva.Equals(newValue) Then
          Me.OnPropertyChanging("Tva", "CodeIdSecteurTva", "CodeTva", "TypeSecteurTva", "LibelleTva", "LibelleCompletTva", "TauxTva")
          Me._CdSecteurTva = newValue
          Me.OnPropertyChanged("Tva", "CodeIdSecteurTva", "CodeTva", "TypeSecteurTva", "LibelleTva", "LibelleCompletTva", "TauxTva")
        End If

      End Set
    End Property

    ''' <summary>
    ''' Retourne le code de la TVA.
    ''' </summary>
    Public ReadOnly Property CodeTva() As String
      Get
        Dim sect As SecteurTva = Tva
        Return If(sect Is Nothing, String.Empty, sect.CodeTva)
      End Get
    End Property

    ''' <summary>
    ''' Retourne le type de secteur TVA de cet article.
    ''' </summary>
    Public ReadOnly Property TypeSecteurTva() As String
      Get
        Dim sect As SecteurTva = Tva
        Return If(sect Is Nothing, String.Empty, sect.TypeSecteurTva)
      End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé de la TVA.
    ''' </summary>
    Public ReadOnly Property LibelleTva() As String
      Get
        Dim sect As SecteurTva = Tva
        Return If(sect Is Nothing, String.Empty, sect.Libelle)
      End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé complet de la TVA.
    ''' </summary>
    Public ReadOnly Property LibelleCompletTva() As String
      Get
        Dim sect As SecteurTva = Tva
        Return If(sect Is Nothing, String.Empty, sect.LibelleComplet)
      End Get
    End Property

    ''' <summary>
    ''' Retourne le taux de la TVA.
    ''' </summary>
    Public ReadOnly Property TauxTva() As Decimal
      Get
        Dim sect As SecteurTva = Tva
        Return If(sect Is Nothing, 0.0D, sect.TauxTva)
      End Get
    End Property

    ''' <summary>
    ''' Retourne l'identifiant de cet article/produit dans la base de transvertion.
    ''' </summary>
    Public ReadOnly Property IdentifiantTechnique() As String
      Get
        Return _IdentifiantTechnique
      End Get
    End Property

    ''' <summary>
    ''' Retourne ou définit le rythme de facturation de ce tarif en fonction de la période de facturation.
    ''' Le rythme de facturation doit être initialisé avec la valeur d'un code issu de 'REF_FACT_DIVERS'
    ''' avec COTYPEF = 'RYFA'.
    ''' </summary>
    Public Property RythmeFacturation() As String
      Get
        Return _RythmeFacturation
      End Get
      Set(ByVal value As String)
        If Not Object.Equals(_RythmeFacturation, value) Then
          Me.OnPropertyChanging("RythmeFacturation", "RythmeFacturationLibelle")
          _RythmeFacturation = value
          Me.OnPropertyChanged("RythmeFacturation", "RythmeFacturationLibelle")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne le libellé correspondant au code du rythme de facturation du tarif.
    ''' Si la propriétée 'RythmeFacturation' pointe sur une chaine vide ou null, alors
    ''' retourne une chaine vide, en cas d'erreur retourne '## ERROR ##'.
    ''' </summary>
    Public ReadOnly Property RythmeFacturationLibelle() As String
      Get
        If String.IsNullOrEmpty(_RythmeFacturation) Then
          Return String.Empty
        End If

        Dim _dico As RythmeFacturationDictionary = RythmeFacturationDictionary.NewInstance()
        Dim refDiv As RefFacturationDivers = Nothing
        ' A code missing from the rhythm dictionary yields the literal "## ERROR ##" rather than
        ' an exception. A new dictionary instance is obtained on each read.
        If _dico.TryGetValue(_RythmeFacturation, refDiv) Then
          Return refDiv.LibRef
        Else
          Return "## ERROR ##"
        End If

      End Get
    End Property

    ''' <summary>
    ''' Retourne True si cet article est utilisé dans au moins une facture, False sinon.
    ''' </summary>
    Public ReadOnly Property EstUtilise() As Boolean
      Get
        Return TarifArticle.IsUsed(Me)
      End Get
    End Property

    ''' <summary>
    ''' Retourne le rang de ce tarif dans sa categorie/reference et en fonction des dates de chaque tarif.
    ''' </summary>
    ''' <remarks>
    ''' Un rang est toujours supérieur ou égal à 1. Dans le cas d'une erreur, cette propriétés retourne toujours zéro (0).
    ''' </remarks>
    Public ReadOnly Property Rang() As Int32
      Get
        MajRangOldMontant()
        Return _Rang
      End Get
    End Property

    ''' <summary>
    ''' Retourne True si l'article est le premier dans la categorie, False sinon.
    ''' </summary>
    Public ReadOnly Property EstPremierDansCategorie() As Boolean
      Get
        Return Me.Rang = 1
      End Get
    End Property

    ''' <summary>
    ''' Retourne True si l'article est le dernier dans la categorie, False sinon.
    ''' </summary>
    Public ReadOnly Property EstDernierDansCategorie() As Boolean
      Get
        ' Rang is evaluated first and refreshes _NbTarifs through MajRangOldMontant. Reading
        ' _NbTarifs before Rang would use the count left by the previous access.
        Return Me.Rang = Me._NbTarifs
      End Get
    End Property

    ''' <summary>
    ''' Retourne la categorie de cet article.
    ''' </summary>
    Public ReadOnly Property Categorie() As CategorieArticle
      Get
        Return CategorieArticle.GetCategorieArticle(Organisme, CodeCategorie)
      End Get
    End Property

    ''' <summary>
    ''' Retourne la reference de cet article.
    ''' </summary>
    Public ReadOnly Property Reference() As ReferenceArticle
      Get
        Dim cat As CategorieArticle = Me.Categorie
        If cat Is Nothing Then
          Return Nothing
        Else
          Return ReferenceArticle.GetReferenceArticle(cat, CodeReference)
        End If
      End Get
    End Property

    ''' <summary>
    ''' Retourne le type special de cette reference/article.
    ''' </summary>
    Public ReadOnly Property TypeSpecial() As String
      Get
        Dim ref As ReferenceArticle = Me.Reference
        Return If(ref Is Nothing, String.Empty, ref.TypeSpecial)
      End Get
    End Property

    ''' <summary>
    ''' Retourne True si cet article est une Cotisation Volontaire d'Organisme, False sinon.
    ''' </summary>
    Public ReadOnly Property IsCvo() As Boolean
      Get
        ' False when the tarif has no reference, since TypeSpecial is then empty.
        Return Me.TypeSpecial.StartsWith("CV")
      End Get
    End Property

    ''' <summary>
    ''' Retourne True si cet article est un forfait Coopératives Informatiques et Environnement, False sinon.
    ''' </summary>
    Public ReadOnly Property IsForfaitCIE() As Boolean
      Get
        ' Both codes also start with "CV", so every CIE package is also a CVO.
        Select Case Me.TypeSpecial
          Case "CVBF", "CVOF"
            Return True
          Case Else
            Return False
        End Select
      End Get
    End Property

    ''' <summary>
    ''' Retourne True si le nouveau montant du tarif est différent de l'ancien montant.
    ''' </summary>
    Public ReadOnly Property EstNouveauMontant() As Boolean
      Get
        ' For a first tarif the previous amount is 0, so any nonzero amount counts as new.
        Return Me.LastMontantHT <> Me._MontantUnitHT
      End Get
    End Property

    ''' <summary>
    ''' Retourne le montant HT de l'ancien tarif.
    ''' </summary>
    ''' <remarks>
    ''' Retourne le montant de l'ancien tarif de cette même categorie et reference ou s'il s'agit d'un
    ''' premier tarif : 0 (zéro). Toujours 0 (zéro) en cas d'erreur.
    ''' </remarks>
    Public ReadOnly Property LastMontantHT() As Decimal
      Get
        MajRangOldMontant()
        Return _OldMontantHT
      End Get
    End Property

    ''' <summary>
    ''' Retourne le produit correspondant à cet article dans la table produit BELLEMEX.
    ''' </summary>
    Public ReadOnly Property ProdBellemex() As Produit
      Get
        ' The loaded flag is set even when no product is found, so a missing product is not
        ' queried again until the row is reloaded.
        If Not _LoadedProdBellemex Then
          LoadProduitBellemex()
        End If
        Return _ProdtBellemex
      End Get
    End Property

    ''' <summary>
    ''' Retourne le code de la TVA codé en dur associé à cet article/produit via la table produit BELLEMEX.
    ''' </summary>
    Public ReadOnly Property ProduitBellemexCodeTva() As String
      Get
        Return If(Me.ProdBellemex Is Nothing, String.Empty, Me.ProdBellemex.CodeTvaLibelle)
      End Get
    End Property

    ''' <summary>
    ''' Retourne le compte analytique de cet article/produit associé via la table produit BELLEMEX.
    ''' </summary>
    Public ReadOnly Property ProduitBellemexCodeAnalytique() As String
      Get
        Return If(Me.ProdBellemex Is Nothing, String.Empty, Me.ProdBellemex.CompteAnalytique)
      End Get
    End Property

    Public ReadOnly Property LienHttpBellemex() As Uri
      Get

        ' Nothing when the tarif has no technical identifier or no product matches it.
        If String.IsNullOrEmpty(_IdentifiantTechnique) Then
          Return Nothing
        End If

        ' Load produit pour avoir son Id
        Dim prod As Produit = Produit.LoadIdentifiantTechnique(_IdentifiantTechnique)
        ' Unlike ProdBellemex, this loads the product afresh on every read instead of using the
        ' cached one.
        If prod Is Nothing Then
          Return Nothing
        End If

        Return BellemexUriBuilder.BuildProductUri(prod.IdProduit)

      End Get
    End Property

    ''' <summary>
    ''' Retourne le produit/article correspondant à cet article/tarif dans le plan comptable.
    ''' </summary>
    Public ReadOnly Property ProdMuse() As ProduitMuse
      Get
        ' Same lazy rule as ProdBellemex. The lookup key depends on the end date at first load (see
        ' LoadProduitMuse), and changing DateFinValidite afterwards does not reload the product.
        If Not _LoadedProdMuse Then
          LoadProduitMuse()
        End If
        Return _ProdMuse
      End Get
    End Property

    ''' <summary>
    ''' Retourne True si le produit/article associé (via la table produit MUSE) à cet article
    ''' est remisable, False sinon.
    ''' </summary>
    Public ReadOnly Property ProdMuseRemisable() As Boolean
      Get
        ' Only the exact value "O" counts as discountable.
        Return (Me.ProdMuse IsNot Nothing) AndAlso (Me.ProdMuse.Remisable = "O")
      End Get
    End Property

    ''' <summary>
    ''' Retourne le code d'imputation comptable du produit/article associé (via la table produit MUSE) à cet article/produit.
    ''' </summary>
    Public ReadOnly Property ProdMuseCodeImputation() As String
      Get
        Return If(Me.ProdMuse Is Nothing, String.Empty, Me.ProdMuse.CodeImputation)
      End Get
    End Property

    Public ReadOnly Property ProdMuseCompteExterne() As String
      Get
        Return If(Me.ProdMuse Is Nothing, String.Empty, Me.ProdMuse.CompteExterne)
      End Get
    End Property

    ''' <summary>
    ''' Retourne le nom de section analytique du produit/article associé (via la table produit MUSE) à cet article/produit/tarif.
    ''' </summary>
    Public ReadOnly Property ProdMuseSectionAnalytique() As String
      Get
        Return If(Me.ProdMuse Is Nothing, String.Empty, Me.ProdMuse.SectionAnalytique)
      End Get
    End Property


    ''' <summary>
    ''' Recomputes rank, previous amount and tarif count from the database on every call. Rang and
    ''' LastMontantHT both call it, so each read of either property reloads the tarif collection.
    ''' </summary>
    Private Sub MajRangOldMontant()

      ' Rang
      _Rang = 0
      ' Everything is reset first, so an unknown category or reference, or a tarif missing from
      ' the collection, leaves rank 0 and previous amount 0.
      _OldMontantHT = 0.0D
      _NbTarifs = 0

      Dim cat As CategorieArticle
      If Not CategorieArticle.CategorieArticleExists(Me.Organisme, Me.CodeCategorie) Then
        Exit Sub
      Else
        cat = CategorieArticle.GetCategorieArticle(Me.Organisme, Me.CodeCategorie)
      End If

      Dim ref As ReferenceArticle
      If Not ReferenceArticle.ReferenceArticleExists(cat, Me.CodeReference) Then
        Exit Sub
      Else
        ref = ReferenceArticle.GetReferenceArticle(cat, Me.CodeReference)
      End If

      Dim cltTarif As TarifArticleCollection = TarifArticleCollection.Load(ref)
      Dim i As Integer = 1
      Dim oldMontant As Decimal = 0.0D
      ' The count covers every tarif of the reference, even when the current tarif is not found
      ' among them.
      _NbTarifs = cltTarif.Count

      ' Ranks are 1-based in order of start date. The LINQ sort is stable, so tarifs with the same
      ' start date keep their collection order. Example: tarifs at 10.00, 12.00 and 15.00 in date
      ' order give the third one rank 3 and previous amount 12.00; the first gets rank 1 and
      ' previous amount 0.
      For Each trf As TarifArticle In From t As TarifArticle In cltTarif Order By t.DateDebutValidite

        ' Matching is by id only, so an unsaved tarif whose id is absent from the collection keeps
        ' rank 0.
        If trf.IdTarifArticle = Me.IdTarifArticle Then
          _Rang = i
          _OldMontantHT = oldMontant
          Exit Sub
        Else
          i += 1
          oldMontant = trf._MontantUnitHT
        End If

      Next

    End Sub

    ''' <summary>
    ''' Retourne True si le montant du tarif testé n'est pas le dernier montant validité
    ''' car un nouveau tarif a été créé et validé, False sinon.
    ''' </summary>
    ''' <param name="dtPieceComptable">Date de piece comptable à tester.</param>
    ''' <param name="exerciceComptable">Exercice comptable.</param>
    Public Overloads Function EstAncienTarif(ByVal dtPieceComptable As Date, ByVal exerciceComptable As Annee) As Boolean

      ' Date.MinValue counts as a missing piece date.
      If dtPieceComptable = Date.MinValue Then
        Throw New ArgumentNullException("dtPieceComptable")
      End If

      If exerciceComptable Is Nothing Then
        Throw New ArgumentNullException("exerciceComptable")
      End If

      ' dtMax is the earlier of the piece date and the last day of the accounting year, so a piece
      ' dated after the year end is judged at the year end.
      Dim dtMax As Date = exerciceComptable.DernierJour
      If dtMax > dtPieceComptable Then
        dtMax = dtPieceComptable
      End If

      ' A tarif starting exactly on dtMax passes this check but is left out of the loop below by
      ' its strict comparison, so the function then returns False.
      If dtMax < Me.DateDebutValidite Then
        Throw New InvalidOperationException("La date maximum pour déterminer si le tarif est ancien ne peut être inférieure à la date de début de validité du tarif testé.")
      End If


      ' Unsaved tarifs (id 0) and open-ended tarifs are never old. These returns come after the
      ' argument checks, so bad arguments still throw for them.
      If Me.IdTarifArticle = 0 Then
        ' Un nouveau tarif n'est jamais ancien.
        Return False

      ElseIf Me.DateFinValidite = Date.MinValue Then
        ' Ne peut être un ancien tarif tant que la date de fin de validité est vierge.
        Return False
      End If

      ' Decimal.MinValue marks that no reference amount has been taken yet; the first tarif of the
      ' sorted sequence sets it.
      Dim OldTarifMontant As Decimal = Decimal.MinValue
      Dim ref As ReferenceArticle = Me.Reference
      If ref Is Nothing Then Return False

      Dim cltTarif As TarifArticleCollection = TarifArticleCollection.Load(ref)
      If cltTarif Is Nothing Then Return False

      ' Only tarifs that start strictly before dtMax take part, newest first, so the first one
      ' seen is the tarif in force just before that date. Example: A at 10.00, then B at 12.00,
      ' both starting before dtMax. B is seen first and sets the reference amount to 12.00. When A
      ' is reached, 10.00 <> 12.00 gives True. When the current tarif is itself the newest, it is
      ' compared with its own amount and the result is False.
      For Each trf As TarifArticle In From t As TarifArticle In cltTarif Where t.DateDebutValidite < dtMax Order By t.DateDebutValidite Descending

        ' On initialise le montant à tester
        If OldTarifMontant = Decimal.MinValue Then OldTarifMontant = trf.MontantUnitHT

        ' Comparé à l'instance courante
        If trf.IdTarifArticle = Me.IdTarifArticle Then
          ' Les deux montants doivent être complétements diffents
          Return Me.MontantUnitHT <> OldTarifMontant

        End If

      Next

      ' Also reached when the current tarif is not among the loaded tarifs that start before
      ' dtMax.
      Return False

    End Function

    Private Sub LoadProduitBellemex()
      _ProdtBellemex = Produit.LoadIdentifiantTechnique(_IdentifiantTechnique)
      _LoadedProdBellemex = True
    End Sub

    Private Sub LoadProduitMuse()
      ' Tarifs with an end date set before the cut-off date are looked up in the accounting plan
      ' by their category/reference code. Open-ended tarifs and those ending on or after it are
      ' looked up by technical identifier. Both operands of And are always evaluated.
      _ProdMuse = If(_DtFinValidite < New Date(2016, 1, 1) And _DtFinValidite <> Date.MinValue, _
                     ProduitMuse.Load(Me.Comptabilite, Me.CodeCatRefComplet), _
                     ProduitMuse.Load(Me.Comptabilite, _IdentifiantTechnique))
      _LoadedProdMuse = True
    End Sub

    ''' <summary>
    ''' Compare deux classes et retourne True si elles sont identiques, 
    ''' False sinon.
    ''' </summary>
    Public Shared Operator =(ByVal trf1 As TarifArticle, ByVal trf2 As TarifArticle) As Boolean
      If trf1 Is Nothing Or trf2 Is Nothing Then
        Return False
      Else
        Return trf1.Equals(trf2)
      End If
    End Operator

    Public Shared Operator <>(ByVal trf1 As TarifArticle, ByVal trf2 As TarifArticle) As Boolean
      If trf1 Is Nothing Or trf2 Is Nothing Then
        Return True
      Else
        Return Not trf1.Equals(trf2)
      End If
    End Operator

    Public Shared Operator <=(ByVal trf1 As TarifArticle, ByVal trf2 As TarifArticle) As Boolean
      If trf1 Is Nothing Then Throw New ArgumentNullException("trf1")
      If trf2 Is Nothing Then Throw New ArgumentNullException("trf2")

      Return trf1.CompareTo(trf2) <= 0
    End Operator

    Public Shared Operator <(ByVal trf1 As TarifArticle, ByVal trf2 As TarifArticle) As Boolean
      If trf1 Is Nothing Then Throw New ArgumentNullException("trf1")
      If trf2 Is Nothing Then Throw New ArgumentNullException("trf2")

      Return trf1.CompareTo(trf2) < 0
    End Operator

    Public Shared Operator >(ByVal trf1 As TarifArticle, ByVal trf2 As TarifArticle) As Boolean
      If trf1 Is Nothing Then Throw New ArgumentNullException("trf1")
      If trf2 Is Nothing Then Throw New ArgumentNullException("trf2")

      Return trf1.CompareTo(trf2) > 0
    End Operator

    Public Shared Operator >=(ByVal trf1 As TarifArticle, ByVal trf2 As TarifArticle) As Boolean
      If trf1 Is Nothing Then Throw New ArgumentNullException("trf1")
      If trf2 Is Nothing Then Throw New ArgumentNullException("trf2")

      Return trf1.CompareTo(trf2) >= 0
    End Operator


#Region " Load entity "

    ''' <summary>
    ''' Read datas (and returns datarow) from database.
    ''' </summary>
    Private Shared Function ReadData(ByVal idTarif As Integer) As DataRow

      Dim db As GallaTor.Data.SqlServer.SqlServerWorker = InterServicesDataWorker.NewInstance()

      Return db.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_TARIF_ARTICLE", New SqlParameter("@IdTarifArticle", idTarif))

    End Function

    Private Shared Overloads Function Load(ByVal idTarif As Integer) As TarifArticle

      ' Nothing when the id has no row.
      Dim dRow As DataRow = ReadData(idTarif)
      If dRow IsNot Nothing Then
        Return New TarifArticle(dRow, 1)
      Else
        Return Nothing
      End If

    End Function

    Public Overloads Shared Function Load(ByVal dtActif As Date, ByVal ref As ReferenceArticle) As TarifArticle

      ' Date.MinValue stands for an unset date and is rejected like a null argument.
      If dtActif = Date.MinValue Then
        Throw New ArgumentNullException("dtActif")
      End If

      If ref Is Nothing Then
        Throw New ArgumentNullException("ref")
      End If

      Return Load(dtActif, ref.CodeOrganisme, ref.CodeCategorie, ref.IdReference)


    End Function

    Public Overloads Shared Function Load(ByVal dtActif As Date, ByVal cdOrganisme As String, ByVal cdCategorie As String, ByVal cdReference As String) As TarifArticle

      Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      ' The time part of dtActif is dropped, so any time on the same day finds the same tarif.
      ' Returns Nothing when no tarif is active for that day.
      Dim dRow As DataRow = db.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_TARIF_ARTICLE_ActifCategorieReferenceOrganisme", _
                                          New SqlParameter("@Dt", dtActif.Date), New SqlParameter("@CdCategorie", cdCategorie), _
                                          New SqlParameter("@CdReference", cdReference), New SqlParameter("@CdOrganisme", cdOrganisme))
      db = Nothing

      If dRow IsNot Nothing Then
        Return New TarifArticle(dRow, 1)
      Else
        Return Nothing
      End If

    End Function

    ''' <summary>
    ''' Test si un tarif est utilisé (ou pas) dans au moins une facture.
    ''' </summary>
    Public Shared Function IsUsed(ByVal tarif As TarifArticle) As Boolean

      If tarif Is Nothing Then
        Throw New ArgumentNullException("tarif")
      End If

      Dim nb As Integer = CInt(InterServicesDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getused_FAC_TARIF_ARTICLE", _
                                       New SqlParameter("@CdTarifArticle", tarif.IdTarifArticle)))

      Return nb > 0

    End Function

    ''' <summary>
    ''' Test le chevauchement d'un tarif avec au moins un autre tarif de même categorie/reference
    ''' sur une même période (plus ou moins étendue) de validité.
    ''' </summary>
    Public Shared Function EstChevauchement(ByVal tarif As TarifArticle) As Boolean

      If tarif Is Nothing Then
        Throw New ArgumentNullException("tarif")
      End If

      ' Paramètres
      Dim prmIdTarifArticle As New SqlParameter("@IdTarifArticle", SqlDbType.Int)
      Dim prmDtDebValidite As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
      Dim prmDtFinValidite As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
      ' SqlClient truncates values longer than the declared sizes before sending them.
      Dim prmCdOrganisme As New SqlParameter("@CdOrganisme", SqlDbType.Char, 5)
      Dim prmCdCategorie As New SqlParameter("@CdCategorie", SqlDbType.VarChar, 5)
      Dim prmCdReference As New SqlParameter("@CdReference", SqlDbType.VarChar, 10)

      ' Lance le test
      Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      prmIdTarifArticle.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.IdTarifArticle)
      prmDtDebValidite.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.DateDebutValidite)
      prmDtFinValidite.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.DateFinValidite)
      prmCdOrganisme.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.CodeOrganisme)
      prmCdCategorie.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.CodeCategorie)
      prmCdReference.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.CodeReference)

      Dim nb As Integer = CInt(db.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getchevauchement_FAC_TARIF_ARTICLE", _
                                                prmIdTarifArticle, prmDtDebValidite, prmDtFinValidite, prmCdOrganisme, prmCdCategorie, prmCdReference))

      Return nb > 0

    End Function

    ''' <summary>
    ''' Test la cohérence entre la modification de la date de validité des articles et les dates de facturation.
    ''' </summary>
    ''' <returns>True si une incohérence existe, dans ce cas la modif de la date de validité de l’article n’est pas autorisée. False sinon.</returns>
    Public Shared Function EstIncoherentDateFacture(ByVal tarif As TarifArticle) As Boolean

      If tarif Is Nothing Then
        Throw New ArgumentNullException("tarif")
      End If

      ' Paramètres
      Dim prmIdTarifArticle As New SqlParameter("@CdTarifArticle", SqlDbType.Int)
      Dim prmDtDebValidite As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
      Dim prmDtFinValidite As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)

      ' Lance le test
      Dim db As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      ' Here the id goes to a parameter named @CdTarifArticle, as in IsUsed, while
      ' EstChevauchement names it @IdTarifArticle. Each name must match its stored procedure.
      prmIdTarifArticle.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.IdTarifArticle)
      prmDtDebValidite.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.DateDebutValidite)
      prmDtFinValidite.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(tarif.DateFinValidite)

      Dim nb As Integer = CInt(db.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_getIncoherentDtFact_FAC_TARIF_ARTICLE", _
                                                prmIdTarifArticle, prmDtDebValidite, prmDtFinValidite))

      Return nb > 0

    End Function


#Region " Cache entity "

    ''' <summary>
    ''' Retourne un dictionnaire contenant un cache de cet objet.
    ''' </summary>
    Private Shared ReadOnly Property Dictionary() As TarifArticleDictionary
      Get
        ' Created on first use and again after ResetDictionary.
        If _DicTarifArticle Is Nothing Then
          _DicTarifArticle = New TarifArticleDictionary()
        End If
        Return _DicTarifArticle
      End Get
    End Property

    Public Shared Function GetTarifArticle(ByVal idTarif As Integer) As TarifArticle

      Dim temp As TarifArticle = Nothing
      ' Returns the cached instance itself, shared by every caller, with the data as it was when
      ' loaded.
      If Dictionary.TryGetValue(idTarif, temp) Then
        Return temp
      End If

      ' Si le tarif n'est pas dans le cache du dictionnaire.
      ' Alors, on le charge.
      UpdateDictionary(idTarif)

      ' An id missing from the database is not cached, so each request for it queries the database
      ' again.
      If Dictionary.TryGetValue(idTarif, temp) Then
        Return temp
      Else
        Return Nothing
      End If

    End Function

    Public Shared Function TarifArticleExists(ByVal idTarif As Integer) As Boolean

      If Dictionary.ContainsKey(idTarif) Then
        Return True
      End If

      ' Si le tarif n'est pas dans le cache du dictionnaire.
      ' Alors, on le charge.
      UpdateDictionary(idTarif)

      ' Puis, on reteste.
      Return Dictionary.ContainsKey(idTarif)

    End Function

    Private Shared Sub UpdateDictionary(ByVal idTarif As Integer)

      ' Only called after a cache miss. Dictionary.Add throws on a duplicate key, so calling it
      ' for an id already cached would fail.
      Dim trf As TarifArticle = Load(idTarif)

      ' Si le tarif existe alors, ajout au cache.
      If trf IsNot Nothing Then Dictionary.Add(idTarif, trf)

    End Sub

    ''' <summary>
    ''' Réinitialise le dictionnaire contenant un cache de cet entité avec ses données chargées.
    ''' </summary>
    Public Shared Sub ResetDictionary()
      ' The cache is rebuilt lazily on next access through the Dictionary property.
      _DicTarifArticle = Nothing
    End Sub

    ''' <summary>
    ''' Dictionnaire contenant un cache de TarifArticle avec les données de chacun
    ''' au moment de leur chargement. 
    ''' </summary>
    ''' <remarks>
    ''' A utiliser seulement pour des contrôles/vérifications lorsqu'un ou plusieurs
    ''' champs de chaque instance mise en cache ne sont jamais sujets à modification
    ''' ou si ces changements sont acceptés.
    ''' </remarks>
    <Serializable()> _
    Private NotInheritable Class TarifArticleDictionary
      Inherits Dictionary(Of Integer, TarifArticle)

      Public Sub New()
        MyBase.New()
      End Sub

      Public Sub New(ByVal queryResult As IEnumerable(Of TarifArticle))

        For Each trf As TarifArticle In queryResult
          ' Each tarif is keyed by its id; two tarifs with the same id in queryResult make Add
          ' throw.
          MyBase.Add(trf.IdTarifArticle, trf)
        Next

      End Sub

#Region " Serialisation "

      ''' <summary>
      ''' Constructeur utile à la Serialisation
      ''' </summary>
      Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
      End Sub

      <Security.SecurityCritical()> _
      Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
      End Sub

#End Region

    End Class

    ''' <summary>
    ''' Réprésente un dictionnaire en cache contenant les tarifs articles.
    ''' </summary>
    Private Shared _DicTarifArticle As TarifArticleDictionary = Nothing

#End Region

#End Region


  End Class


End Namespace
