' Represents a batch of commandes for one organisme and year, loaded from and saved to the
' database through stored procedures and kept in step with its child Commande collection. Rows
' come in through Load, LoadLotCde or ReloadDataRow and are mapped by FillEntityFromDataRow.
' Saving goes through InternalSaveEntityToDatabase, and the Dependance hooks save the child
' commandes before or after the lot row. The commandes are loaded lazily on first access to
' Commandes. A ListChanged handler on that collection recomputes the HT, TVA and TTC totals and
' the count, which are never read from the row. The fast serializer writes and reads the same
' fields in a fixed order and reattaches the handler after deserialization.
Imports System.Runtime.Serialization
Imports System.Security
Imports Microsoft.Data.SqlClient
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Data
Imports Lordaren.Core.Objets

Namespace Objets

    ''' <summary>
    ''' Updatable entity for one lot. The public constructor and the row constructor pass the same
    ''' four authorization rules to the base.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class LotCde
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of LotCde)

#Region " Fields "

        ''' <summary>
        ''' Year of the lot. It can be Nothing on a new entity, which validation rejects, and
        ''' CodeAnnee and LibelleAnnee then return an empty string.
        ''' </summary>
        Private _Annee As Annee
        Private _NumLot As Int16
        ''' <summary>
        ''' Category code only. The category object is looked up from this code and the organisme
        ''' each time CategorieLot is read.
        ''' </summary>
        Private _CdCategoriePrestation As String
        Private _DtCreation As Date
        Private _RefExterne As String
        Private _Commentaire As String
        ''' <summary>
        ''' The three totals and _NbCommandes are never read from the database. CalculTotaux
        ''' rebuilds them from the active commandes, and only the fast serializer persists them.
        ''' </summary>
        Private _TotalHT As Decimal
        Private _TotalTVA As Decimal
        Private _TotalTTC As Decimal
        Private _NbCommandes As Int32
        ''' <summary>
        ''' False until LoadRelatedCommandes has run. FillEntityFromDataRow resets it, so the next
        ''' access to Commandes reloads from the database.
        ''' </summary>
        Private _Loaded_Commandes As Boolean
        Private _Commandes As CommandeCollection
        ''' <summary>
        ''' Reentrancy guard for CalculTotaux, which raises change notifications and can be reached
        ''' again through the ListChanged handler while it runs.
        ''' </summary>
        Private _CalculTotauxEnCours As Boolean

#End Region

#Region " Constructors, IscNotYetAvailable "

        Public Sub New()
            MyBase.New(RegleAutorisationEntite.CreationUtilisateurSimple, _
                       RegleAutorisationEntite.ModificationUtilisateurSimple, _
                       RegleAutorisationEntite.ModificationUtilisateurSimple, _
                       RegleAutorisationEntite.ModificationUtilisateurSimple)

            ' Only the date part is kept, so a new lot is dated at midnight today. OnValidating
            ' treats Date.MinValue as a missing date.
            _DtCreation = System.DateTime.Now.Date

            ' No collection is attached yet, so this only sets the totals and count to zero and
            ' raises their change notifications.
            CalculTotaux()
        End Sub

        ''' <summary>
        ''' Used by Load and LoadLotCde. The row and its position go to the base constructor with
        ''' the same authorization rules as the public constructor.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.CreationUtilisateurSimple, _
                       RegleAutorisationEntite.ModificationUtilisateurSimple, _
                       RegleAutorisationEntite.ModificationUtilisateurSimple, _
                       RegleAutorisationEntite.ModificationUtilisateurSimple, _
                       dRow, _
                       rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Data Serialization "
        ''' <summary>
        ''' Serializes the data of the current entity
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' The base data goes first on both sides, then this entity's fields in the exact order
            ' InternalDeserializeOwnedData reads them back. Adding or moving a field in one method
            ' only shifts every later value.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Static data
            writer.WriteObject(_Annee)
            writer.WriteOptimized(_NumLot)
            writer.WriteOptimized(_CdCategoriePrestation)
            writer.WriteOptimized(_DtCreation)
            writer.WriteOptimized(_RefExterne)
            writer.WriteOptimized(_Commentaire)
            writer.WriteOptimized(_TotalHT)
            writer.WriteOptimized(_TotalTVA)
            writer.WriteOptimized(_TotalTTC)
            writer.WriteOptimized(_NbCommandes)
            ' Owned Data 
            writer.Write(_Loaded_Commandes)
            ' The loaded flag is stored next to the collection, so a copy whose commandes were
            ' already loaded does not query the database again on its first Commandes access.
            writer.WriteObject(_Commandes)
        End Sub

        ''' <summary>
        ''' Deserialize the data of the current entity
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _Annee = CType(.ReadObject(), Annee)
                _NumLot = .ReadOptimizedInt16
                _CdCategoriePrestation = .ReadOptimizedString
                _DtCreation = .ReadOptimizedDateTime
                _RefExterne = .ReadOptimizedString
                _Commentaire = .ReadOptimizedString
                _TotalHT = .ReadOptimizedDecimal
                _TotalTVA = .ReadOptimizedDecimal
                _TotalTTC = .ReadOptimizedDecimal
                _NbCommandes = .ReadOptimizedInt32

                _Loaded_Commandes = .ReadBoolean
                ' Event subscriptions are not part of the stream, so the ListChanged handler is
                ' reattached here. Without it, the totals would stop following changes to the
                ' deserialized commandes.
                _Commandes = CType(.ReadObject(), CommandeCollection)
                If _Commandes IsNot Nothing Then _
                    AddHandler _Commandes.ListChanged, AddressOf Me.HandleSubCollectionsListChanged
            End With
        End Sub
#End Region

#Region " CopyCore Methods "

        ''' <summary>
        ''' Returns the base CopyCore result cast to LotCde. Shadows hides the base Copy so callers
        ''' get the typed result.
        ''' </summary>
        Public Shadows Function Copy() As LotCde Implements ICopyable(Of LotCde).Copy
            Return CType(MyBase.CopyCore(), LotCde)
        End Function

#End Region

#Region " BaseLordarenUpdatableDataEntity Overrides "

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reads by the current primary key through the same stored procedure as Load.
                Return ReadData(Me.IdLotCommande)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' The primary key is set first, so IdLotCommande is usable for the rest of the mapping
            ' and for later saves.
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow.Item("IdLotCommande"), Int32))

            Me.CodeOrganisme = dRow.Item("CdOrganisme").ToString
            ' The year column goes through ToString into the Annee constructor, the same path
            ' CodeAnnee uses when it is set from a string.
            _Annee = New Annee(dRow.Item("Annee").ToString)
            _NumLot = CType(dRow.Item("NumLot"), Int16)
            _CdCategoriePrestation = dRow.Item("CdCategoriePrestation").ToString
            _DtCreation = CType(dRow.Item("DtCreation"), DateTime)

            ' Null optional columns become empty strings, so these two fields are not Nothing
            ' after a load.
            _RefExterne = If(dRow.IsNull("RefExterne"), String.Empty, dRow.Item("RefExterne").ToString)
            _Commentaire = If(dRow.IsNull("Commentaire"), String.Empty, dRow.Item("Commentaire").ToString)

            ' Forces the next Commandes access to reload, so a refreshed lot does not keep the
            ' children it held before the refresh.
            _Loaded_Commandes = False

            ' If a collection was already attached, CalculTotaux reads Me.Commandes, which reloads
            ' it because the flag was just cleared. On a first load the collection is still
            ' Nothing, so the totals and count stay at zero until a later recalculation.
            CalculTotaux()
        End Sub

        ''' <summary>Mise à jour du lot de commandes par dbo.Action_FAC_CDE_LOTCOMMANDES.</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The key is an InputOutput parameter. On insert it is sent as DBNull and the
            ' procedure returns the new key in it; in the other modes it carries the existing
            ' IdLotCommande.
            Dim pIdLotCommande As New SqlParameter("@IdLotCommande", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdLotCommande))}
            ' One stored procedure handles every mode, chosen by @MODE. The declared sizes (5
            ' characters for the organisme, 2 for the year, 30 for the reference, 255 for the
            ' comment) bound what each value can hold.
            Dim success As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_CDE_LOTCOMMANDES",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdLotCommande,
                New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodeOrganisme)},
                New SqlParameter("@Annee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)},
                New SqlParameter("@CdCategoriePrestation", SqlDbType.VarChar, 5) With {.Value = FillParameter(_CdCategoriePrestation)},
                New SqlParameter("@DtCreation", SqlDbType.DateTime) With {.Value = FillParameter(_DtCreation)},
                New SqlParameter("@RefExterne", SqlDbType.VarChar, 30) With {.Value = FillParameter(_RefExterne)},
                New SqlParameter("@Commentaire", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Commentaire)}))
            ' Sur une insertion, la procédure rend la clé créée.
            If success AndAlso mode = ModeInsert AndAlso TypeOf pIdLotCommande.Value Is Integer Then MyBase.SetObjectDatabasePrimaryKeyValue(pIdLotCommande.Value)
            Return success
        End Function

        ''' <summary>
        ''' Runs once the lot row exists, so each non-deleted commande can be stamped with the new
        ''' IdLotCommande and saved one by one. The first failing save stops the loop and returns
        ''' False without calling the base. Reading Commandes here loads the collection if it was
        ''' not yet loaded.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            For Each cde As Commande In Commandes
                If cde.DataState <> DataState.Supprime Then
                    cde.CodeLotCommandes = Me.IdLotCommande
                    If Not cde.SaveToDatabase() Then
                        Return False
                    End If
                End If
            Next

            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' AndAlso checks the flag first, so a lot whose commandes were never loaded saves
            ' without touching them. Only a dirty loaded collection is saved, and if that save
            ' fails the lot update is aborted.
            If _Loaded_Commandes AndAlso _
               Commandes IsNot Nothing AndAlso _
               Commandes.IsDirty AndAlso _
               Not Commandes.SaveToDatabase() Then
                Return False
            End If

            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' There is no loaded check here, unlike the modifying case, so reading Commandes loads
            ' the collection if needed. When the collection reports dirty, it is saved before the
            ' base deleting step runs.
            If Commandes IsNot Nothing AndAlso _
               Commandes.IsDirty AndAlso _
               Not Commandes.SaveToDatabase() Then
                Return False
            End If
            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnValidating(e)

            ' The checks run in this order and stop at the first failure, so the user sees a
            ' single warning. The order is year, then category (which needs an organisme to be
            ' found), creation date, organisme, and finally an organisme with accounting.
            If _Annee Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "L'année du lot de commande n'est pas définie !")
                e.Validated = False
                Exit Sub
            ElseIf Me.CategorieLot Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "La catégorie de lot de commande n'est pas définie !")
                e.Validated = False
                Exit Sub
            ElseIf _DtCreation = Date.MinValue Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "La date de saisie du lot de commande n'est pas définie !")
                e.Validated = False
                Exit Sub
            ElseIf Me.Organisme Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieIncomplete, "L'organisme gèrant le lot de commande n'est pas défini !")
                e.Validated = False
                Exit Sub
            ElseIf Me.Organisme IsNot Nothing AndAlso Not Me.Organisme.HasComptabilite Then
                GallaTor.UI.Core.UserMessage.MessageWarning(MyBase.WarnTitleSaisieNonValide, "L'organisme rattaché à cette commande n'est pas valide car il n'a pas de comptabilité définie !")
                e.Validated = False
                Exit Sub
            End If


            ' When the authorization check fails, Reload discards the pending changes before the
            ' validation is refused.
            If Not MyBase.CheckAutorisationWhileValidation Then
                Me.Reload()
                e.Validated = False
                Exit Sub
            End If

        End Sub

        Public Overrides Function Delete() As Boolean
            For Each cde As Commande In Commandes
                ' Every commande has its lot code set to 0 before the base delete runs. Reading
                ' Commandes loads the collection first if needed.
                cde.CodeLotCommandes = 0
            Next

            Return MyBase.Delete()
        End Function

#End Region

#Region " DataEntity Overrides "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The business identity is the primary key as an invariant number string.
                Return Me.IdLotCommande.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Lot de commandes"
            End Get
        End Property

#End Region

#Region " Overridable Properties "

        Public ReadOnly Property IdLotCommande() As Integer
            Get
                ' Converted with CInt from the base key value, which FillEntityFromDataRow and a
                ' successful insert set.
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Organisme and CodeOrganisme re-expose the base members unchanged. CategorieLot's setter
        ''' writes CodeOrganisme too.
        ''' </summary>
        Public Overloads Property Organisme() As InterServices.Objets.Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(ByVal value As InterServices.Objets.Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        Public Overloads Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        Public Property Annee() As Annee
            Get
                Return _Annee
            End Get
            Set(ByVal value As Annee)
                ' CodeAnnee and LibelleAnnee derive from _Annee, so all three names are announced
                ' on a change. An equal value raises nothing.
                If Not Object.Equals(_Annee, value) Then
                    MyBase.OnPropertyChanging(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
                    _Annee = value
                    MyBase.OnPropertyChanged(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
                End If
            End Set
        End Property

        Public Property CodeAnnee() As String
            Get
                Return If(_Annee Is Nothing, String.Empty, _Annee.Notation2Chiffres)
            End Get
            Set(ByVal value As String)
                ' Compares two-digit forms, so setting the current code again raises nothing. With
                ' no year, an empty string also counts as no change. Any other value builds a new
                ' Annee from the string.
                If Not Object.Equals(If(_Annee Is Nothing, String.Empty, _Annee.Notation2Chiffres), value) Then
                    MyBase.OnPropertyChanging(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
                    _Annee = New Annee(value)
                    MyBase.OnPropertyChanged(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleAnnee() As String
            Get
                If _Annee IsNot Nothing Then
                    Return _Annee.Notation4Chiffres
                Else
                    Return String.Empty
                End If
            End Get
        End Property


        Public ReadOnly Property NumeroLot() As Short
            Get
                Return _NumLot
            End Get
        End Property

        Public ReadOnly Property LibelleNumeroLot() As String
            Get
                ' A Short used as a condition is True for any non-zero value. Lot number 0 gives
                ' N/A, and any other number is passed to ToNumberFixedString with 3.
                If _NumLot Then
                    Return _NumLot.ToNumberFixedString(3)
                Else
                    'Ce n'est pas un nombre valide
                    Return "N/A"
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleNumeroLotComplet() As String
            Get
                ' Every part must be present, including a non-zero lot number. Example: with
                ' LibelleNumeroLot "012", CodeComptabilite "AB" and two-digit year "24", the
                ' placeholders filled in order give LC012-AB24.
                If Me.Organisme IsNot Nothing AndAlso _
                   Me.Organisme.HasComptabilite AndAlso _
                   _Annee IsNot Nothing AndAlso _
                   _NumLot Then
                    Return "LC{0}-{1}{2}".ToFormatInvariant(Me.LibelleNumeroLot, Me.Organisme.CodeComptabilite, _Annee.Notation2Chiffres)
                Else
                    'Ce n'est pas un nombre valide
                    Return "N/A"
                End If
            End Get
        End Property

        Public Property CategorieLot() As CategoriePrestation
            Get
                If Me.Organisme IsNot Nothing Then
                    ' Not cached: each read looks the category up from the organisme and the
                    ' stored code, so it is Nothing while the organisme is unset.
                    Return CategoriePrestation.GetCategoriePrestation(Me.Organisme, _CdCategoriePrestation)
                End If

                Return Nothing
            End Get
            Set(ByVal value As CategoriePrestation)
                ' Categories are compared by TextIdentifier. A category without an organisme
                ' counts as empty, the same as no category at all.
                Dim currentValue As String = If(CategorieLot IsNot Nothing AndAlso CategorieLot.Organisme IsNot Nothing, CategorieLot.TextIdentifier, String.Empty)
                Dim newValue As String = If(value IsNot Nothing AndAlso value.Organisme IsNot Nothing, value.TextIdentifier, String.Empty)

                If Not Object.Equals(currentValue, newValue) Then
                    MyBase.OnPropertyChanging(New String() {"CategorieLot", "CodeCategorieLot", "LibelleCategorieLot"})

                    ' The category carries the organisme, so clearing it also clears
                    ' CodeOrganisme, and setting it moves the lot to the category's organisme.
                    If value Is Nothing Then
                        Me.CodeOrganisme = String.Empty
                        _CdCategoriePrestation = String.Empty
                    Else
                        Me.CodeOrganisme = value.CodeOrganisme
                        _CdCategoriePrestation = value.IdCategorie
                    End If

                    MyBase.OnPropertyChanged(New String() {"CategorieLot", "CodeCategorieLot", "LibelleCategorieLot"})
                End If
            End Set
        End Property

        Public ReadOnly Property CodeCategorieLot() As String
            Get
                Return _CdCategoriePrestation
            End Get
        End Property

        Public ReadOnly Property LibelleCategorieLot() As String
            Get
                Dim categoriePrest As CategoriePrestation = Me.CategorieLot
                If categoriePrest IsNot Nothing Then
                    Return categoriePrest.LibelleCategorie
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Property DateCreation() As Date
            Get
                Return _DtCreation
            End Get
            Set(ByVal value As Date)
                ' Same pattern as the other setters: notify only when the value really differs.
                If Not Object.Equals(_DtCreation, value) Then
                    MyBase.OnPropertyChanging(New String() {"DateCreation"})
                    _DtCreation = value
                    MyBase.OnPropertyChanged(New String() {"DateCreation"})
                End If
            End Set
        End Property

        Public Property ReferenceExterne() As String
            Get
                Return _RefExterne
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_RefExterne, value) Then
                    MyBase.OnPropertyChanging(New String() {"ReferenceExterne"})
                    _RefExterne = value
                    MyBase.OnPropertyChanged(New String() {"ReferenceExterne"})
                End If
            End Set
        End Property


        Public Property Commentaire() As String
            Get
                Return _Commentaire
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Commentaire, value) Then
                    MyBase.OnPropertyChanging(New String() {"Commentaire"})
                    _Commentaire = value
                    MyBase.OnPropertyChanged(New String() {"Commentaire"})
                End If
            End Set
        End Property


        Public ReadOnly Property Commandes() As CommandeCollection
            Get
                'Lazy loading of database relation
                LoadRelatedCommandes()
                ' After the first read this is never Nothing, since LoadRelatedCommandes falls
                ' back to an empty collection.
                Return _Commandes
            End Get
        End Property

        ''' <summary>
        ''' Number of active commandes as counted by CalculTotaux, not a database column.
        ''' </summary>
        Public ReadOnly Property NombreCommandes() As Int32
            Get
                Return _NbCommandes
            End Get
        End Property


        Public ReadOnly Property TotalHT() As Decimal
            Get
                Return _TotalHT
            End Get
        End Property

        Public ReadOnly Property TotalTva() As Decimal
            Get
                Return _TotalTVA
            End Get
        End Property

        Public ReadOnly Property TotalTtc() As Decimal
            Get
                Return _TotalTTC
            End Get
        End Property

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Each commande reloads itself inside a single Commandes change notification, and the
        ''' totals are recomputed afterwards from the refreshed values. Reading Commandes loads the
        ''' collection first if needed.
        ''' </summary>
        Public Sub ReloadCommandes()
            MyBase.OnPropertyChanging(New String() {"Commandes"})

            For Each cde In Me.Commandes
                cde.Reload()
            Next

            MyBase.OnPropertyChanged(New String() {"Commandes"})

            CalculTotaux()
        End Sub
#End Region

#Region " Management Methods "
        Private Sub LoadRelatedCommandes()
            If Not _Loaded_Commandes Then
                ' The handler is removed from any previous collection before it is replaced, so
                ' the discarded collection can no longer trigger recalculations on this lot.
                If _Commandes IsNot Nothing Then _
                    RemoveHandler _Commandes.ListChanged, AddressOf Me.HandleSubCollectionsListChanged

                _Commandes = CommandeCollection.Load(Me, True)
                If _Commandes Is Nothing Then
                    ' Falls back to an empty collection when Load returns Nothing, so callers can
                    ' iterate Commandes without a null check.
                    _Commandes = CommandeCollection.NewInstance
                End If
                AddHandler _Commandes.ListChanged, AddressOf Me.HandleSubCollectionsListChanged

                _Loaded_Commandes = True
            End If
        End Sub

        Public Sub CalculTotaux()
            ' Returns at once while a calculation is running. This stops the loop when a
            ' notification raised below leads back here through HandleSubCollectionsListChanged.
            If _CalculTotauxEnCours Then Exit Sub
            _CalculTotauxEnCours = True

            MyBase.OnPropertyChanging(New String() {"TotalHT", "TotalTva", "TotalTtc", "NombreCommandes"})
            _TotalHT = 0D
            _TotalTVA = 0D
            _TotalTTC = 0D
            _NbCommandes = 0

            ' Nothing is summed until a collection is attached, so a lot whose commandes were
            ' never loaded reports zero. When one is attached, Me.Commandes may reload it first if
            ' the loaded flag is False.
            If _Commandes IsNot Nothing Then
                ' Only ActiveItems count. Example: two active commandes of 100 and 50 HT plus one
                ' outside ActiveItems give TotalHT 150 and NombreCommandes 2, with TVA and TTC
                ' summed the same way.
                For Each cde As Commande In Me.Commandes.ActiveItems
                    _TotalHT += cde.TotalHT
                    _TotalTVA += cde.TotalTva
                    _TotalTTC += cde.TotalTtc

                    _NbCommandes += 1
                Next
            End If

            MyBase.OnPropertyChanged(New String() {"TotalHT", "TotalTva", "TotalTtc", "NombreCommandes"})
            _CalculTotauxEnCours = False
        End Sub
        Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)

            ' Read before any recalculation, so the notification chosen below depends on the event
            ' as it arrived.
            Dim isListChangedCallBackEnAttente As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)

            ' Events from any other collection, such as one detached by LoadRelatedCommandes, are
            ' ignored.
            If sender Is _Commandes Then

                CalculTotaux()

                ' When GetElementIsProcessingMajSync flags the event,
                ' OnPropertyChangedWithKeepDatastate is raised instead of OnPropertyChanged.
                If isListChangedCallBackEnAttente Then
                    MyBase.OnPropertyChangedWithKeepDatastate(New String() {"Commandes"})
                Else
                    MyBase.OnPropertyChanged(New String() {"Commandes"})
                End If

            End If
        End Sub

#End Region

#Region " Shared Data Access "

        ''' <summary>
        ''' Single row by primary key, shared by Load and ReloadDataRow.
        ''' </summary>
        Private Shared Function ReadData(ByVal idLotCde As Int32) As DataRow
            Return _
                InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                        "dbo.sp_get_FAC_CDE_LOTCOMMANDES_id", _
                                                        New SqlParameter("@IdLotCommande", idLotCde)
                )
        End Function

        Public Shared Function Load(ByVal idLotCde As Int32) As LotCde

            ' Keys of zero or below return Nothing without querying the database, and a key with
            ' no matching row also returns Nothing.
            If idLotCde <= 0 Then Return Nothing

            Dim dRow As DataRow = ReadData(idLotCde)

            If dRow Is Nothing Then
                Return Nothing
            Else
                Return New LotCde(dRow, 1)
            End If
        End Function

        ''' <summary>
        ''' Looks a lot up by lot number, two-digit year and organisme instead of by primary key. A
        ''' missing organisme or year throws, while no match returns Nothing.
        ''' </summary>
        Public Shared Function LoadLotCde(ByVal iNumLot As Int16, ByVal an As Annee, ByVal orga As InterServices.Objets.Organisme) As LotCde
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Dim dRow As DataRow = _
                InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                               "dbo.sp_get_FAC_CDE_LOTCOMMANDES_num", _
                                                               New SqlParameter("@NumLot", iNumLot), _
                                                               New SqlParameter("@CdAnnee", an.Notation2Chiffres), _
                                                               New SqlParameter("@CdOrganisme", orga.IdOrganisme)
                )

            If dRow IsNot Nothing Then
                Return New LotCde(dRow, 1)
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class

End Namespace
