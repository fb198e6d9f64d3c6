Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.References
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.Statistiques

    <Serializable()> _
    Public NotInheritable Class Effectif
        Inherits EdeUpdatableDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of Effectif)
        Implements GallaTor.UI.Core.ITiersInformation

#Region "Constructeurs"

        ''' <summary>
        ''' Instancie un nouvel objet vide <see cref="Effectif"/>
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Both count collections start empty rather than Nothing, because HasPension and the
            ' DecompteTout/DecomptePensionUniquement accessors read them without a null check.
            Me._ColCategorieTout = EffectifDetailCategorieCollection.NewInstance
            Me._ColCategoriePensionUniquement = EffectifDetailCategorieCollection.NewInstance
        End Sub

        Private Sub New(ByVal dRow As DataRow, _
                        ByVal rowPosition As Int32)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Réhydrate un objet <see cref="Effectif"/>
        ''' </summary>
        ''' <param name="info">Objet <see cref="System.Runtime.Serialization.SerializationInfo"/>.</param>
        ''' <param name="context">Objet <see cref="System.Runtime.Serialization.StreamingContext"/>.</param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Interface serialization"

        ''' <summary>
        ''' Renseigne les informations de sérialisation de l'objet dans un paquet dédié.
        ''' À utiliser lors des opérations classiques de récupération des informations.
        ''' </summary>
        ''' <param name="info">Objet <see cref="System.Runtime.Serialization.SerializationInfo"/>.</param>
        ''' <param name="context">Objet <see cref="System.Runtime.Serialization.StreamingContext"/>.</param>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                           ByVal context As System.Runtime.Serialization.StreamingContext)
            ' #### sérialisation de la classe de base
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Implémentation spécifique de la sérialisation des opérations & paramètres d'une entité.
        ''' </summary>
        ''' <param name="writer">The <see cref="SerializationWriter"/> to use.</param>
        ''' <param name="context">Données contextuelles</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            ' The write order below must match the read order in InternalDeserializeOwnedData
            ' field for field, including the two Boolean load flags and the running flag, so
            ' adding, removing or reordering a field has to be done in both methods together.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' implémentation de base
            MyBase.InternalSerializeOwnedData(writer, context)

            ' sérialisation des champs
            writer.WriteObject(Me._Cheptel)
            writer.WriteObject(Me._NumeroCheptel)
            writer.WriteOptimized(Me._DtEffectif)
            writer.WriteOptimized(Me._DtExtraction)
            writer.WriteOptimized(Me._DtMajFichierSource)
            writer.WriteOptimized(Me._CdModeExtraction)
            writer.WriteObject(Me._ModeExtraction)
            writer.Write(Me._Loaded_Bovins)
            writer.WriteObject(Me._Bovins)
            writer.Write(Me._Loaded_AdhesionsCfg)
            writer.WriteObject(Me._AdhesionsCfg)
            writer.WriteObject(Me._ColCategorieTout)
            writer.WriteObject(Me._ColCategoriePensionUniquement)
            writer.Write(Me._CalculRunning)
        End Sub

        ''' <summary>
        ''' Implémentation spécifique de la dé-sérialisation des opérations & paramètres d'une entité.
        ''' </summary>
        ''' <param name="reader">The <see cref="SerializationReader"/> to use.</param>
        ''' <param name="context">Données contextuelles</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            ' implémentation de base
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' lecture des champs
            With reader
                ' Reads the fields in exactly the order InternalSerializeOwnedData writes them;
                ' any change to one list has to be mirrored in the other.
                Me._Cheptel = CType(.ReadObject, Cheptel)
                Me._NumeroCheptel = CType(.ReadObject, IdentifiantTiers)
                Me._DtEffectif = .ReadOptimizedDateTime
                Me._DtExtraction = .ReadOptimizedDateTime
                Me._DtMajFichierSource = .ReadOptimizedDateTime
                Me._CdModeExtraction = .ReadOptimizedString
                Me._ModeExtraction = CType(.ReadObject, ModeExtractionEffectif)
                Me._Loaded_Bovins = .ReadBoolean
                Me._Bovins = CType(.ReadObject, EffectifDetailBovinCollection)
                Me._Loaded_AdhesionsCfg = .ReadBoolean
                Me._AdhesionsCfg = CType(.ReadObject, Lordaren.Elevage.Objets.GestionCheptel.AdhesionCfgCollection)
                Me._ColCategorieTout = CType(.ReadObject, EffectifDetailCategorieCollection)
                Me._ColCategoriePensionUniquement = CType(.ReadObject, EffectifDetailCategorieCollection)
                Me._CalculRunning = .ReadBoolean
            End With
        End Sub
#End Region

#Region "Implémentation d'interface ICopyable"

        Public Shadows Function Copy() As Effectif Implements GallaTor.Objets.Core.ICopyable(Of Effectif).Copy
            Return CType(MyBase.CopyCore(), Effectif)
        End Function
#End Region

#Region "Implémentation d'interface ITiersInformation"

        Public ReadOnly Property DenominationTiers() As String Implements GallaTor.UI.Core.ITiersInformation.DenominationTiers
            Get
                Return If(Me.Cheptel IsNot Nothing, Me.Cheptel.DenominationTiers, String.Empty)
            End Get
        End Property

        Public ReadOnly Property DenominationCourteTiers() As String Implements GallaTor.UI.Core.ITiersInformation.DenominationCourteTiers
            Get
                Return If(Me.Cheptel IsNot Nothing, Me.Cheptel.DenominationCourteTiers, String.Empty)
            End Get
        End Property

        Public ReadOnly Property CommuneTiers() As String Implements GallaTor.UI.Core.ITiersInformation.CommuneTiers
            Get
                Return If(Me.Cheptel IsNot Nothing, Me.Cheptel.Commune, String.Empty)
            End Get
        End Property

        Public ReadOnly Property IdentifiantTiers() As String Implements GallaTor.UI.Core.ITiersInformation.IdentifiantTiers
            Get
                ' Returns only the number part of the herd identifier.
                Return If(Me._NumeroCheptel IsNot Nothing, Me._NumeroCheptel.Numero, String.Empty)
            End Get
        End Property

#End Region

#Region "Implémentation relation parente-enfant"

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return Effectif.ReadData(Me.IdEffectif)
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, _
                                                      ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' id de l'objet
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow("IDEffectif"), Integer))

            ' cheptel
            Me._NumeroCheptel = New IdentifiantCheptel("FR", dRow("NumCheptel").ToString)
            ' The herd number from the row is always prefixed with "FR" before the herd is loaded.
            Me._Cheptel = Cheptel.Load(New IdentifiantCheptel(Me._NumeroCheptel))

            ' effectif
            Me._DtEffectif = CDate(dRow("DtEffectif"))
            Me._DtMajFichierSource = CDate(dRow("DtMajFichierSource"))
            Me._DtExtraction = CDate(dRow("DtExtraction"))
            ' If no mode matches the stored code, _ModeExtraction is Nothing and _CdModeExtraction
            ' keeps its previous value.
            Me._ModeExtraction = ModeExtractionEffectif.Load(dRow("CdModeExtraction").ToString)
            If Me._ModeExtraction IsNot Nothing Then
                Me._CdModeExtraction = Me._ModeExtraction.IdModeExtraction
            End If

            ' flags sous-éléments
            Me._Loaded_Bovins = False
            ' Both load flags are cleared, so Bovins and AdhesionsCfg are read again on their next
            ' access. FillCategorieCollections, called just below, reads Bovins and so triggers
            ' that reload at once.
            Me._Loaded_AdhesionsCfg = False

            ' collections de catégories
            Me.FillCategorieCollections()
        End Sub

        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            ' mise à jour des bovins après l'enregistrement du parent
            For Each bov As EffectifDetailBovin In Me.Bovins
                ' Detail rows can only receive IdEffectif after the parent row exists. Rows left
                ' Unmodified are skipped, and the first failed save stops the loop and returns
                ' False.
                If bov.DataState <> DataState.Unmodified Then
                    bov.CodeEffectif = Me.IdEffectif

                    If Not bov.SaveToDatabase Then Return False
                End If
            Next

            ' opérations héritées
            Return MyBase.DependanceUpdateAfterAdding
        End Function

        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' The _Loaded_Bovins check comes first, so an update never loads the bovine rows just
            ' to find nothing to save.
            If _Loaded_Bovins AndAlso _
               Me.Bovins IsNot Nothing AndAlso _
               Me.Bovins.IsDirty Then
                ' enregistrement des bovins modifiés
                If Not Me.Bovins.SaveToDatabase Then Return False
            End If

            ' opérations héritées
            Return MyBase.DependanceUpdateBeforeModifying
        End Function

        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' Unlike the update path, there is no load-flag check here, so reading Bovins loads
            ' the rows from the database if they are not loaded yet.
            If Me.Bovins IsNot Nothing AndAlso _
               Me.Bovins.IsDirty Then
                ' enregistrement des bovins modifiés
                If Not Me.Bovins.SaveToDatabase Then Return False
            End If

            ' opérations héritées
            Return MyBase.DependanceUpdateBeforeDeleting
        End Function

        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' comportement hérité
            MyBase.OnValidating(e)

            ' on vérifie que toutes ces données sont bien saisies
            If Me._Cheptel Is Nothing Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, _
                                           "Un cheptel doit être défini pour ce calcul d'effectif !")
                e.Validated = False
                Exit Sub
            End If

            ' A Date compared with Nothing tests for Date.MinValue, meaning the date was never
            ' set.
            If Me._DtEffectif = Nothing Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, _
                                           "Une date d'effectif doit être définie pour ce calcul d'effectif !")
                e.Validated = False
                Exit Sub
            End If

            If Me._ModeExtraction Is Nothing Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, _
                                           "Un mode de calcul doit être défini pour ce calcul d'effectif !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' The bovine detail rows are deleted before the parent row. Accessing Bovins loads them
        ''' first if they are not loaded.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            ' on supprime les bovins qui sont inclus dans l'effectif.
            Me.Bovins.DeleteAll()

            ' on appelle la méthode de base
            Return MyBase.Delete
        End Function

#End Region

#Region "Identifiant métier de l'entité"

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.IdEffectif.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Effectif calculé"
            End Get
        End Property
#End Region

#Region "Accesseurs"

        Public ReadOnly Property IdEffectif() As Integer
            Get
                ' The database primary key is stored by the base class as a general value and
                ' narrowed to Integer here.
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get
                Return Me._Cheptel
            End Get
        End Property

        Public Property NumeroCheptel() As IdentifiantTiers
            Get
                Return Me._NumeroCheptel
            End Get
            Set(ByVal newValue As IdentifiantTiers)
                ' The stored number comes from the loaded herd, not from newValue. A number with
                ' no matching herd leaves both _Cheptel and _NumeroCheptel as Nothing.
                If Not Object.Equals(Me._NumeroCheptel, newValue) Then
                    Me.OnPropertyChanging("Cheptel", "CheptelNomEleveur")

                    ' changement des informations de Cheptel
                    Me._Cheptel = Cheptel.Load(New IdentifiantCheptel(newValue))
                    Me._NumeroCheptel = If(Me._Cheptel Is Nothing, Nothing, Me._Cheptel.NumeroCheptel)
                    Me._AdhesionsCfg = Nothing
                    Me._Loaded_AdhesionsCfg = False

                    Me.OnPropertyChanged("Cheptel", "CheptelNomEleveur")
                End If
            End Set
        End Property

        Public ReadOnly Property NumeroCfgFormatted() As String
            Get
                If Me.AdhesionsCfg Is Nothing Then Return String.Empty
                ' When the herd has several CFG memberships, only the first one in the collection
                ' is shown.
                Return If(Me.AdhesionsCfg.Count = 0, String.Empty, Me.AdhesionsCfg(0).NumeroCfgFormatted)
            End Get
        End Property

        Public ReadOnly Property ComptableFormatted() As String
            Get
                If Me.AdhesionsCfg Is Nothing Then Return String.Empty
                Return If(Me.AdhesionsCfg.Count = 0, String.Empty, Me.AdhesionsCfg(0).ComptableFormatted)
            End Get
        End Property

        Public ReadOnly Property CheptelNomEleveur() As String
            Get
                Return If(Me._Cheptel IsNot Nothing, Me._Cheptel.Denomination, String.Empty)
            End Get
        End Property

        Public Property DateEffectif() As Date
            Get
                Return Me._DtEffectif
            End Get
            Set(ByVal newValue As Date)
                If Not Object.Equals(Me._DtEffectif, newValue) Then
                    Me.OnPropertyChanging("DateEffectif")

                    Me._DtEffectif = newValue

                    Me.OnPropertyChanged("DateEffectif")
                End If
            End Set
        End Property

        Public Property DateExtraction() As Date
            Get
                Return Me._DtExtraction
            End Get
            Set(ByVal newValue As Date)
                If Not Object.Equals(Me._DtExtraction, newValue) Then
                    Me.OnPropertyChanging("DateExtraction")

                    Me._DtExtraction = newValue

                    Me.OnPropertyChanged("DateExtraction")
                End If
            End Set
        End Property

        Public Property DateMajFichierSource() As Date
            Get
                Return Me._DtMajFichierSource
            End Get
            Set(ByVal newValue As Date)
                If Not Object.Equals(Me._DtMajFichierSource, newValue) Then
                    Me.OnPropertyChanging("DateMajFichierSource")

                    Me._DtMajFichierSource = newValue

                    Me.OnPropertyChanged("DateMajFichierSource")
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleDateExtraction() As String
            Get
                ' The 1/1/1950 value is the placeholder written by Calculate before the first real
                ' extraction, so it is shown as blank like an unset date.
                If Me._DtExtraction = Nothing Or _
                   Me._DtExtraction = #1/1/1950# Then
                    Return String.Empty
                Else
                    Return Me._DtExtraction.ToShortDateString & " " & Me._DtExtraction.ToLongTimeString
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleDateMajFichierSource() As String
            Get
                If Me._DtMajFichierSource = Nothing Or _
                   Me._DtMajFichierSource = #1/1/1950# Then
                    Return String.Empty
                Else
                    Return Me._DtMajFichierSource.ToShortDateString()
                End If
            End Get
        End Property

        Public Property ModeExtraction() As ModeExtractionEffectif
            Get
                Return Me._ModeExtraction
            End Get
            Set(ByVal newValue As ModeExtractionEffectif)
                If Not Object.Equals(Me._ModeExtraction, newValue) Then
                    Me.OnPropertyChanging("ModeExtraction", "CodeModeExtraction", "ModeExtractionLibelle")

                    Me._ModeExtraction = newValue
                    ' Keeps the code and the mode object consistent; clearing the mode also clears
                    ' the code to an empty string.
                    Me._CdModeExtraction = If(Me._ModeExtraction Is Nothing, String.Empty, Me._ModeExtraction.IdModeExtraction)

                    Me.OnPropertyChanged("ModeExtraction", "CodeModeExtraction", "ModeExtractionLibelle")
                End If
            End Set
        End Property

        Public Property CodeModeExtraction() As String
            Get
                Return Me._CdModeExtraction
            End Get
            Set(ByVal newValue As String)
                If Not Object.Equals(Me._CdModeExtraction, newValue) Then
                    Me.OnPropertyChanging("CodeModeExtraction", "ModeExtraction", "ModeExtractionLibelle")

                    ' changement des informations de ModeExtractionEffectif
                    Me._ModeExtraction = ModeExtractionEffectif.Load(newValue)
                    ' The code is normalised through the loaded mode. For example, setting a code
                    ' with no matching mode leaves ModeExtraction as Nothing and
                    ' CodeModeExtraction as an empty string.
                    Me._CdModeExtraction = If(Me._ModeExtraction Is Nothing, String.Empty, Me._ModeExtraction.IdModeExtraction)

                    Me.OnPropertyChanged("CodeModeExtraction", "ModeExtraction", "ModeExtractionLibelle")
                End If
            End Set
        End Property

        Public ReadOnly Property AdhesionsCfg() As Lordaren.Elevage.Objets.GestionCheptel.AdhesionCfgCollection
            Get
                Me.LoadAdhesionsCfg()
                Return Me._AdhesionsCfg
            End Get
        End Property

        Public ReadOnly Property ModeExtractionLibelle() As String
            Get
                Return If(Me._ModeExtraction Is Nothing, String.Empty, Me._ModeExtraction.LibelleModeExtraction)
            End Get
        End Property

        Public ReadOnly Property Bovins() As EffectifDetailBovinCollection
            Get
                Me.LoadRelatedBovins()
                Return Me._Bovins
            End Get
        End Property

        Public ReadOnly Property NombreBovins() As Integer
            Get
                Return Me.Bovins.Count
            End Get
        End Property

        Public ReadOnly Property NombreBovinsLibelle() As String
            Get
                ' No extraction date means no calculation has been saved yet, so no count is
                ' shown, even an empty one.
                If Me._DtExtraction = Nothing Then
                    Return String.Empty
                ElseIf Me._CalculRunning Then
                    Return "Calc..."
                Else
                    Return NombreBovins.ToNumberInvariantString
                End If
            End Get
        End Property

        Public ReadOnly Property DecompteTout() As EffectifDetailCategorieCollection
            Get
                Return Me._ColCategorieTout
            End Get
        End Property

        Public ReadOnly Property DecomptePensionUniquement() As EffectifDetailCategorieCollection
            Get
                Return Me._ColCategoriePensionUniquement
            End Get
        End Property

        ''' <summary>
        ''' Détermine si cet effectif contient des bovins en pension
        ''' </summary>
        Public ReadOnly Property HasPension() As Boolean
            Get
                Return Me._ColCategoriePensionUniquement.Count > 0
            End Get
        End Property
#End Region

#Region "Méthodes Publiques"

        ''' <summary>
        ''' Recharge les informations sur les bovins.
        ''' </summary>
        Private Sub LoadRelatedBovins()
            ' The handler is removed from the previous collection before it is replaced. Otherwise
            ' a discarded collection would keep raising Bovins change notifications, and a reload
            ' would attach the handler more than once.
            If Not Me._Loaded_Bovins Then
                ' désabonnement de l'autre collection
                If Me._Bovins IsNot Nothing Then RemoveHandler Me._Bovins.ListChanged, AddressOf Me.HandleSubCollectionsListChanged

                ' chargement des nouvelles données
                Me._Bovins = EffectifDetailBovinCollection.Load(Me)
                ' Load may return Nothing; an empty collection takes its place, so callers such as
                ' NombreBovins and FillCategorieCollections never get Nothing.
                If Me._Bovins Is Nothing Then Me._Bovins = EffectifDetailBovinCollection.NewInstance

                ' abonnement au nouvel objet
                AddHandler Me._Bovins.ListChanged, AddressOf Me.HandleSubCollectionsListChanged

                ' flag de chargement
                _Loaded_Bovins = True
            End If
        End Sub

        ''' <summary>
        ''' Recharge les données de cotisation CFG.
        ''' </summary>
        Private Sub LoadAdhesionsCfg()
            ' Without a herd nothing is loaded and the flag stays False, so the load is tried
            ' again on the next access once a herd is set.
            If Me.Cheptel IsNot Nothing AndAlso _
               Not Me._Loaded_AdhesionsCfg Then
                Me._AdhesionsCfg = Lordaren.Elevage.Objets.GestionCheptel.AdhesionCfgCollection.Load(Me.Cheptel)

                ' flag de chargement
                Me._Loaded_AdhesionsCfg = True
            End If
        End Sub

        ''' <summary>
        ''' Calcule l'effectif par catégorie EDE de ce cheptel à cette date.
        ''' </summary>
        Public Sub Calculate()
            ' validation des données
            If Not Me.Validate Then
                UserMessage.MessageCritical("Calcul de l'effectif par categorie", _
                                            "Le calcul n'est pas possible pour cet élément car il manque des informations !")
                Exit Sub
            End If

            ' début du calcul
            Me._CalculRunning = True
            ' While _CalculRunning is True, NombreBovinsLibelle shows "Calc..." instead of a
            ' count. The matching OnPropertyChanged("NombreBovins") is raised once the new rows
            ' have been built and checked.
            Me.OnPropertyChanging("NombreBovins")

            ' transaction
            Me.BeginTransaction()

            ' si le calcul devait être effectué pour la première fois, on enregistre l'élément.
            If Me.DataState = DataState.Added Then
                ' on renseigne ces dates pour pouvoir libérer un Id dans la base de données.
                Me._DtExtraction = #1/1/1950#
                ' An entity that has never been saved has no IdEffectif, and the new bovine rows
                ' need one. The 1/1/1950 placeholder dates let the header row be inserted first,
                ' and LibelleDateExtraction and LibelleDateMajFichierSource show that placeholder
                ' as blank.
                Me._DtMajFichierSource = #1/1/1950#
                If Not Me.SaveToDatabase Then GoTo schPasGlop
                ' Reloads after the first insert so IdEffectif holds the key the database just
                ' assigned before it is copied into each new bovine row.
                Me.Reload()
            End If

            ' 2009-07 ==> On décide de supprimer tout effectif précédent !!!
            If Me.Bovins IsNot Nothing Then
                ' Every row from a previous calculation for this entity is deleted, so a
                ' recalculation replaces the detail lines instead of adding to them.
                Me.Bovins.DeleteAll()

                ' Saving here writes the deletions before any new rows are added to the same
                ' collection.
                If Not Me.SaveToDatabase Then GoTo schPasGlop
                ' Clearing the flag makes the next Bovins access load the collection again from
                ' the database, now empty, and re-subscribe ListChanged on the new instance.
                Me._Loaded_Bovins = False
            End If

            ' total bovins dans les catégories homogènes
            Dim TotalBovinsCatHomo As Integer = 0

            ' calcul pour les categories homogenes
            For Each cat As CategorieEffectif In CategorieEffectifCollection.Load(Me._ModeExtraction)
                ' chargement des mouvements encore présents à la date du calcul
                Dim mc As MvtCollection = MvtCollection.LoadFromCheptelGroupeAge(Me._Cheptel, Me._DtEffectif, _
                                                                                 cat.TypeProduction, _
                                                                                 cat.Sexe, _
                                                                                 cat.TypeBovin, _
                                                                                 cat.LimiteAgeDebut, _
                                                                                 cat.LimiteAgeFin)
                ' s'il y a quelque chose, on insert tous les bovins dans la base de données...
                If mc IsNot Nothing AndAlso mc.Count > 0 Then
                    ' création des lignes de calcul par bovins présents
                    For Each mouvement As Mvt In mc
                        ' Each movement still present at DtEffectif in this category becomes one
                        ' detail row. The row records the bovine, its entry cause and the category
                        ' it was counted in.
                        Dim newBov As New EffectifDetailBovin
                        newBov.CodeEffectif = Me.IdEffectif
                        newBov.NumeroBovin = mouvement.NumeroBovin
                        newBov.CauseEntree = mouvement.CauseEntree.Code
                        newBov.CodeCategorie = cat.IdCategorie

                        ' incrémentation nombre bovins
                        TotalBovinsCatHomo += 1
                        ' ajout de l'objet dans la collection
                        Me.Bovins.Add(newBov)
                    Next
                End If
            Next

            ' contrôle de cohérence du calcul exhaustif
            Dim FullBovinsAtDate As MvtCollection = MvtCollection.LoadFromCheptel(Me._Cheptel, Me._DtEffectif)
            ' If the full load returns Nothing, an empty collection is used, so the comparison
            ' treats it as 0 animals present.
            If FullBovinsAtDate Is Nothing Then FullBovinsAtDate = MvtCollection.NewInstance

            ' The categories of the mode must cover every animal present exactly once. For
            ' example, if the categories add up to 48 but 50 animals are present, some animals
            ' fall in no category. If they add up to 52, some fall in two. Either way the
            ' transaction is rolled back and no new rows are kept.
            If TotalBovinsCatHomo <> FullBovinsAtDate.Count Then
                ' Placeholders are {0} the total from the categories, {1} the total present, {2}
                ' the herd number and {3} the counting date.
                UserMessage.MessageCritical("Calcul de l'effectif par categorie", _
                                            "Pour le cheptel {2}, le calcul effectué (Total : {0}) est incohérent avec le nombre de bovins totaux présents au {3} (Total : {1}) !", _
                                            TotalBovinsCatHomo, FullBovinsAtDate.Count, Me._Cheptel.FormattedNumeroTiers, Me._DtEffectif.ToShortDateString)
                GoTo schPasGlop
            End If

            ' on indique les dates de MAJ cheptel et des données belterex
            Me._DtMajFichierSource = Mvt.DateChargementFichier
            ' Replaces the 1/1/1950 placeholder, so the extraction date and NombreBovinsLibelle
            ' become visible only after a successful calculation.
            Me._DtExtraction = Date.Now

            ' signal de fin du calcul
            Me.OnPropertyChanged("NombreBovins")

            ' enregistrement de l'effectif en base
            If Me.SaveToDatabase Then
                ' The commit happens only when the final save succeeds; every other failure goes
                ' through schPasGlop.
                Me.CommitTransaction()
            Else
                GoTo schPasGlop
            End If

' Success and failure both reach this point, so the entity is always reloaded, the counts are
' rebuilt and the running flag is cleared.
schFinDeAlerte:
            ' refresh
            Me.Reload()
            Me.FillCategorieCollections()

            ' fin du calcul
            Me._CalculRunning = False
            ' Stops here so the success path does not fall through into the rollback block below.
            Exit Sub

schPasGlop:
            ' annulation de la transaction
            Me.RollbackTransaction()
            ' After the rollback, control jumps back to the shared refresh above instead of
            ' leaving the entity with _CalculRunning still True.
            GoTo schFinDeAlerte
        End Sub

        ''' <summary>
        ''' Force le rechargement des données des bovins directement depuis la base de données.
        ''' </summary>
        Public Sub ForceLoadBovinsFromDatabase()
            ' Applies to the detail rows and to both category groupings, because the same bovine
            ' rows are referenced from each.
            For Each bov As EffectifDetailBovin In Me.Bovins
                bov.ForceLoadBovinFromDatabase()
            Next

            For Each cat As EffectifDetailCategorie In Me._ColCategorieTout
                cat.ForceLoadBovinsFromDatabase()
            Next

            For Each cat As EffectifDetailCategorie In Me._ColCategoriePensionUniquement
                cat.ForceLoadBovinsFromDatabase()
            Next
        End Sub

        ''' <summary>
        ''' Détermine les différentes collections de catégories
        ''' </summary>
        Private Sub FillCategorieCollections()
            ' ré-instanciation des collections
            Me._ColCategorieTout = EffectifDetailCategorieCollection.NewInstance
            Me._ColCategoriePensionUniquement = EffectifDetailCategorieCollection.NewInstance

            ' création d'une catégorie "courante"
            Dim catCourantTout As EffectifDetailCategorie = Nothing
            Dim catCourantPension As EffectifDetailCategorie = Nothing

            ' parcours des bovins existants, ordonnés par catégorie
            Dim orderedBovins As IEnumerable(Of EffectifDetailBovin) = From bov As EffectifDetailBovin In Me.Bovins Order By bov.CodeCategorie
            ' The bovines are sorted by CodeCategorie, so each category forms one unbroken run. A
            ' new group starts only when the code changes, and without the sort one category could
            ' appear as several groups. For example, codes A, A, B with the second A and the B
            ' bought into boarding give DecompteTout = [A:2, B:1] and DecomptePensionUniquement =
            ' [A:1, B:1].
            For Each bov As EffectifDetailBovin In orderedBovins
                ' vérification de cohérence entre les catégories existantes et le code catégorie du bovin
                If catCourantTout Is Nothing OrElse catCourantTout.CodeCategorie <> bov.CodeCategorie Then
                    ' ajout d'une nouvelle dans la collection
                    catCourantTout = Me._ColCategorieTout.AddNew
                End If

                ' on ajoute le bovin dans la catégorie de la collection la plus large
                catCourantTout.AddBovin(bov)

                ' si la ligne de bovin provient d'un achat avec pension, alors on effectue toutes les opérations une seconde fois
                If bov.CauseEntree = "P" Then
                    ' vérification de cohérence entre les catégories existantes et le code catégorie du bovin
                    If catCourantPension Is Nothing OrElse catCourantPension.CodeCategorie <> bov.CodeCategorie Then
                        ' ajout d'une nouvelle dans la collection
                        catCourantPension = Me._ColCategoriePensionUniquement.AddNew
                    End If

                    ' on ajoute le bovin dans la catégorie de la collection des bovins en pension
                    catCourantPension.AddBovin(bov)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Gère l'event ListChanged des collections filles
        ''' </summary>
        Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, _
                                                    ByVal e As System.ComponentModel.ListChangedEventArgs)
            ' bovins
            If sender Is Me._Bovins Then
                ' During a synchronisation update, the KeepDatastate variant reports the change.
                ' Any other change to the bovine list goes through the ordinary OnPropertyChanged.
                If UpdatableDataEntity.GetElementIsProcessingMajSync(e) Then
                    Me.OnPropertyChangedWithKeepDatastate("Bovins")
                Else
                    Me.OnPropertyChanged("Bovins")
                End If
            End If
        End Sub
#End Region

#Region "Méthodes Privées & de classe"

        ''' <summary>
        ''' Charge un effectif par Id depuis la base de données.
        ''' </summary>
        ''' <param name="idEffectif">Id de l'effectif</param>
        Private Shared Function ReadData(ByVal idEffectif As Integer) As DataRow
            ' Returns the row for this id, or Nothing when there is none; Load turns that Nothing
            ' into a Nothing entity.
            Return EdeDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                        "stats.sp_get_EFF_PAR_CATEGORIE_Id", _
                                                        New SqlParameter("@IdEffectif", idEffectif))
        End Function

        ''' <summary>
        ''' Charge l'effectif par catégorie correspondant à cet Id
        ''' </summary>
        ''' <param name="idEffectif">Id de l'élément à charger</param>
        Public Shared Function Load(ByVal idEffectif As Integer) As Effectif
            ' lecture des données
            Dim dRow As DataRow = Effectif.ReadData(idEffectif)

            ' chargement de l'objet
            If dRow IsNot Nothing Then
                Return New Effectif(dRow, 1)
            End If

            ' retour par défaut
            Return Nothing
        End Function

        ''' <summary>
        ''' Charge un effectif par catégorie pour ce cheptel à cette date donnée.
        ''' </summary>
        ''' <param name="chept">Cheptel</param>
        ''' <param name="dtEffectif">Date de l'effectif, à Minuit.</param>
        ''' <param name="mode">Code du mode d'extraction</param>
        Public Shared Function Load(ByVal chept As Cheptel, _
                                    ByVal dtEffectif As Date, _
                                    ByVal mode As String) As Effectif
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            ' Passes the herd's own number, so both overloads read through the same stored
            ' procedure and return Nothing when no calculation exists for that herd, date and
            ' mode.
            Return Effectif.Load(chept.NumeroCheptel, dtEffectif, mode)
        End Function

        ''' <summary>
        ''' Charge un effectif par catégorie pour ce cheptel à cette date donnée.
        ''' </summary>
        ''' <param name="numeroCheptel">Numéro du cheptel</param>
        ''' <param name="dtEffectif">Date de l'effectif, à Minuit.</param>
        ''' <param name="mode">Code du mode d'extraction</param>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                    ByVal dtEffectif As Date, _
                                    ByVal mode As String) As Effectif
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            ' lecture des données
            Dim dRow As DataRow = EdeDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                                       "stats.sp_get_EFF_PAR_CATEGORIE_CheptelDateMode", _
                                                                       New SqlParameter("@NumCheptel", numeroCheptel.Numero), _
                                                                       New SqlParameter("@DtEffectif", dtEffectif), _
                                                                       New SqlParameter("@CdModeExtraction", mode))

            ' chargement de l'objet
            If dRow IsNot Nothing Then
                Return New Effectif(dRow, 1)
            End If

            ' retour par défaut
            Return Nothing
        End Function
#End Region

#Region "Variables Privées"

        ' Cheptel de ces données
        Private _Cheptel As Cheptel
        Private _NumeroCheptel As IdentifiantTiers

        ' Date de l'effectif, date de l'extraction, date de la dernière mise à jour CHEPTEL & BELTEREX
        Private _DtEffectif As Date
        Private _DtExtraction As Date
        Private _DtMajFichierSource As Date

        ' Mode d'extraction de l'effectif
        Private _CdModeExtraction As String
        Private _ModeExtraction As ModeExtractionEffectif

        ' Liste des bovins associés avec leur catégorie correspondante
        Private _Loaded_Bovins As Boolean
        Private _Bovins As EffectifDetailBovinCollection

        Private _Loaded_AdhesionsCfg As Boolean
        Private _AdhesionsCfg As Lordaren.Elevage.Objets.GestionCheptel.AdhesionCfgCollection

        ' Décompte par catégorie pour tous les bovins & pour les bovins en pension uniquement
        Private _ColCategorieTout As EffectifDetailCategorieCollection
        Private _ColCategoriePensionUniquement As EffectifDetailCategorieCollection

        ' flag de calcul running
        Private _CalculRunning As Boolean
#End Region

    End Class
End Namespace
