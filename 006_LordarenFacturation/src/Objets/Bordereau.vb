' Holds one bordereau of payments: it is read through a stored procedure into header fields and
' written back through another. The related payments, invoices, CVO balance and per-herd
' statistics are loaded lazily, each on first access through the property that guards its _Loaded_
' flag. Validation and ATM reversal are the main state changes, and validation rewrites every
' linked payment and invoice before reloading. For export, BuildEchantillon can split the invoices
' into a sample bordereau and a remainder bordereau by herd. The binary form is written and read
' field by field, so the two serializer methods must stay in the same order.
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Data
Imports GallaTor.FastSerializer
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' State falls into three groups: header fields stored in the database, related data loaded on
    ''' demand, and sample-split fields that only the export path uses and that are never persisted.
    ''' </summary>
    <Serializable()> Public NotInheritable Class Bordereau : Inherits BaseLordarenUpdatableDataEntity : Implements ICopyable(Of Bordereau), IElementBordereauAtm : Implements IExportableFacturation

#Region "Champs privés"
        ''' <summary>
        ''' Saved using its two-digit notation and displayed in LibelleAnneeComptable using its
        ''' four-digit notation; Nothing fails validation.
        ''' </summary>
        Private _AnneeCompta As Annee
        ''' <summary>
        ''' A value of 0 (Nothing for Int16) counts as "no number": LibelleNumeroOrdre then shows
        ''' "N/A" and LibelleNumeroBordereauComplet returns an empty string.
        ''' </summary>
        Private _NumOrdre As Int16
        ''' <summary>
        ''' Code used as the key into TypePaiementDictionary for its label and as the filter when
        ''' ChargerPaiements looks for candidate payments; it is saved as a single character.
        ''' </summary>
        Private _TypeBordereau As String

        Private _DtEmission As Date
        Private _DtValidation As Date

        ''' <summary>
        ''' Only the code is stored; TypeCotisation and all its derived labels resolve the object
        ''' again from this code on every read, and 0 means no type.
        ''' </summary>
        Private _CdTypeCotisation As Integer

        ''' <summary>
        ''' 0 means the bordereau is not reversed to an ATM bordereau: EstReverseAtm tests for a
        ''' positive value and the save sends NULL for 0.
        ''' </summary>
        Private _CdBordereauATM As Integer
        ''' <summary>
        ''' Object matching _CdBordereauATM, loaded together with the row; the two fields are always
        ''' set and cleared together by MajReversementATM.
        ''' </summary>
        Private _BordereauATM As BordereauAtm

        ''' <summary>
        ''' One-character code that picks the sort order in ChargerPaiements and is the key for its
        ''' label in ModeTriBordereauDictionary.
        ''' </summary>
        Private _ModeTri As String

        ''' <summary>
        ''' Date the accounting file was sent; MajValidationBordereau clears it and its user
        ''' whenever validation is set or removed.
        ''' </summary>
        Private _DtTransFichierCompta As Date
        Private _UserTransFichierCompta As String

        ''' <summary>
        ''' Cached aggregates read from and saved to the row: the payment total and count come from
        ''' CalculateTotalPaiement, and the title count and completeness flag come from
        ''' LoadRelatedStats.
        ''' </summary>
        Private _MontantTotal As Decimal
        Private _NbPaiements As Integer
        Private _NbTitresRenseignes As Integer
        Private _TitresCompletes As Boolean

        Private _DtEncaisCompta As Date
        Private _UserEncaisCompta As String
        Private _NumRemise As String

        ''' <summary>
        ''' Each _Loaded_ flag guards one lazy load: while False, the next read of the matching
        ''' property queries again, and setting it to False is how CalculerTotaux forces a refresh.
        ''' </summary>
        Private _Loaded_Paiements As Boolean
        Private _Paiements As PaiementCollection

        Private _Loaded_Factures As Boolean
        Private _Factures As FactureCollection

        ''' <summary>
        ''' These statistics are computed together from the invoices in one pass of LoadRelatedStats
        ''' and are only valid while _Loaded_Stats is True.
        ''' </summary>
        Private _Loaded_Stats As Boolean
        Private _FacturesRegroupementMuse As FactureCollection
        Private _TotalHT As Decimal
        Private _TotalTVA As Decimal
        Private _TotalTTC As Decimal
        Private _NbTiers As Integer
        Private _NbTitres As Integer

        Private _Loaded_BilanCVO As Boolean
        Private _BilanCVO As BilanCvoBordereau
        ''' <summary>
        ''' Complet for bordereaux made by the constructors and Partiel for the sample and remainder
        ''' built by LoadPourDemandePartielle.
        ''' </summary>
        Private _ModeCreationBordereau As ModeBordereau

        ''' <summary>
        ''' The sample-split fields are excluded by NonSerialized and are not written by
        ''' InternalSerializeOwnedData either, so a deserialized copy has no sample until
        ''' BuildEchantillon runs again.
        ''' </summary>
        <NonSerialized()> Private _BordEchantillon As Bordereau
        <NonSerialized()> Private _BordReste As Bordereau
        <NonSerialized()> Private _NbEchantillon As Integer
#End Region

        ''' <summary>
        ''' New, unsaved bordereau: the base receives the administrator rule first and the manager
        ''' rule for the other three slots, the same tuple as the row constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New(RegleAutorisationEntite.Administrateur, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire)
            _ModeCreationBordereau = ModeBordereau.Complet
        End Sub

        ''' <summary>
        ''' Only Load calls this constructor, passing the row read by ReadData with row position 1.
        ''' </summary>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.Administrateur, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire, RegleAutorisationEntite.Gestionnaire, dRow, rowPosition)
            _ModeCreationBordereau = ModeBordereau.Complet
        End Sub

#Region "Serialisation binaire"

        ''' <summary>
        ''' Serialization constructor required by the runtime serialization pattern; it only hands
        ''' the data to the base.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Fields are written in a fixed order that InternalDeserializeOwnedData reads back with
        ''' the matching read calls, so any field added here must be added there at the same
        ''' position and with a matching type.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

            ' The base data is written before this class's fields, and the reader restores it in
            ' the same order.
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            ' appel à la méthode de base pour qu'elle puisse sérialiser ses données
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteObject(Me._AnneeCompta)
            writer.WriteOptimized(Me._NumOrdre)
            writer.WriteOptimized(Me._TypeBordereau)

            writer.WriteOptimized(Me._DtEmission)
            writer.WriteOptimized(Me._DtValidation)

            writer.WriteOptimized(Me._CdTypeCotisation)

            writer.WriteOptimized(Me._CdBordereauATM)
            writer.WriteObject(Me._BordereauATM)

            writer.WriteOptimized(Me._ModeTri)

            writer.WriteOptimized(Me._DtTransFichierCompta)
            writer.WriteOptimized(Me._UserTransFichierCompta)

            writer.WriteOptimized(Me._MontantTotal)
            writer.WriteOptimized(Me._NbPaiements)
            writer.WriteOptimized(Me._NbTitresRenseignes)
            ' The completeness flag uses the plain boolean write, which pairs with ReadBoolean on
            ' the other side.
            writer.Write(Me._TitresCompletes)

            writer.WriteOptimized(Me._DtEncaisCompta)
            writer.WriteOptimized(Me._UserEncaisCompta)
            writer.WriteOptimized(Me._NumRemise)

            ' Each loaded flag is written just before its collection, so a deserialized object
            ' knows whether it still has to query the database on first access.
            writer.Write(Me._Loaded_Paiements)
            writer.WriteObject(Me._Paiements)

            writer.Write(Me._Loaded_Factures)
            writer.WriteObject(Me._Factures)

            writer.Write(Me._Loaded_Stats)
            writer.WriteObject(Me._FacturesRegroupementMuse)
            writer.WriteOptimized(Me._TotalHT)
            writer.WriteOptimized(Me._TotalTVA)
            writer.WriteOptimized(Me._TotalTTC)
            writer.WriteOptimized(Me._NbTiers)
            writer.WriteOptimized(Me._NbTitres)

            writer.Write(Me._Loaded_BilanCVO)
            writer.WriteObject(Me._BilanCVO)
            ' The enum is written as an Int32 and converted back from Int32 on read.
            writer.WriteOptimized(CInt(Me._ModeCreationBordereau))

        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData read for read; a mismatch in order or type shifts
        ''' every following value.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

            ' appel à la méthode de base pour la désérialisation des ses données
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _AnneeCompta = CType(.ReadObject(), Annee)
                _NumOrdre = .ReadOptimizedInt16
                _TypeBordereau = .ReadOptimizedString

                _DtEmission = .ReadOptimizedDateTime
                _DtValidation = .ReadOptimizedDateTime

                _CdTypeCotisation = .ReadOptimizedInt32

                _CdBordereauATM = .ReadOptimizedInt32
                _BordereauATM = CType(.ReadObject, BordereauAtm)

                _ModeTri = .ReadOptimizedString

                _DtTransFichierCompta = .ReadOptimizedDateTime
                _UserTransFichierCompta = .ReadOptimizedString

                _MontantTotal = .ReadOptimizedDecimal
                _NbPaiements = .ReadOptimizedInt32
                _NbTitresRenseignes = .ReadOptimizedInt32
                _TitresCompletes = .ReadBoolean

                _DtEncaisCompta = .ReadOptimizedDateTime
                _UserEncaisCompta = .ReadOptimizedString
                _NumRemise = .ReadOptimizedString

                _Loaded_Paiements = .ReadBoolean
                _Paiements = CType(.ReadObject, PaiementCollection)
                ' Event subscriptions are not part of the written data, so the list-change handler
                ' is attached again to each restored collection to keep raising Paiements change
                ' notifications.
                If _Paiements IsNot Nothing Then AddHandler _Paiements.ListChanged, AddressOf HandleSubCollectionsListChanged

                _Loaded_Factures = .ReadBoolean
                _Factures = CType(.ReadObject, FactureCollection)
                If _Factures IsNot Nothing Then AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

                _Loaded_Stats = .ReadBoolean
                ' The grouped invoice collection gets no handler; it is derived data that
                ' LoadRelatedStats rebuilds.
                _FacturesRegroupementMuse = CType(.ReadObject, FactureCollection)
                _TotalHT = .ReadOptimizedDecimal
                _TotalTVA = .ReadOptimizedDecimal
                _TotalTTC = .ReadOptimizedDecimal
                _NbTiers = .ReadOptimizedInt32
                _NbTitres = .ReadOptimizedInt32

                _Loaded_BilanCVO = .ReadBoolean
                _BilanCVO = CType(.ReadObject, BilanCvoBordereau)

                _ModeCreationBordereau = CType(.ReadOptimizedInt32, ModeBordereau)
            End With
        End Sub

#End Region

#Region "Fonctions outillage - ICoyable"
        ''' <summary>
        ''' Shadows the base Copy so that callers get a typed Bordereau; the work is done by the
        ''' base CopyCore.
        ''' </summary>
        Public Shadows Function Copy() As Bordereau Implements ICopyable(Of Bordereau).Copy
            Return CType(MyBase.CopyCore, Bordereau)
        End Function
#End Region

#Region "Spécif IEntityCvo"
        ''' <summary>
        ''' Every CVO member in this region reads through BilanCvo, so the first access loads the
        ''' balance from the database or creates an empty one.
        ''' </summary>
        Public ReadOnly Property TypePiece As TypeBilanCvo Implements IEntityCvo.TypePiece
            Get
                Return TypeBilanCvo.Bordereau
            End Get
        End Property

        Public ReadOnly Property LibelleTypePiece As String Implements IEntityCvo.LibelleTypePiece
            Get
                Return "Bordereau"
            End Get
        End Property

        ''' <summary>
        ''' A bordereau's date as a CVO document is its emission date.
        ''' </summary>
        Public ReadOnly Property DatePiece As Date Implements IEntityCvo.DatePiece
            Get
                Return DateEmission
            End Get
        End Property

        Public ReadOnly Property LibellePiece As String Implements IEntityCvo.LibellePiece
            Get
                Return LibelleNumeroBordereauComplet
            End Get
        End Property

        ''' <summary>
        ''' Like the amounts below, this needs BilanCvo to be non-Nothing, which LoadRelatedBilanCvo
        ''' ensures by creating a balance when none is stored.
        ''' </summary>
        Public ReadOnly Property HasCvo As Boolean Implements IEntityCvo.HasCvo
            Get
                Return BilanCvo.HasCvo
            End Get
        End Property

        Public ReadOnly Property CvoBovin As MontantCvo Implements IEntityCvo.CvoBovin
            Get
                Return BilanCvo.CvoBovin
            End Get
        End Property
        Public ReadOnly Property CvoForfaitBovin As MontantCvo Implements IEntityCvo.CvoForfaitBovin
            Get
                Return BilanCvo.CvoForfaitBovin
            End Get
        End Property

        Public ReadOnly Property CvoOvin As MontantCvo Implements IEntityCvo.CvoOvin
            Get
                Return BilanCvo.CvoOvin
            End Get
        End Property

        Public ReadOnly Property CvoCaprin As MontantCvo Implements IEntityCvo.CvoCaprin
            Get
                Return BilanCvo.CvoCaprin
            End Get
        End Property

        Public ReadOnly Property CvoOvinCaprin As MontantCvo Implements IEntityCvo.CvoOvinCaprin
            Get
                Return BilanCvo.CvoOvinCaprin
            End Get
        End Property
        Public ReadOnly Property CvoForfaitOC As MontantCvo Implements IEntityCvo.CvoForfaitOC
            Get
                Return BilanCvo.CvoForfaitOC
            End Get
        End Property
        Public ReadOnly Property CvoEquin As MontantCvo Implements IEntityCvo.CvoEquin
            Get
                Return BilanCvo.CvoEquin
            End Get
        End Property

        Public ReadOnly Property CvoVolaille As MontantCvo Implements IEntityCvo.CvoVolaille
            Get
                Return BilanCvo.CvoVolaille
            End Get
        End Property

        Public ReadOnly Property CvoTotal As MontantCvo Implements IEntityCvo.CvoTotal
            Get
                Return BilanCvo.CvoTotal
            End Get
        End Property

        Public ReadOnly Property CvoNombreEspeces As Integer Implements IEntityCvo.CvoNombreEspeces
            Get
                Return BilanCvo.CvoNombreEspeces
            End Get
        End Property

        Public ReadOnly Property EspeceDictionary As EspeceCvoDictionary Implements IEntityCvo.EspeceDictionary
            Get
                Return BilanCvo.EspeceDictionary
            End Get
        End Property

#End Region

#Region "Spécif IElementBordereauAtm"
        ''' <summary>
        ''' True only for a positive ATM code; FillEntityFromDataRow sets the code to 0 when the ATM
        ''' bordereau cannot be loaded, so such a row reads as not reversed.
        ''' </summary>
        Public ReadOnly Property EstReverseAtm As Boolean Implements IReversementCvo.EstReverseAtm
            Get
                Return _CdBordereauATM > 0
            End Get
        End Property

        ''' <summary>
        ''' Rejects a Nothing argument up front, because MajReversementATM reads a Nothing bordereau
        ''' as a request to remove the reversal.
        ''' </summary>
        Public Function ReverserAtm(bord As BordereauAtm) As Boolean Implements IReversementCvo.ReverserAtm
            If bord Is Nothing Then Throw New ArgumentNullException(NameOf(bord))

            Return MajReversementATM(bord)
        End Function

        ''' <summary>
        ''' Passes Nothing, which skips the consistency checks in MajReversementATM, so this call
        ''' always returns True.
        ''' </summary>
        Public Function OterReversementAtm() As Boolean Implements IReversementCvo.OterReversementAtm
            Return MajReversementATM(Nothing)
        End Function
#End Region

#Region "Spécif IExportableFacturation"
        ''' <summary>
        ''' Campaign year of the contribution type; Nothing when no type is set.
        ''' </summary>
        Public ReadOnly Property Campagne As Annee Implements IReversementCvo.Campagne
            Get
                Return AnneeCampagne
            End Get
        End Property

        ''' <summary>
        ''' Always 0 for a bordereau; only the bordereau code identifies this element.
        ''' </summary>
        Public ReadOnly Property CodeDemandeFacturation As Integer Implements IElementBordereauAtm.CodeDemandeFacturation
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property CodeBordereau As Integer Implements IElementBordereauAtm.CodeBordereau
            Get
                Return IdBordereau
            End Get
        End Property

        ''' <summary>
        ''' The export members below map this bordereau onto the export lot contract: constant type
        ''' codes plus header values already held here.
        ''' </summary>
        Friend ReadOnly Property TypeBaseLot As TypeLotExportFacturation Implements IExportableFacturation.TypeBaseLot
            Get
                Return TypeLotExportFacturation.Bordereau
            End Get
        End Property

        Friend ReadOnly Property ComptabiliteLot As Comptabilite Implements IExportableFacturation.ComptabiliteLot
            Get
                Return Comptabilite
            End Get
        End Property

        ''' <summary>
        ''' Constant invoice type code for every bordereau lot.
        ''' </summary>
        Friend ReadOnly Property TypeFactureLot As String Implements IExportableFacturation.TypeFactureLot
            Get
                Return "F"
            End Get
        End Property

        Friend ReadOnly Property LibelleTypeLot As String Implements IExportableFacturation.LibelleTypeLot
            Get
                Return LibelleTypeBordereau
            End Get
        End Property

        Friend ReadOnly Property Titre As String Implements IExportableFacturation.Titre
            Get
                Return LibelleTypeCotisation
            End Get
        End Property

        ''' <summary>
        ''' Goes through Factures, so an export read triggers the lazy invoice load.
        ''' </summary>
        Friend ReadOnly Property FacturesLot As FactureCollection Implements IExportableFacturation.FacturesLot
            Get
                Return Factures
            End Get
        End Property

        Friend ReadOnly Property DateLotMuse As Date Implements IExportableFacturation.DateLotMuse
            Get
                Return DateEmission
            End Get
        End Property

        Friend ReadOnly Property LibelleCompletLot As String Implements IExportableFacturation.LibelleCompletLot
            Get
                Return LibelleNumeroBordereauComplet
            End Get
        End Property

        ''' <summary>
        ''' Returns the single bellemex prefix shared by all invoice categories. It returns an empty
        ''' string when there are no invoices. Two or more distinct prefixes throw
        ''' AmbigusBellemexPrefixException. Example: prefixes A, A give "A"; A, B throw.
        ''' </summary>
        Friend Function GivePrefixeBellemexLot() As String
            ' The empty string also covers the case where Factures is Nothing.
            If Factures Is Nothing OrElse Factures.Count = 0 Then
                Return String.Empty
            End If

            ' Each invoice is projected to its category and grouped by prefix, so only distinct
            ' prefixes remain; an invoice whose Prestation or Categorie is Nothing raises a
            ' NullReferenceException during enumeration.
            Dim res =
                From f In Factures
                Select cat = f.Prestation.Categorie
                Group By PrefixeCategorieBellemex = cat.PrefixeCategorieBellemex Into Group
                Select PrefixeCategorieBellemex

            ' The query is deferred, so Any, Count and First each enumerate the invoices and group
            ' them again.
            If Not res.Any Then
                Return String.Empty
            Else
                If res.Count() = 1 Then
                    Return res.First
                Else
                    Throw New AmbigusBellemexPrefixException(Me)
                End If
            End If
        End Function

        ''' <summary>
        ''' Private explicit implementation for the interface; code inside the assembly calls the
        ''' Friend method directly, and both paths give the same result.
        ''' </summary>
        Private Function GivePrefixeBellemexLot_() As String Implements IExportableFacturation.GivePrefixeBellemexLot
            Return GivePrefixeBellemexLot()
        End Function

        Friend ReadOnly Property OrganismeLot As Organisme Implements IExportableFacturation.OrganismeLot
            Get
                Return Organisme
            End Get
        End Property

        ''' <summary>
        ''' Echantillon, ResteEchantillon and NombreEchantillon stay Nothing or 0 until
        ''' BuildEchantillon actually splits the invoices.
        ''' </summary>
        Friend ReadOnly Property Echantillon As IExportableFacturation Implements IExportableFacturation.Echantillon
            Get
                Return _BordEchantillon
            End Get
        End Property

        Friend ReadOnly Property ResteEchantillon As IExportableFacturation Implements IExportableFacturation.ResteEchantillon
            Get
                Return _BordReste
            End Get
        End Property

        Friend ReadOnly Property NombreEchantillon As Integer Implements IExportableFacturation.NombreEchantillon
            Get
                Return _NbEchantillon
            End Get
        End Property

        Friend ReadOnly Property HasEchantillon As Boolean Implements IExportableFacturation.HasEchantillon
            Get
                Return _BordEchantillon IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Resets the previous split first, so a call that exits early never leaves an old sample
        ''' behind. Invoices are grouped by herd number and the groups are ordered by that number;
        ''' the first nbEchantillon herds go to the sample and all later herds to the remainder.
        ''' Example: herds C, A, B with nbEchantillon 2 give a sample of A and B and a remainder of
        ''' C. With nbEchantillon 3 the remainder would be empty and nothing is built.
        ''' </summary>
        Friend Sub BuildEchantillon(nbEchantillon As Integer)

            _BordEchantillon = Nothing
            _BordReste = Nothing
            _NbEchantillon = 0

            ' A count of zero or less means no sample, and the fields stay cleared.
            If nbEchantillon <= 0 Then Exit Sub

            ' Regrouper par cheptels
            Dim dicoCheptels As New Dictionary(Of String, FactureCollection)
            ' The Factures property loads the invoices if they were not read yet.
            For Each f As Facture In Me.Factures

                ' The herd number is the dictionary key; a Nothing herd number makes TryGetValue
                ' throw ArgumentNullException.
                Dim headCheptel As String = f.NumeroCheptel
                Dim colF As FactureCollection = Nothing
                If dicoCheptels.TryGetValue(headCheptel, colF) Then
                    colF.Add(f)
                Else
                    ' The herd number is also stored in the collection's Tag because the ordering
                    ' below only sees the collections, not the dictionary keys.
                    dicoCheptels.Add(headCheptel, FactureCollection.NewInstance)
                    dicoCheptels.Item(headCheptel).Tag = headCheptel
                    dicoCheptels.Item(headCheptel).Add(f)
                End If
            Next

            ' Orders the herd groups by the Tag string using the default string comparer.
            Dim res = From colF In dicoCheptels.Values Select colF Order By DirectCast(colF.Tag, String)

            Dim colFEchantillon As FactureCollection = FactureCollection.NewInstance
            Dim colFReste As FactureCollection = FactureCollection.NewInstance
            Dim compteCheptel As Integer = 0

            ' compteCheptel counts herds, not invoices, so a herd's invoices are never split
            ' between the sample and the remainder.
            For Each colF In res
                compteCheptel += 1
                For Each f In colF
                    If nbEchantillon > 0 Then
                        If compteCheptel <= nbEchantillon Then
                            colFEchantillon.Add(f)
                        Else
                            colFReste.Add(f)
                        End If
                    End If
                Next
            Next

            ' When every herd falls in the sample, splitting would add nothing, so HasEchantillon
            ' stays False.
            If colFReste.Count = 0 Then Exit Sub

            ' Each half becomes a separate in-memory Bordereau that copies the header from this
            ' one and keeps only its own subset of invoices.
            _BordEchantillon = New Bordereau
            _BordEchantillon.LoadPourDemandePartielle(Me, colFEchantillon)

            _BordReste = New Bordereau
            _BordReste.LoadPourDemandePartielle(Me, colFReste)
            ' The count is recorded only after both halves exist, so NombreEchantillon is nonzero
            ' only when HasEchantillon is True.
            _NbEchantillon = nbEchantillon
        End Sub

        Private Sub BuildEchantillon_(nbEchantillon As Integer) Implements IExportableFacturation.BuildEchantillon
            BuildEchantillon(nbEchantillon)
        End Sub

        ''' <summary>
        ''' Fills a new bordereau from a source header and an explicit invoice subset and marks it
        ''' Partiel. The header copies go through the public setters, which raise change
        ''' notifications on the new object; the emission and validation dates are assigned to the
        ''' fields directly because DateValidation has no setter.
        ''' </summary>
        Private Sub LoadPourDemandePartielle(bordSource As Bordereau, facturesPartielles As FactureCollection)

            If bordSource Is Nothing Then Throw New ArgumentNullException(NameOf(bordSource))
            If facturesPartielles Is Nothing Then Throw New ArgumentNullException(NameOf(facturesPartielles))

            With bordSource
                ' The token returned by the lock is handed back to UnlockDataStateValue at the end
                ' of the With block, after the calls made on the source.
                Dim lockDataState As Guid = .LockDateStateValue

                Organisme = .Organisme
                AnneeComptable = .AnneeComptable
                NumeroOrdre = .NumeroOrdre
                TypeBordereau = .TypeBordereau
                _DtEmission = .DateEmission
                _DtValidation = .DateValidation
                TypeCotisation = .TypeCotisation
                ModeTri = .ModeTri
                DateEnvoiFichierCompta = .DateEnvoiFichierCompta
                UserEnvoiFichierCompta = .UserEnvoiFichierCompta

                ' Marking the invoices as loaded stops the Factures getter from querying by this
                ' object's id, which would replace the subset.
                _Factures = facturesPartielles
                _Loaded_Factures = True

                .CalculerTotaux()

                .UnlockDataStateValue(lockDataState)
            End With

            _ModeCreationBordereau = ModeBordereau.Partiel
        End Sub

#End Region

#Region "Chargeur"
        ''' <summary>
        ''' Re-reads the row by the current primary key; this is the row source the base uses on a
        ''' reload.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return ReadData(IdBordereau)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>
        ''' Maps one row from the read procedure onto the fields. A NULL date becomes Nothing, which
        ''' is Date.MinValue, and that is what the Has... properties test. The payments, invoices
        ''' and stats flags are reset, so the next access reloads them for this row.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As System.Data.DataRow, rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))

            ' The primary key is set before anything else because IdBordereau, and so every later
            ' lazy load, depends on it.
            SetObjectDatabasePrimaryKeyValue(CType(dRow("IDBordereau"), Integer))

            Me._AnneeCompta = New Annee(dRow("AnneeCompta").ToString)
            Me._NumOrdre = CType(dRow("NumOrdre"), Short)
            Me._TypeBordereau = dRow("TypeBordereau").ToString

            Me._DtEmission = If(dRow.IsNull("DtEmission"), Nothing, CType(dRow("DtEmission"), Date))
            Me._DtValidation = If(dRow.IsNull("DtValidation"), Nothing, CType(dRow("DtValidation"), Date))

            Me.CodeOrganisme = dRow("CdOrganisme").ToString
            Me._CdTypeCotisation = CType(dRow("CdTypeCotisation"), Integer)

            ' The ATM bordereau is loaded as soon as the code is present. If it cannot be found,
            ' the code is forced to 0 so that the code and the object never disagree.
            If Not dRow.IsNull("CdBordereauATM") Then
                Me._CdBordereauATM = CType(dRow("CdBordereauATM"), Integer)
                Me._BordereauATM = BordereauAtm.Load(Me._CdBordereauATM)
                If Me._BordereauATM Is Nothing Then Me._CdBordereauATM = 0
            Else
                Me._CdBordereauATM = 0
                Me._BordereauATM = Nothing
            End If

            Me._ModeTri = dRow("ModeTri").ToString

            Me._DtTransFichierCompta = If(dRow.IsNull("DtEnvoiFichierCompta"), Nothing, CType(dRow("DtEnvoiFichierCompta"), Date))
            ' A NULL user becomes an empty string here, while the cash-receipt user and remittance
            ' number below stay Nothing.
            Me._UserTransFichierCompta = If(dRow.IsNull("UserEnvoiFichierCompta"), String.Empty, dRow("UserEnvoiFichierCompta").ToString)

            Me._MontantTotal = CType(dRow("MontantTotal"), Decimal)
            Me._NbPaiements = CType(dRow("NbPaiements"), Integer)
            Me._NbTitresRenseignes = CType(dRow("NbTitresRenseignes"), Integer)
            Me._TitresCompletes = CType(dRow("TitresCompletes"), Boolean)

            Me._DtEncaisCompta = If(dRow.IsNull("DtEncaisCompta"), Nothing, CType(dRow("DtEncaisCompta"), Date))
            Me._UserEncaisCompta = If(dRow.IsNull("UserEncaisCompta"), Nothing, dRow("UserEncaisCompta").ToString)
            Me._NumRemise = If(dRow.IsNull("NumRemise"), Nothing, dRow("NumRemise").ToString)

            Me._Loaded_Paiements = False
            Me._Loaded_Factures = False
            Me._Loaded_Stats = False
        End Sub
#End Region

#Region "Persistence"
        ''' <summary>
        ''' Le code comptabilité est celui de l'organisme ; un code de bordereau ATM à 0 part à NULL.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean
            ' The id is InputOutput: on insert it is sent as NULL and the procedure returns the
            ' new id, and in other modes it carries the current id.
            Dim pIdBordereau As New SqlParameter("@IdBordereau", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(IdBordereau))}
            ' One procedure handles every mode through @MODE. The amount is declared
            ' decimal(10,2), and the organism code is sent twice: once as CdOrganisme and once
            ' through its accounting code.
            Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_BORDEREAU",
                                     New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                                     New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = FillParameter(CodeComptabilite)},
                                     pIdBordereau,
                                     New SqlParameter("@AnneeCompta", SqlDbType.Char, 2) With {.Value = FillParameter(_AnneeCompta.Notation2Chiffres)},
                                     New SqlParameter("@TypeBordereau", SqlDbType.Char, 1) With {.Value = FillParameter(_TypeBordereau)},
                                     New SqlParameter("@DtEmission", SqlDbType.DateTime) With {.Value = FillParameter(_DtEmission)},
                                     New SqlParameter("@DtValidation", SqlDbType.DateTime) With {.Value = FillParameter(_DtValidation)},
                                     New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
                                     New SqlParameter("@CdTypeCotisation", SqlDbType.Int) With {.Value = FillParameter(_CdTypeCotisation)},
                                     New SqlParameter("@CdBordereauATM", SqlDbType.Int) With {.Value = If(_CdBordereauATM = 0, DBNull.Value, CObj(_CdBordereauATM))},
                                     New SqlParameter("@ModeTri", SqlDbType.Char, 1) With {.Value = FillParameter(_ModeTri)},
                                     New SqlParameter("@DtEnvoiFichierCompta", SqlDbType.DateTime) With {.Value = FillParameter(_DtTransFichierCompta)},
                                     New SqlParameter("@UserEnvoiFichierCompta", SqlDbType.VarChar, 50) With {.Value = FillParameter(_UserTransFichierCompta)},
                                     New SqlParameter("@MontantTotal", SqlDbType.Decimal) With {.Precision = 10, .Scale = 2, .Value = FillParameter(_MontantTotal)},
                                     New SqlParameter("@NbPaiements", SqlDbType.Int) With {.Value = FillParameter(_NbPaiements)},
                                     New SqlParameter("@NbTitresRenseignes", SqlDbType.Int) With {.Value = FillParameter(_NbTitresRenseignes)},
                                     New SqlParameter("@TitresCompletes", SqlDbType.Bit) With {.Value = FillParameter(_TitresCompletes)},
                                     New SqlParameter("@DtEncaisCompta", SqlDbType.DateTime) With {.Value = FillParameter(_DtEncaisCompta)},
                                     New SqlParameter("@UserEncaisCompta", SqlDbType.VarChar, 50) With {.Value = FillParameter(_UserEncaisCompta)},
                                     New SqlParameter("@NumRemise", SqlDbType.VarChar, 10) With {.Value = FillParameter(_NumRemise)})
            ' The base interprets the procedure result; the new key is applied only when that
            ' interpretation reports success.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' The returned id is adopted only on a successful insert that actually produced a
            ' non-NULL value.
            If success AndAlso mode = ModeInsert AndAlso pIdBordereau.Value IsNot Nothing AndAlso pIdBordereau.Value IsNot DBNull.Value Then
                SetObjectDatabasePrimaryKeyValue(CInt(pIdBordereau.Value))
            End If
            Return success
        End Function

        ''' <summary>
        ''' Runs after an insert, once IdBordereau holds the new key. Each payment not marked for
        ''' deletion is linked to that key and saved, and the first failed save aborts with False. A
        ''' fresh CVO balance is then built from this bordereau and saved only when it has CVO.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            For Each payt In Paiements
                If payt.DataState = DataState.Delete Then Continue For

                payt.CodeBordereau = IdBordereau
                If Not payt.SaveToDatabase Then Return False
            Next

            ' Créer le bilan CVO s'il existe
            _BilanCVO = New BilanCvoBordereau(Me)
            If _BilanCVO.HasCvo AndAlso Not _BilanCVO.SaveToDatabase Then Return False

            Return MyBase.DependanceUpdateAfterAdding
        End Function

        ''' <summary>
        ''' Payments are saved only when already loaded and dirty, which avoids loading them just to
        ''' save. Reading BilanCvo, though, loads the balance. A dirty balance without any CVO is
        ''' first marked for deletion, and the save that follows persists that state.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean

            If _Loaded_Paiements AndAlso Paiements IsNot Nothing AndAlso Paiements.IsDirty AndAlso Not Paiements.SaveToDatabase Then Return False

            If BilanCvo IsNot Nothing AndAlso BilanCvo.IsDirty Then

                If Not BilanCvo.HasCvo Then
                    If Not BilanCvo.Delete Then Return False
                End If

                If Not BilanCvo.SaveToDatabase Then Return False

            End If

            Return MyBase.DependanceUpdateBeforeModifying
        End Function

        ''' <summary>
        ''' The payments unlinked in Delete are saved here, before the bordereau row goes, and the
        ''' balance is saved only when Delete marked it for deletion.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' supprimer le bilan CVO

            If Paiements IsNot Nothing AndAlso Paiements.IsDirty AndAlso Not Paiements.SaveToDatabase Then Return False

            If BilanCvo IsNot Nothing AndAlso BilanCvo.IsDirty AndAlso BilanCvo.DataState = DataState.Delete Then
                If Not BilanCvo.SaveToDatabase Then Return False
            End If

            Return MyBase.DependanceUpdateBeforeDeleting
        End Function

        ''' <summary>
        ''' Runs the base checks first, then the local checks in a fixed order. The first failure
        ''' shows a single warning, sets Validated to False and stops, so the user sees one problem
        ''' at a time.
        ''' </summary>
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)

            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnValidating(e)

            If Not Me._AnneeCompta Is Nothing Then
            Else
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'année comptable de ce bordereau est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' This checks only that an organism, when present, has an accounting; a missing
            ' organism is caught by the later check.
            If Not Me.Organisme Is Nothing Then
                If Me.Organisme.HasComptabilite Then
                Else
                    UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'organisme rattaché à ce bordereau n'est pas valide car il n'a pas de comptabilité définie !")
                    e.Validated = False
                    Exit Sub
                End If
            End If

            If String.IsNullOrEmpty(Me._TypeBordereau) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de bordereau est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Nothing for a Date is Date.MinValue, so an emission date that was never set fails
            ' here.
            If Me._DtEmission = Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date d'émission de ce bordereau est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If Not Me.Organisme Is Nothing Then
            Else
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme émetteur de ce bordereau est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If Not Me.TypeCotisation Is Nothing Then
            Else
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de cotisation de ce bordereau est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Il ne doit pas être possible d'ôter la validation de ce bordereau déjà reversé
            If EstReverseAtm And Not HasValidation Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "On ne peut retirer la date de validation de ce borderau car il est déjà reversé à l'ATM !")
                e.Validated = False
                Exit Sub
            End If

            ' Reading Paiements loads the collection; a bordereau being deleted is allowed to have
            ' no payments.
            If Paiements.Count = 0 And Not DataState = DataState.Delete Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Ce bordereau doit comporter au moins un paiement !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Refuses deletion once validated or linked to an ATM bordereau, with both tests against
        ''' default values. Otherwise it unlinks every payment, deletes the CVO balance unless it
        ''' was never saved, and lets the base delete the row. The unlinked payments are saved later
        ''' in DependanceUpdateBeforeDeleting.
        ''' </summary>
        Public Overrides Function Delete() As Boolean

            If _DtValidation <> Nothing Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Ce bordereau ne peut être supprimé car il est validé !")
                Return False
            End If

            If _CdBordereauATM <> Nothing Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Ce bordereau ne peut être supprimé car il est rattaché à un bordereau de reversement ATM !")
                Return False
            End If

            ' désassocier des paiements
            For Each payt In Paiements
                payt.CodeBordereau = Nothing
            Next

            ' Supprimer le bilan CVO s'il existe
            If BilanCvo IsNot Nothing AndAlso BilanCvo.DataState <> DataState.Create AndAlso Not BilanCvo.Delete Then Return False

            Return MyBase.Delete

        End Function
#End Region

#Region "Identité objet métier"
        ''' <summary>
        ''' Business identity is the numeric id formatted in the invariant culture.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return IdBordereau.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Bordereau de paiements"
            End Get
        End Property
#End Region

#Region "Propriétés publiques"

        ''' <summary>
        ''' Integer view of the base primary key; Load rejects ids of 0 or less.
        ''' </summary>
        Public ReadOnly Property IdBordereau As Integer
            Get
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Like the other setters in this region, it compares with Equals and does nothing on an
        ''' unchanged value. Otherwise it raises changing, assigns and raises changed for the
        ''' property and each label derived from it.
        ''' </summary>
        Public Property AnneeComptable As Annee Implements IExportableFacturation.AnneeComptable
            Get
                Return Me._AnneeCompta
            End Get
            Set(value As Annee)
                If Not Equals(Me._AnneeCompta, value) Then
                    OnPropertyChanging({NameOf(AnneeComptable), NameOf(LibelleAnneeComptable)})
                    Me._AnneeCompta = value
                    OnPropertyChanged({NameOf(AnneeComptable), NameOf(LibelleAnneeComptable)})
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleAnneeComptable As String
            Get
                If _AnneeCompta IsNot Nothing Then
                    Return _AnneeCompta.Notation4Chiffres
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Property NumeroOrdre As Int16
            Get
                Return Me._NumOrdre
            End Get
            Set(value As Int16)
                If Not Equals(Me._NumOrdre, value) Then
                    OnPropertyChanging({NameOf(NumeroOrdre), NameOf(LibelleNumeroOrdre)})
                    Me._NumOrdre = value
                    OnPropertyChanged({NameOf(NumeroOrdre), NameOf(LibelleNumeroOrdre)})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses ToNumberFixedString with width 3, and "N/A" when the number is 0.
        ''' </summary>
        Public ReadOnly Property LibelleNumeroOrdre As String
            Get
                If _NumOrdre <> Nothing Then
                    Return _NumOrdre.ToNumberFixedString(3)
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        Public Property TypeBordereau As String
            Get
                Return Me._TypeBordereau
            End Get
            Set(value As String)
                If Not Equals(Me._TypeBordereau, value) Then
                    OnPropertyChanging({NameOf(TypeBordereau), NameOf(LibelleTypeBordereau)})
                    Me._TypeBordereau = value
                    OnPropertyChanged({NameOf(TypeBordereau), NameOf(LibelleTypeBordereau)})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Resolves the label through TypePaiementDictionary on every read; an empty type gives an
        ''' empty label.
        ''' </summary>
        Public ReadOnly Property LibelleTypeBordereau As String
            Get
                If String.IsNullOrEmpty(TypeBordereau) Then
                    Return String.Empty
                Else
                    Return TypePaiementDictionary.NewInstance.Item(_TypeBordereau).LibRef
                End If
            End Get
        End Property

        ''' <summary>
        ''' A code that GetTypeCotisation cannot resolve is ignored and the previous code stays. The
        ''' notification covers every property derived from the type, including the campaign and
        ''' species.
        ''' </summary>
        Public Property CodeTypeCotisation As Integer
            Get
                Return Me._CdTypeCotisation
            End Get
            Set(value As Integer)
                If Not Equals(Me._CdTypeCotisation, value) Then
                    If TypeCotisation.GetTypeCotisation(value) IsNot Nothing Then
                        OnPropertyChanging({NameOf(TypeCotisation), NameOf(CodeTypeCotisation), NameOf(LibelleTypeCotisation),
                                           NameOf(CodeEspece), NameOf(LibelleEspece), NameOf(LibelleAnneeCampagne), NameOf(AnneeCampagne)})
                        Me._CdTypeCotisation = value
                        OnPropertyChanged({NameOf(TypeCotisation), NameOf(CodeTypeCotisation), NameOf(LibelleTypeCotisation),
                                          NameOf(CodeEspece), NameOf(LibelleEspece), NameOf(LibelleAnneeCampagne), NameOf(AnneeCampagne)})
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' The getter resolves the object on every read. The setter stores 0 for Nothing and
        ''' otherwise stores the object's id without checking it the way CodeTypeCotisation does.
        ''' </summary>
        Public Property TypeCotisation As TypeCotisation
            Get
                Return TypeCotisation.GetTypeCotisation(_CdTypeCotisation)
            End Get
            Set(value As TypeCotisation)

                Dim valInt As Integer = If(value Is Nothing, 0, value.IdTypeCotisation)

                If Not Equals(_CdTypeCotisation, valInt) Then
                    OnPropertyChanging({NameOf(TypeCotisation), NameOf(CodeTypeCotisation), NameOf(LibelleTypeCotisation),
                                       NameOf(CodeEspece), NameOf(LibelleEspece), NameOf(LibelleAnneeCampagne), NameOf(AnneeCampagne)})
                    Me._CdTypeCotisation = valInt
                    OnPropertyChanged({NameOf(TypeCotisation), NameOf(CodeTypeCotisation), NameOf(LibelleTypeCotisation),
                                      NameOf(CodeEspece), NameOf(LibelleEspece), NameOf(LibelleAnneeCampagne), NameOf(AnneeCampagne)})
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleTypeCotisation As String
            Get
                Dim cotis = TypeCotisation
                If cotis IsNot Nothing Then Return cotis.Libelle
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property CodeEspece As String
            Get
                Dim cotis = TypeCotisation
                If cotis IsNot Nothing Then Return cotis.CodeEspece
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LibelleEspece As String
            Get
                Dim cotis = TypeCotisation
                If cotis IsNot Nothing Then Return cotis.LibelleEspece
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Nothing when no contribution type is set.
        ''' </summary>
        Public ReadOnly Property AnneeCampagne As Annee
            Get
                Dim cotis = TypeCotisation
                Return cotis?.Campagne
            End Get
        End Property

        Public ReadOnly Property LibelleAnneeCampagne As String
            Get
                Dim cotis = TypeCotisation
                If cotis IsNot Nothing Then Return cotis.LibelleCampagne
                Return String.Empty
            End Get
        End Property

        Public Property DateEmission As Date
            Get
                Return Me._DtEmission
            End Get
            Set(value As Date)
                If Not Equals(Me._DtEmission, value.Date) Then
                    OnPropertyChanging(NameOf(DateEmission))
                    Me._DtEmission = value
                    OnPropertyChanged(NameOf(DateEmission))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read-only; it changes only through ValiderBordereau and OterValidationBordereau, via
        ''' SetDateValidation.
        ''' </summary>
        Public ReadOnly Property DateValidation As Date
            Get
                Return Me._DtValidation
            End Get
        End Property

        Public ReadOnly Property CodeBordereauAtm As Integer
            Get
                Return Me._CdBordereauATM
            End Get
        End Property

        ''' <summary>
        ''' Set only by MajReversementATM or by the row load; it is Nothing whenever
        ''' CodeBordereauAtm is 0.
        ''' </summary>
        Public ReadOnly Property BordereauAtm As BordereauAtm
            Get
                Return _BordereauATM
            End Get
        End Property

        Public Property ModeTri As String
            Get
                Return Me._ModeTri
            End Get
            Set(value As String)
                If Not Equals(Me._ModeTri, value) Then
                    OnPropertyChanging({NameOf(ModeTri), NameOf(LibelleModeTri)})
                    Me._ModeTri = value
                    OnPropertyChanged({NameOf(ModeTri), NameOf(LibelleModeTri)})
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleModeTri As String
            Get
                If String.IsNullOrEmpty(Me._ModeTri) Then Return String.Empty
                Return ModeTriBordereauDictionary.NewInstance.Item(Me._ModeTri).LibRef
            End Get
        End Property

        ''' <summary>
        ''' False without an organism or an accounting year. Otherwise the organism's options are
        ''' taken on the first day of the accounting year, and the result is True only when the Muse
        ''' accounting option is set and the year compares as 2011 or later.
        ''' </summary>
        Public ReadOnly Property MustTransFichierCompta As Boolean
            Get
                If Organisme Is Nothing OrElse AnneeComptable Is Nothing Then Return False
                Return (Organisme.GetOptions(AnneeComptable.PremierJour).EstComptabiliteMuse And AnneeComptable >= 2011)
            End Get
        End Property

        'Vérifie la comptabilité de l'organisme pour la date du début de l'année comptable
        ' Une comptabilité peut cesser en cours d'année mais cela ne doit pas impacter 
        ' la gestion du bordereau puisque l'année comptable reste valide
        Public ReadOnly Property EstComptabiliteGDS As Boolean
            Get
                If Organisme Is Nothing OrElse AnneeComptable Is Nothing Then Return False
                Return Organisme.GetOptions(AnneeComptable.PremierJour).EstComptabiliteGDS
            End Get
        End Property

        Public Property DateEnvoiFichierCompta As Date
            Get
                Return Me._DtTransFichierCompta
            End Get
            Set(value As Date)
                If Not Equals(Me._DtTransFichierCompta, value) Then
                    OnPropertyChanging({NameOf(DateEnvoiFichierCompta), NameOf(HasEnvoiFichierCompta)})
                    Me._DtTransFichierCompta = value
                    OnPropertyChanged({NameOf(DateEnvoiFichierCompta), NameOf(HasEnvoiFichierCompta)})
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing for a Date is Date.MinValue, so a cleared send date reads False.
        ''' </summary>
        Public ReadOnly Property HasEnvoiFichierCompta As Boolean
            Get
                Return DateEnvoiFichierCompta <> Nothing
            End Get
        End Property

        Public Property UserEnvoiFichierCompta As String
            Get
                Return Me._UserTransFichierCompta
            End Get
            Set(value As String)
                If Not Equals(Me._UserTransFichierCompta, value) Then
                    OnPropertyChanging(NameOf(UserEnvoiFichierCompta))
                    Me._UserTransFichierCompta = value
                    OnPropertyChanged(NameOf(UserEnvoiFichierCompta))
                End If
            End Set
        End Property

        ''' <summary>
        ''' The SortType attribute sorts this icon column by HasEnvoiFichierCompta rather than by
        ''' icon value.
        ''' </summary>
        <SortType(SortType.Icone, NameOf(HasEnvoiFichierCompta))>
        Public ReadOnly Property IconeEnvoiFichierCompta As Integer
            Get
                If HasEnvoiFichierCompta Then
                    Return BasicIcons.Ok
                Else
                    Return BasicIcons.Warning
                End If
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base member with a pass-through, so reads and writes act on the base value.
        ''' </summary>
        Public Shadows Property Organisme As Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(value As Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        Public Shadows Property CodeOrganisme As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        Public Property DateEncaissementCompta As Date
            Get
                Return Me._DtEncaisCompta
            End Get
            Set(value As Date)
                If Not Equals(Me._DtEncaisCompta, value) Then
                    OnPropertyChanging({NameOf(DateEncaissementCompta), NameOf(HasEncaissementCompta), NameOf(IconeEncaissementCompta)})
                    Me._DtEncaisCompta = value
                    OnPropertyChanged({NameOf(DateEncaissementCompta), NameOf(HasEncaissementCompta), NameOf(IconeEncaissementCompta)})
                End If
            End Set
        End Property

        Public ReadOnly Property HasEncaissementCompta As Boolean
            Get
                Return DateEncaissementCompta <> Nothing
            End Get
        End Property

        Public Property UserEncaissementCompta As String
            Get
                Return Me._UserEncaisCompta
            End Get
            Set(value As String)
                If Not Equals(Me._UserEncaisCompta, value) Then
                    OnPropertyChanging(NameOf(UserEncaissementCompta))
                    Me._UserEncaisCompta = value
                    OnPropertyChanged(NameOf(UserEncaissementCompta))
                End If
            End Set
        End Property

        <SortType(SortType.Icone, NameOf(HasEncaissementCompta))>
        Public ReadOnly Property IconeEncaissementCompta As Integer
            Get
                If HasEncaissementCompta Then
                    Return BasicIcons.Ok
                Else
                    Return BasicIcons.Warning
                End If
            End Get
        End Property

        Public Property NumeroRemise As String
            Get
                Return Me._NumRemise
            End Get
            Set(value As String)
                If Not Equals(Me._NumRemise, value) Then
                    OnPropertyChanging(NameOf(NumeroRemise))
                    Me._NumRemise = value
                    OnPropertyChanged(NameOf(NumeroRemise))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lazy: the first read loads the invoices, and after that the property never returns
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Factures As FactureCollection
            Get
                LoadRelatedFactures()
                Return Me._Factures
            End Get
        End Property

        Public ReadOnly Property BilanCvo As BilanCvoBordereau
            Get
                LoadRelatedBilanCvo()
                Return Me._BilanCVO
            End Get
        End Property

        ''' <summary>
        ''' The totals come from the grouped invoices, so reading any of them can trigger both the
        ''' invoice load and the stats computation.
        ''' </summary>
        Public ReadOnly Property TotalHT As Decimal
            Get
                LoadRelatedStats()
                Return Me._TotalHT
            End Get
        End Property

        Public ReadOnly Property TotalTva As Decimal
            Get
                LoadRelatedStats()
                Return Me._TotalTVA
            End Get
        End Property

        Public ReadOnly Property TotalTtc As Decimal
            Get
                LoadRelatedStats()
                Return Me._TotalTTC
            End Get
        End Property

        Public ReadOnly Property Paiements As PaiementCollection
            Get
                LoadRelatedPaiements()
                Return Me._Paiements
            End Get
        End Property

        ''' <summary>
        ''' Cached value from the row or from CalculateTotalPaiement; reading it does not load the
        ''' payments.
        ''' </summary>
        Public ReadOnly Property NombrePaiements As Integer
            Get
                Return Me._NbPaiements
            End Get
        End Property

        Public ReadOnly Property MontantTotal As Decimal
            Get
                Return Me._MontantTotal
            End Get
        End Property

        Public ReadOnly Property NombreTitresRenseignes As Integer
            Get
                Return Me._NbTitresRenseignes
            End Get
        End Property

        Public ReadOnly Property TitresCompletes As Boolean
            Get
                Return Me._TitresCompletes
            End Get
        End Property

        ''' <summary>
        ''' NoIcon when the accounting file is not required. Otherwise Ok when titles are complete,
        ''' and Warning when they are not.
        ''' </summary>
        <SortType(SortType.Icone, NameOf(TitresCompletes))>
        Public ReadOnly Property IconeTitresCompletes As Integer
            Get
                If Not MustTransFichierCompta Then
                    Return BasicIcons.NoIcon
                Else
                    Return If(TitresCompletes, BasicIcons.Ok, BasicIcons.Warning)
                End If
            End Get
        End Property

        Public ReadOnly Property NombreTiers As Integer
            Get
                LoadRelatedStats()
                Return _NbTiers
            End Get
        End Property

        Public ReadOnly Property HasTitres As Boolean
            Get
                Return NombreTitresRenseignes > 0
            End Get
        End Property

        Public ReadOnly Property HasValidation As Boolean
            Get
                Return Me._DtValidation <> Nothing
            End Get
        End Property

        ''' <summary>
        ''' Built only when the organism has an accounting, the year is set and the order number is
        ''' nonzero. The result is "B", the order label, a dash, the accounting code and the
        ''' two-digit year; for example an order label 012, accounting code X1 and year notation 24
        ''' give "B012-X124".
        ''' </summary>
        Public ReadOnly Property LibelleNumeroBordereauComplet As String
            Get
                If Organisme IsNot Nothing AndAlso Organisme.HasComptabilite AndAlso _AnneeCompta IsNot Nothing AndAlso _NumOrdre <> Nothing Then
                    Return "B{0}-{1}{2}".ToFormatInvariant(LibelleNumeroOrdre, Organisme.CodeComptabilite, _AnneeCompta.Notation2Chiffres)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

#End Region

#Region "Propriétés internes"
        ''' <summary>
        ''' Lets export code tell a full bordereau from a sample or remainder built by
        ''' BuildEchantillon.
        ''' </summary>
        Friend ReadOnly Property ModeCreationBordereau As ModeBordereau
            Get
                Return _ModeCreationBordereau
            End Get
        End Property

#End Region


#Region "Stats"

        ''' <summary>
        ''' Grouped invoices used for statistics; reading it runs LoadRelatedStats if needed.
        ''' </summary>
        Friend ReadOnly Property FacturesRegroupementMuse As FactureCollection
            Get
                LoadRelatedStats()
                Return Me._FacturesRegroupementMuse
            End Get
        End Property

        ''' <summary>
        ''' Both dictionaries are derived from the grouped collection, so they follow the stats
        ''' cache rather than the raw invoices.
        ''' </summary>
        Public ReadOnly Property Tarifications As TarifArticleForStatsDictionary
            Get
                Return FacturesRegroupementMuse.Tarifications
            End Get
        End Property

        Public ReadOnly Property ImputationsComptables As BilanImputationComptaDictionary
            Get
                Return FacturesRegroupementMuse.ImputationsComptables
            End Get
        End Property

#End Region

#Region "Méthodes destinées aux relations fonctionnelles"

        ''' <summary>
        ''' Refreshes without forcing the stats, which are recomputed only if not already loaded.
        ''' </summary>
        Public Sub CalculerTotaux()
            CalculerTotaux(False)
        End Sub

        ''' <summary>
        ''' Reloads the payments, invoices and CVO balance from the database in that order,
        ''' recalculating the payment totals in between. The balance is loaded with refresh so that
        ''' an existing one is updated from this bordereau. The stats are rebuilt only when forced
        ''' or not yet loaded, so a caller that needs fresh totals after an invoice change must pass
        ''' True.
        ''' </summary>
        Public Sub CalculerTotaux(bForceLoadStats As Boolean)
            Me._Loaded_Paiements = False
            LoadRelatedPaiements()
            CalculateTotalPaiement()

            Me._Loaded_Factures = False
            LoadRelatedFactures()

            Me._Loaded_BilanCVO = False
            LoadRelatedBilanCvo(True)

            If bForceLoadStats Then Me._Loaded_Stats = False

            LoadRelatedStats()
        End Sub

        ' Calculer le total paiement
        Private Sub CalculateTotalPaiement()
            ' Sum of the paid amounts, which is 0 for an empty collection; a notification is
            ' raised only when the value changes.
            Dim montantTotal As Decimal = Paiements.Sum(Function(p) p.MontantPaye)
            If Not Equals(Me._MontantTotal, montantTotal) Then
                OnPropertyChanging(NameOf(MontantTotal))
                Me._MontantTotal = montantTotal
                OnPropertyChanged(NameOf(MontantTotal))
            End If

            Dim nbPaiements = Paiements.Count
            If Not Equals(Me._NbPaiements, nbPaiements) Then
                OnPropertyChanging(NameOf(NombrePaiements))
                Me._NbPaiements = nbPaiements
                OnPropertyChanged(NameOf(NombrePaiements))
            End If
        End Sub

        ''' <summary>
        ''' The handler is removed from the old collection before it is replaced, so a discarded
        ''' collection stops raising Paiements changes. A Nothing load result is replaced by an
        ''' empty collection, so Paiements is never Nothing after this.
        ''' </summary>
        Private Sub LoadRelatedPaiements()
            If Not Me._Loaded_Paiements Then
                If _Paiements IsNot Nothing Then RemoveHandler _Paiements.ListChanged, AddressOf HandleSubCollectionsListChanged

                'chargement à l'aide de la méthode partagée puisque les deux pointent sur le même bordereau
                _Paiements = PaiementCollection.Load(Me)

                If _Paiements Is Nothing Then
                    _Paiements = PaiementCollection.NewInstance
                End If

                AddHandler _Paiements.ListChanged, AddressOf HandleSubCollectionsListChanged

                Me._Loaded_Paiements = True
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as the payments: detach the old handler, load, fall back to an empty
        ''' collection, attach, mark loaded.
        ''' </summary>
        Private Sub LoadRelatedFactures()
            If Not Me._Loaded_Factures Then
                If _Factures IsNot Nothing Then RemoveHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

                _Factures = FactureCollection.Load(Me)

                If _Factures Is Nothing Then
                    _Factures = FactureCollection.NewInstance
                End If

                AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

                Me._Loaded_Factures = True
            End If
        End Sub

        'Charger par regroupement des factures sur le code bellemex du tiers
        'Ce regroupement génère un unique enregistrement dans la comptabilité GDS
        ' Par contre dans une dematerialisation muse, chaque facture génère un enregistrement
        ' Note: Ces données ne concernent que la gestion métier de stats et pas l'export comptable
        ' pour lequel il faut utiliser les propriétés Factures et Paiements
        Private Sub LoadRelatedStats()
            ' Factures is never Nothing after its lazy load, so the flag is the effective guard.
            If Not Me._Loaded_Stats AndAlso Factures IsNot Nothing Then
                'regroupement par compte tiers
                Dim dicoF As New Dictionary(Of String, FactureRegroupementMuse)()

                For Each fact In Factures
                    ' Invoices on the same herd number are merged with the += operator of
                    ' FactureRegroupementMuse, and the first invoice of each herd seeds the group
                    ' and its holder number. Example: invoices on herds H1, H1 and H2 give two
                    ' grouped rows.
                    If dicoF.ContainsKey(fact.NumeroCheptel) Then
                        dicoF(fact.NumeroCheptel) += fact
                    Else
                        Dim factRegrouped = New FactureRegroupementMuse(fact)
                        factRegrouped.NumeroTiers = fact.NumeroTiers
                        dicoF.Add(fact.NumeroCheptel, factRegrouped)
                    End If
                Next

                ' Remplace comptesTiers par une FactureCollection canonique
                _FacturesRegroupementMuse = FactureCollection.NewInstance
                ' The grouped rows are put into a FactureCollection so the statistics dictionaries
                ' can be read from it.
                For Each f In dicoF.Values
                    _FacturesRegroupementMuse.Add(f)
                Next

                ' Sommes HT, Tva, Ttc
                _TotalHT = _FacturesRegroupementMuse.Sum(Function(f) f.Net.HT)
                _TotalTVA = _FacturesRegroupementMuse.Sum(Function(f) f.Net.Tva)
                _TotalTTC = _FacturesRegroupementMuse.Sum(Function(f) f.Net.Ttc)

                ' Holders are counted by distinct bellemex code across the grouped rows. Three
                ' invoices on herds H1, H1 and H2, where both herds belong to one holder, give 2
                ' grouped rows and NbTiers = 1.
                Dim grpTiers = From fact In _FacturesRegroupementMuse
                               Group By CdBellemex = fact.Tiers.CodeBellemex Into CompteTiers = Count()
                               Select CdBellemex, CompteTiers

                _NbTiers = grpTiers.Count

                ' The title count is taken from the raw invoices, not from the grouped rows, so
                ' two titled invoices on one herd count as 2.
                Dim nbPaiements = Factures.Where(Function(f) f.HasTitre).Count
                If Not Equals(Me._NbTitresRenseignes, nbPaiements) Then
                    OnPropertyChanging(NameOf(NombreTitresRenseignes))
                    Me._NbTitresRenseignes = nbPaiements
                    OnPropertyChanged(NameOf(NombreTitresRenseignes))
                End If

                ' Complete means as many titled invoices as cached payments, with at least one
                ' payment: 4 and 4 give True, 0 and 0 give False. _NbPaiements is the cached
                ' value, so CalculateTotalPaiement must run first for this to reflect the current
                ' payments.
                Dim isComplete As Boolean = Me._NbPaiements = Me._NbTitresRenseignes And Me._NbPaiements <> 0

                If Not Equals(Me._TitresCompletes, isComplete) Then
                    OnPropertyChanging({NameOf(TitresCompletes), NameOf(IconeTitresCompletes)})
                    Me._TitresCompletes = isComplete
                    OnPropertyChanged({NameOf(TitresCompletes), NameOf(IconeTitresCompletes)})
                End If

                Me._Loaded_Stats = True
            End If
        End Sub

        ''' <summary>
        ''' Raises changing for the balance and every CVO amount, then loads the balance by id,
        ''' creating one from this bordereau when none is stored. With bRefreshBilan, an existing
        ''' balance is updated from this bordereau. The closing notification uses the KeepDatastate
        ''' variant unless the balance came out dirty, so a plain load does not by itself mark the
        ''' bordereau as changed.
        ''' </summary>
        Private Sub LoadRelatedBilanCvo(Optional bRefreshBilan As Boolean = False)
            If Not Me._Loaded_BilanCVO Then
                Dim attributesImpactes As String() = {NameOf(BilanCvo),
                    NameOf(HasCvo),
                    NameOf(CvoTotal),
                    NameOf(CvoBovin),
                    NameOf(CvoForfaitBovin),
                    NameOf(CvoOvin),
                    NameOf(CvoCaprin),
                    NameOf(CvoForfaitOC),
                    NameOf(CvoOvinCaprin),
                    NameOf(CvoEquin),
                    NameOf(CvoVolaille)}

                OnPropertyChanging(attributesImpactes)

                ' A bordereau not yet inserted loads with its current id.
                _BilanCVO = BilanCvoBordereau.Load(IdBordereau)
                If _BilanCVO Is Nothing Then
                    _BilanCVO = New BilanCvoBordereau(Me)
                ElseIf bRefreshBilan Then
                    _BilanCVO.IntegerModificationBordereau(Me)
                End If

                Me._Loaded_BilanCVO = True

                If _BilanCVO.IsDirty Then
                    OnPropertyChanged(attributesImpactes)
                Else
                    OnPropertyChangedWithKeepDatastate(attributesImpactes)
                End If

            End If
        End Sub


        ''' <summary>
        ''' The change test uses the date part of the value; both callers pass either a date or
        ''' Nothing.
        ''' </summary>
        Private Sub SetDateValidation(value As Date)
            If Not Equals(Me._DtValidation, value.Date) Then
                OnPropertyChanging({NameOf(DateValidation), NameOf(HasValidation)})
                Me._DtValidation = value
                OnPropertyChanged({NameOf(DateValidation), NameOf(HasValidation)})
            End If
        End Sub

        ''' <summary>
        ''' Refuses a second validation with a message and otherwise validates with today's date;
        ''' the work, including the save, is done in MajValidationBordereau.
        ''' </summary>
        Public Sub ValiderBordereau()

            Dim actionName = "Action interdite sur ce bordereau (ID:{0})".ToFormatInvariant(IdBordereau)

            If _DtValidation <> Nothing Then
                UserMessage.MessageCritical(actionName, "Il n'est pas possible d'enregistrer la validation du bordereau car celui-ci est déjà validé !")
                Exit Sub
            End If

            MajValidationBordereau(DateTime.Now.Date)

        End Sub

        ''' <summary>
        ''' Refuses when not validated or when already reversed to an ATM bordereau, because removal
        ''' would break the ATM link; otherwise it clears the validation through
        ''' MajValidationBordereau.
        ''' </summary>
        Public Sub OterValidationBordereau()

            Dim actionName = "Action interdite sur ce bordereau (ID:{0})".ToFormatInvariant(IdBordereau)

            If _DtValidation = Nothing Then
                UserMessage.MessageCritical(actionName, "Il n'est pas possible d'ôter la validation du bordereau car celui-ci n'est pas validé !")
                Exit Sub
            End If

            If EstReverseAtm Then
                UserMessage.MessageCritical(actionName, "On ne peut retirer la date de validation de ce borderau car il est déjà reversé à l'ATM !")
                Exit Sub
            End If

            MajValidationBordereau(Nothing)

        End Sub

        ''' <summary>
        ''' Validation and its removal share one sequence. Each payment gets type "B" and the
        ''' validation date, or has both cleared. The accounting-file send is cleared, the date and
        ''' totals are set, and the bordereau is saved. Each payment's invoice is then recomputed
        ''' and saved, and the whole object is reloaded.
        ''' </summary>
        Private Sub MajValidationBordereau(dtValidation As Date)

            ' List-change events are suspended while every payment is modified and are restored
            ' with the same token after the loop.
            Dim lockListChangedPayt = Paiements.LockListChangedEvent
            ' MAJ de la date de validation de tous les paiements
            For Each payt In Paiements
                If dtValidation = Nothing Then
                    payt.CodeTypePaiement = String.Empty
                    payt.DatePaiement = Nothing
                Else
                    payt.CodeTypePaiement = "B"
                    payt.DatePaiement = dtValidation.Date
                End If
            Next

            ' Any change of validation clears the accounting-file send, so the file has to be sent
            ' again.
            DateEnvoiFichierCompta = Nothing
            UserEnvoiFichierCompta = String.Empty

            Paiements.UnlockListChangedEvent(lockListChangedPayt)

            ' Modif de la validation du bordereau
            SetDateValidation(dtValidation)

            ' Modif des totaux
            CalculateTotalPaiement()

            ' The bordereau and its payments are saved before the invoices are touched, because
            ' the invoice a payment loads depends on the validation just written.
            SaveToDatabase()

            ' Mise à jour manuelle des factures en base associées aux paiements
            For Each payt In Paiements
                ' Invalider la facture chargée (suite au changement de validation utilisée pour charger la facture)
                payt.InvalidateLoadedFacture()

                If payt.Facture IsNot Nothing Then
                    payt.Facture.RecalculTotaux()
                    payt.Facture.SaveToDatabase()
                End If
            Next

            ' The reload resets the lazy flags, so totals and related data are re-read from the
            ' database state just written.
            Reload()

        End Sub

        ''' <summary>
        ''' -1 means no limit and is turned into a cap of 1000000 by the overload.
        ''' </summary>
        Public Function ChargerPaiements() As Boolean
            Return ChargerPaiements(-1)
        End Function

        ''' <summary>
        ''' Only an unsaved bordereau with a type and contribution type can receive payments.
        ''' Candidates are loaded by type and contribution type, sorted by ModeTri and added up to
        ''' nbMax. Example: 10 candidates with nbMax 3 add the first 3 in sort order.
        ''' </summary>
        Public Function ChargerPaiements(nbMax As Integer) As Boolean

            If nbMax = -1 Then
                nbMax = 1000000
            End If

            If Me.DataState <> DataState.Create Then
                UserMessage.MessageCritical("Action interdite", "Il n'est pas possible de charger des nouveaux paiements pour un bordereau déjà enregistré en base de données !")
                Return False
            End If

            If String.IsNullOrEmpty(_TypeBordereau) Then
                UserMessage.MessageCritical("Donnée manquante", "Il n'est pas possible de charger des nouveaux paiements si le type de bordereau n'est pas défini !")
                Return False
            End If

            If TypeCotisation Is Nothing Then
                UserMessage.MessageCritical("Donnée manquante", "Il n'est pas possible de charger des nouveaux paiements si le type de cotisation n'est pas défini !")
                Return False
            End If

            Dim colP As PaiementCollection = PaiementCollection.Load(_TypeBordereau, TypeCotisation)

            If colP Is Nothing OrElse colP.Count = 0 Then
                UserMessage.MessageWarning("Bordereau - Chargement de paiements", "Pour une cotisation de type <{0}>, aucun paiement validé par le mode <{1}> n'a pu être trouvé pour ce bordereau.", LibelleTypeCotisation, LibelleTypeBordereau)
                Return False
            End If

            ' Trier avant l'ajout
            Dim resPayt As IEnumerable(Of Paiement)
            ' "C" sorts by holder number, "V" by validation date and "O" by bellemex code. Any
            ' other mode sorts by invoice order number.
            Select Case ModeTri
                ' The "C", "O" and default keys read p.Facture, so every candidate needs a loaded
                ' invoice for the sort.
                Case "C" : resPayt = PaiementCollection.NewInstance(colP.OrderBy(Function(p) p.Facture.NumeroTiers.Numero))
                Case "V" : resPayt = PaiementCollection.NewInstance(colP.OrderBy(Function(p) p.DateValidation))
                Case "O" : resPayt = PaiementCollection.NewInstance(colP.OrderBy(Function(p) p.Facture.CodeBellemex))
                Case Else : resPayt = PaiementCollection.NewInstance(colP.OrderBy(Function(p) p.Facture.NumeroOrdre))
            End Select

            Dim compteur = 0
            With Paiements
                ' Events are suspended during the bulk add and restored once with the token.
                Dim lockEvents = .LockListChangedEvent
                For Each p In resPayt
                    .Add(p)
                    compteur += 1
                    ' The limit is tested after each add, so a nbMax of 0 or less other than -1
                    ' still adds one payment.
                    If compteur >= nbMax Then Exit For
                Next
                .UnlockListChangedEvent(lockEvents)
            End With

            ' The totals are recalculated once after the bulk add, since the events were suspended
            ' during it.
            CalculateTotalPaiement()

            UserMessage.MessageInformation("Bordereau - Chargement de paiements", "{0} paiements de type <{1}> ont été intégrés à ce bordereau.", Paiements.Count, LibelleTypeBordereau)

            Return True
        End Function

#Region "Spé ATM"

        ''' <summary>
        ''' Fixe ou retire le reversement à un bordereau de reversement ATM
        ''' </summary>
        ''' <param name="bord"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function MajReversementATM(bord As BordereauAtm) As Boolean

            ' With a target bordereau, the checks require a validation and no existing ATM link,
            ' and a failure returns False with a message. With Nothing, the checks are skipped and
            ' the link is removed.
            Dim actionName = "Bordereau - Donnée incohérente [ID: {0}]".ToFormatInvariant(IdBordereau)

            'Controle de cohérence avant reversement
            If bord IsNot Nothing Then
                If Not HasValidation Then
                    UserMessage.MessageCritical(actionName, "Ce bordereau ne peut être reversé car il n'est pas validé.")
                    Return False
                End If

                ' Any nonzero code blocks the call, so moving to another ATM bordereau, or
                ' applying the same one again, requires removing the link first.
                If CodeBordereauAtm <> Nothing Then
                    UserMessage.MessageCritical(actionName, "Ce bordereau ne peut être reversé car il appartient déjà à un autre bordereau de reversement ATM.")
                    Return False
                End If
            End If

            'fixer le reversement
            If bord Is Nothing Then
                'retrait du reversement
                If Not Equals(_CdBordereauATM, 0) Then
                    OnPropertyChanging({NameOf(BordereauAtm), NameOf(CodeBordereauAtm)})
                    ' Assigning Nothing to the Integer field stores 0, which is the "not reversed"
                    ' value used everywhere else.
                    _CdBordereauATM = Nothing
                    _BordereauATM = Nothing
                    OnPropertyChanged({NameOf(BordereauAtm), NameOf(CodeBordereauAtm)})
                End If
            Else
                'application d'un reversement
                If Not Equals(_CdBordereauATM, bord.IdBordereauAtm) Then
                    OnPropertyChanging({NameOf(BordereauAtm), NameOf(CodeBordereauAtm)})
                    _BordereauATM = bord
                    _CdBordereauATM = bord.IdBordereauAtm
                    OnPropertyChanged({NameOf(BordereauAtm), NameOf(CodeBordereauAtm)})
                End If
            End If

            Return True

        End Function
#End Region

#End Region

        ''' <summary>
        ''' Both collections route their list changes here, but only payment changes raise a
        ''' notification. During a sync update the KeepDatastate variant is used, so the change does
        ''' not mark the bordereau as modified; any other change raises a normal Paiements change.
        ''' </summary>
        Private Sub HandleSubCollectionsListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs)
            Dim processingMajSync As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)
            If sender Is Me._Paiements Then
                If processingMajSync Then
                    OnPropertyChangedWithKeepDatastate(NameOf(Paiements))
                Else
                    OnPropertyChanged(NameOf(Paiements))
                End If
            End If
        End Sub

#Region "Méthodes partagées"

        ''' <summary>
        ''' Reads one bordereau row through the read procedure, keyed by id; this is shared by Load
        ''' and ReloadDataRow.
        ''' </summary>
        Private Shared Function ReadData(idBordereau As Integer) As DataRow
            Dim args() As SqlParameter = {
                New SqlParameter("@IdBordereau", idBordereau)
            }

            Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_BORDEREAU", args)
        End Function

        ''' <summary>
        ''' Ids of 0 or less return Nothing without querying. A missing row also gives Nothing, and
        ''' otherwise a new bordereau is built from the row.
        ''' </summary>
        Public Shared Function Load(idBordereau As Integer) As Bordereau
            If idBordereau <= 0 Then Return Nothing

            Dim dRow = ReadData(idBordereau)

            Return If(dRow Is Nothing, Nothing, New Bordereau(dRow, 1))
        End Function
#End Region

    End Class

End Namespace
