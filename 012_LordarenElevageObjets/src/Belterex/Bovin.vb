Imports Microsoft.Data.SqlClient
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.References

Namespace Belterex
    ''' <summary>
    ''' Représente un animal bovin
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Bovin
        Inherits BaseBovin
        Implements ICopyable(Of Bovin)

        ''' <summary>
        ''' The fields below are written, in this order, by InternalSerializeOwnedData and read back
        ''' in InternalDeserializeOwnedData. A new field must be added to both methods at the same
        ''' position.
        ''' </summary>
        Private _DerniereRefGen As String
        Private _DerniereDateRefGen As Date
        Private _Mouvements As MvtCollection
        ''' <summary>
        ''' The _Loaded flags, not the collection fields, decide whether Lactations and
        ''' ObservationsLaitieres query the database.
        ''' </summary>
        Private _Loaded_Lactations As Boolean
        Private _Lactations As LactationCollection
        Private _Loaded_ObservationsLaitieres As Boolean
        Private _ObservationsLaitieres As ObservationLaitiereCollection

#Region " CONSTRUCTEURS "

        '********************************************
        ' CONSTRUCTEURS
        '********************************************
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' rowPosition is passed unchanged to the base, which fills the entity from dRow.
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Private because runtime serialization finds this constructor by reflection.
            MyBase.New(info, context)
        End Sub

#End Region

#Region " SERIALISATION "

        '****************************
        ' SERIALISATION
        '****************************
        ''' <summary>
        ''' Prise en charge de la sérialisation
        ''' </summary>
        ''' <param name="info">Données de sérialisation</param>
        ''' <param name="context">Contexte de la sérialisation</param>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Nothing is added here. This class's own fields are written by
            ' InternalSerializeOwnedData below.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Prise en charge du protocole de sérialisation
        ''' </summary>
        ''' <param name="writer">Objet utilitaire fournissant des méthodes simplifiées de sérialisation des types de données de base.</param>
        ''' <param name="context">Informations de contexte supplémentaires.</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            ' Base data is written first and, in InternalDeserializeOwnedData, read first. The two
            ' methods must keep exactly the same order.
            MyBase.InternalSerializeOwnedData(writer, context)
            ' sérialisation de la classe
            writer.WriteOptimized(_DerniereRefGen)
            writer.WriteOptimized(_DerniereDateRefGen)
            ' _Mouvements is still Nothing if Mouvements was never read, and is written in that
            ' state.
            writer.WriteObject(_Mouvements)
            ' The flags travel with the collections, so a deserialized animal does not query the
            ' database again for data already loaded.
            writer.Write(_Loaded_Lactations)
            writer.WriteObject(_Lactations)
            writer.Write(_Loaded_ObservationsLaitieres)
            writer.WriteObject(_ObservationsLaitieres)
        End Sub

        ''' <summary>
        ''' Prise en charge du protocole de désérialisation
        ''' </summary>
        ''' <param name="reader">Objet utilitaire fournissant des méthodes simplifiées de désérialisation des types de données de base.</param>
        ''' <param name="context">Informations de contexte supplémentaires.</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            ' This must mirror InternalSerializeOwnedData: base first, then the fields in the same
            ' order, each with the matching read method.
            Call MyBase.InternalDeserializeOwnedData(reader, context)
            'désérialisation des données de la classe
            With reader
                _DerniereRefGen = .ReadOptimizedString
                _DerniereDateRefGen = .ReadOptimizedDateTime
                ' CType throws InvalidCastException if the stream holds another type at this
                ' position, as happens when the write and read orders differ.
                _Mouvements = CType(.ReadObject(), MvtCollection)
                _Loaded_Lactations = .ReadBoolean
                _Lactations = CType(.ReadObject(), LactationCollection)
                _Loaded_ObservationsLaitieres = .ReadBoolean
                _ObservationsLaitieres = CType(.ReadObject(), ObservationLaitiereCollection)
            End With
        End Sub

#End Region

#Region " IMPLEMENTATION DE ICopyable(Of Bovin) "

        ''' <summary>
        ''' Copie l'objet courant dans un nouvel objet
        ''' </summary>
        ''' <returns>L'objet copié</returns>
        ''' <remarks>L'utilisation de la méthode Copy est préférable à celle de la méthode Clone
        ''' système qui n'effectue que des copies en MemberwiseClone (copies champ par champ). Retourne 
        ''' un nouvel objet indépendant de l'objet d'origine (donc, en particulier, sans cross-reference 
        ''' sur l'original)</remarks>
        Public Shadows Function Copy() As Bovin Implements ICopyable(Of Bovin).Copy
            ' The cast relies on CopyCore returning a Bovin when called on a Bovin.
            Return CType(MyBase.CopyCore(), Bovin)
        End Function

#End Region

#Region " IMPLEMENTATION DE ITypeEntiteMetier "

        ''' <summary>
        ''' Retourne "Bovin"
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bovin"
            End Get
        End Property

#End Region

#Region " IMPLEMENTATION DE IBagage "

        ''' <summary>
        ''' Remplit l'objet (this) à partir du row spécifié
        ''' </summary>
        ''' <param name="dRow">Le DataRow source de données</param>
        ''' <param name="rowPosition">La position du row à remplir (0 début>)</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")
            SetNumAnimal(dRow.Item("CpBovin").ToString, dRow.Item("NumBovin").ToString)
            ' Upper-cased with the invariant culture, so "f" and "F" give the same code whatever
            ' the thread culture.
            SetSexe(dRow.Item("Sexe").ToString.ToUpperInvariant)

            ' NULL text columns become empty strings, so this method never passes Nothing to the
            ' setters.
            If (Not dRow.IsNull("Nom")) Then
                SetNom(dRow.Item("Nom").ToString)
            Else
                SetNom(String.Empty)
            End If

            ' DtNaissance has no NULL check. A DBNull value makes CDate throw
            ' InvalidCastException, so every row must carry a birth date.
            SetDateNaissance(CDate(dRow.Item("DtNaissance")))

            ' The herd of birth is set only when both country code and number are present. A
            ' half-filled pair is stored as two empty strings.
            If ((Not dRow.IsNull("CpNaisseur")) And (Not dRow.IsNull("NumNaisseur"))) Then
                SetChepNaiss(dRow.Item("CpNaisseur").ToString, dRow.Item("NumNaisseur").ToString) ' ATTENTION Refonte 6.2
            Else
                SetChepNaiss(String.Empty, String.Empty)
            End If

            If (Not dRow.IsNull("NumTravail")) Then
                SetNumTravail(dRow.Item("NumTravail").ToString)
            Else
                SetNumTravail(String.Empty)
            End If

            If (Not dRow.IsNull("TypeRacial")) Then
                SetTypeRacialSujet(dRow.Item("TypeRacial").ToString)
            Else
                SetTypeRacialSujet(String.Empty)
            End If

            ' Same both-or-nothing rule for the mother's identifier.
            If ((Not dRow.IsNull("CpMere")) And (Not dRow.IsNull("NumMere"))) Then
                SetNumMere(dRow.Item("CpMere").ToString, dRow.Item("NumMere").ToString)
            Else
                SetNumMere(String.Empty, String.Empty)
            End If

            If (Not dRow.IsNull("TypeRacialMere")) Then
                SetTypeRacialMere(dRow.Item("TypeRacialMere").ToString)
            Else
                SetTypeRacialMere(String.Empty)
            End If

            If (Not dRow.IsNull("TypeRacialPere")) Then
                SetTypeRacialPere(dRow.Item("TypeRacialPere").ToString)
            Else
                SetTypeRacialPere(String.Empty)
            End If

            ' Date.MinValue stands for "no first calving". Callers test for that value, since a
            ' Date cannot be Nothing.
            If (Not dRow.IsNull("DatePremVelage")) Then
                SetDatePremierVelage(CDate(dRow.Item("DatePremVelage")))
            Else
                SetDatePremierVelage(Date.MinValue)
            End If

            ' Same both-or-nothing rule for the father's identifier.
            If ((Not dRow.IsNull("CpPere")) And (Not dRow.IsNull("NumPere"))) Then
                SetNumPere(dRow.Item("CpPere").ToString, dRow.Item("NumPere").ToString)
            Else
                SetNumPere(String.Empty, String.Empty)
            End If

            _DerniereRefGen = If(Not dRow.IsNull("DernRefGen"), dRow.Item("DernRefGen").ToString, String.Empty)

            ' Date.MinValue means no date for the last genetic reference.
            _DerniereDateRefGen = If(Not dRow.IsNull("DernDateRefGen"), CDate(dRow.Item("DernDateRefGen")), Date.MinValue)

            ' Cleared so that after a refill from a row, Lactations and ObservationsLaitieres
            ' query again on the next access instead of returning data from an earlier load.
            _Loaded_Lactations = False
            _Loaded_ObservationsLaitieres = False
        End Sub

        ''' <summary>
        ''' Retourne le DataRow complet de l'entité
        ''' </summary>
        ''' <remarks>La source de données utilisée dans cette méthode devrait toujours retourner un row
        ''' unique. Dans le cas où ce n'est pas le cas, implémenter ici en utilisant l'IdentitKey 
        ''' pour filter l'exécution de la requête afin de garantir l'unicité du row retourné</remarks>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Uses the same stored procedure as Load. The result is Nothing if the animal is
                ' no longer found.
                Return ReadData(Me.Numero)
            End Get
        End Property

#End Region

#Region " AUTRES PROPRIETES, METHODES "

        ''' <summary>
        ''' (REDEFINITION POUR RENVOI AUTOMATIQUE DU TYPE DERIVE)
        ''' Retourne la filiation génétique de l'animal (ses parents, ses grand-parents exceptés les grand-parents
        ''' maternels pour lesquels on a qu'un type racial, mais pas de numéro de marque)
        ''' </summary>
        Protected Overrides Function LoadGenealogie(ByVal bov As IdentifiantBovin) As BaseGenealogie
            Return Lordaren.Elevage.Objets.Belterex.Genealogie.Load(Numero)
        End Function

        ''' <summary>
        ''' Propriété en lecture seulement renvoyant la dernière référence 
        ''' génétique pour le bovin
        ''' </summary>
        Public ReadOnly Property DerniereReferenceGenetique() As String
            Get
                Return _DerniereRefGen
            End Get
        End Property

        ''' <summary>
        ''' Propriété en lecture seulement renvoyant la date de la dernière référence 
        ''' génétique pour le bovin
        ''' </summary>
        Public ReadOnly Property DateDerniereReferenceGenetique() As Date
            Get
                Return Me._DerniereDateRefGen
            End Get
        End Property

        ''' <summary>
        ''' (REDEFINITION POUR AMELIORER LES PERFORMANCE, EN EVITANT DE PASSER PAR L'ENSEMBLE DES EVENEMENTS DE REPROD)
        ''' Retourne la date de la dernière IA pour le bovin
        ''' </summary>
        ''' <remarks>Renvoie Date.MinValue si aucune IA trouvée</remarks>
        Public Overrides ReadOnly Property DateDerniereIA() As Date
            Get
                ' Not cached. Each read runs a query with Date.Now as the cut-off, so two reads
                ' can differ, and reading it across many animals costs one round trip per read.
                Return LoadDateDerniereIA(Me.Numero, Date.Now)
            End Get
        End Property

        ''' <summary>
        ''' (REDEFINITION POUR AMELIORER LES PERFORMANCE, EN EVITANT DE PASSER PAR L'ENSEMBLE DES EVENEMENTS DE REPROD)
        ''' Retourne la date du dernier vêlage pour le bovin
        ''' </summary>
        ''' <remarks>Renvoie Date.MinValue si aucun vêlage trouvé</remarks>
        Public Overrides ReadOnly Property DateDernierVelage() As Date
            Get
                ' Not cached. Each read runs a query with Date.Now as the cut-off.
                Return LoadDateDernierVelage(Me.Numero, Date.Now)
            End Get
        End Property

        ''' <summary>
        ''' Retourne la collection des mouvements pour un bovin
        ''' </summary>
        Public ReadOnly Property Mouvements() As MvtCollection
            Get
                ' Loaded on first access and kept. The test is on Nothing, so if the load yields
                ' Nothing, the next access queries again.
                If (_Mouvements Is Nothing) Then
                    _Mouvements = MvtCollection.LoadFromBovin(Me)
                End If

                Return _Mouvements
            End Get
        End Property

        ''' <summary>
        ''' Retourne la filiation génétique de l'animal (ses parents, ses grand-parents exceptés les grand-parents
        ''' maternels pour lesquels on a qu'un type racial, mais pas de numéro de marque)
        ''' </summary>
        Public Shadows ReadOnly Property Genealogie() As Genealogie
            Get
                ' The cast succeeds because LoadGenealogie above returns the Genealogie type of
                ' this namespace.
                Return CType(MyBase.Genealogie, Genealogie)
            End Get
        End Property

        ''' <summary>
        ''' Retourne la collection des lactations pour une vache (NumBovin devrait appartenir à un cheptel de femelles bovines)
        ''' </summary>
        Public ReadOnly Property Lactations() As LactationCollection
            Get
                ' Keyed on the flag, so the query runs once even if it found nothing.
                If (Not Me._Loaded_Lactations) Then
                    _Lactations = LactationCollection.Load(Me)
                    ' An empty collection replaces Nothing, so callers can enumerate the result
                    ' without a null test.
                    If _Lactations Is Nothing Then _Lactations = LactationCollection.NewInstance()
                    _Loaded_Lactations = True
                End If

                Return _Lactations
            End Get
        End Property

        ''' <summary>
        ''' Retourne la collection d'observations laitières depuis l'origine pour une vache (NumBovin un cheptel de femelles bovines)
        ''' </summary>
        Public ReadOnly Property ObservationsLaitieres() As ObservationLaitiereCollection
            Get
                If (Not Me._Loaded_ObservationsLaitieres) Then
                    _ObservationsLaitieres = ObservationLaitiereCollection.Load(Me)
                    ' An empty collection replaces Nothing, so callers can enumerate the result
                    ' without a null test.
                    If _ObservationsLaitieres Is Nothing Then _ObservationsLaitieres = ObservationLaitiereCollection.NewInstance()
                    _Loaded_ObservationsLaitieres = True
                End If

                Return _ObservationsLaitieres
            End Get
        End Property

        ''' <summary>
        ''' Retourne le dernier mouvement connu pour le bovin
        ''' </summary>
        Public ReadOnly Property MouvementCourant() As Mvt
            Get
                ' The latest DateEntree comes first, and ElementAtOrDefault(0) gives Nothing for
                ' an animal with no movements. OrderByDescending is stable, so ties keep the
                ' collection's order.
                Return If(Mouvements Is Nothing, Nothing, Mouvements.OrderByDescending(Function(m) m.DateEntree)?.ElementAtOrDefault(0))
            End Get
        End Property
#End Region

#Region " METHODES STATIQUES PRIVEES ET PARTAGEES "

        '***********************************
        ' METHODES STATIQUES PRIVEES ET PARTAGEES
        '***********************************
        ''' <summary>
        ''' Charge le DataRow présentant les paramètres spécifiés à partir de la source de données
        ''' </summary>
        ''' <param name="bovin">Le numéro du bovin</param>
        ''' <returns>Le DataRow ou Nothing s'il n'a pas été trouvé</returns>
        Private Shared Function ReadData(ByVal bovin As IdentifiantBovin) As DataRow
            If bovin Is Nothing Then Throw New ArgumentNullException("bovin")
            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()

            ' The animal is identified by its country code plus national number.
            Return dataWorker.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_BOV", _
                                            New SqlParameter("@CpBovin", bovin.CodePays), _
                                            New SqlParameter("@NumBovin", bovin.NumeroNational))
        End Function

        ''' <summary>
        ''' Renvoie un bovin à partir de son numéro
        ''' </summary>
        ''' <param name="bovin">Le numéro du bovin</param>
        Public Shared Function Load(ByVal bovin As IdentifiantBovin) As Bovin
            If bovin Is Nothing Then Throw New ArgumentNullException("bovin")
            Dim dRow As DataRow = ReadData(bovin)
            ' A missing animal gives Nothing rather than an exception.
            If (dRow IsNot Nothing) Then
                Return New Bovin(dRow, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Retourne la date de la dernière IA pour le bovin avant dtLimite
        ''' </summary>
        ''' <param name="bovin">Le bovin dont on recherche la dernière IA</param>
        ''' <returns>Renvoie Date.MinValue si aucune IA trouvée</returns>
        Public Shared Function LoadDateDerniereIA(ByVal bovin As IdentifiantBovin, ByVal dtLimite As Date) As Date
            If bovin Is Nothing Then Throw New ArgumentNullException("bovin")

            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            ' The "IA" event type restricts the lookup to this kind of reproduction event before
            ' dtLimite.
            Dim o As Object = dataWorker.ExecuteScalar(CommandType.StoredProcedure, "belterex.sp_getval_EVTREPRO_DernierEvt", _
                                                       New SqlParameter("@PaysBovin", bovin.CodePays), _
                                                       New SqlParameter("@Bovin", bovin.NumeroNational), _
                                                       New SqlParameter("@TypeEven", "IA"), _
                                                       New SqlParameter("@DtLimite", dtLimite))
            ' Both Nothing (no row) and DBNull (a NULL value) map to Date.MinValue, the "none
            ' found" value.
            If o IsNot Nothing AndAlso o IsNot DBNull.Value Then
                Return CDate(o)
            End If

            Return Date.MinValue
        End Function

        ''' <summary>
        ''' Retourne la date du dernier vêlage pour le bovin avant dtLimite
        ''' </summary>
        ''' <param name="bovin">Le bovin dont on recherche le dernier vêlage</param>
        ''' <returns>Renvoie Date.MinValue si aucun vêlage trouvé</returns>
        Public Shared Function LoadDateDernierVelage(ByVal bovin As IdentifiantBovin, ByVal dtLimite As Date) As Date
            If bovin Is Nothing Then Throw New ArgumentNullException("bovin")

            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            ' The animal is passed as the mother, since calvings are looked up with it as the dam.
            Dim o As Object = dataWorker.ExecuteScalar(CommandType.StoredProcedure, "belterex.sp_getval_BOV_DernierVelage", _
                                                       New SqlParameter("@CpMere", bovin.CodePays), _
                                                       New SqlParameter("@NumMere", bovin.NumeroNational), _
                                                       New SqlParameter("@DtLimite", dtLimite))
            ' Both Nothing (no row) and DBNull (a NULL value) map to Date.MinValue, the "none
            ' found" value.
            If o IsNot Nothing AndAlso o IsNot DBNull.Value Then
                Return CDate(o)
            End If

            Return Date.MinValue
        End Function

#End Region

    End Class

    '***************************************
    ' COLLECTION D'OBJETS Bovin
    '***************************************
    ''' <summary>
    ''' Représente la collection des bovins en base
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BovinCollection
        Inherits BaseDataEntityCollection(Of Bovin)

#Region " CONSTRUCTEURS "

        '***************************
        ' CONSTRUCTEURS
        '***************************
        ''' <summary>
        ''' Cette classe n'a pas de constructeur public par défaut, on ne peut utiliser
        ''' que les méthodes factory NewInstance() ou Load()
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Private because runtime serialization finds this constructor by reflection. It adds no
        ''' state of its own.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " SERIALISATION "

        '***************************
        ' SERIALISATION
        '***************************
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' This collection declares no fields, so the base writes its whole state.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " METHODES STATIQUES DE CREATION "

        '*********************************
        ' METHODES STATIQUES DE CREATION
        '*********************************
        ''' <summary>
        ''' Crée une nouvelle instance de collection
        ''' </summary>
        ''' <returns>La collection</returns>
        Public Shared Shadows Function NewInstance() As BovinCollection
            ' The parameterless constructor is private, so instances come only from NewInstance or
            ' the Load methods.
            Return New BovinCollection
        End Function

        ''' <summary>
        ''' Crée une collection à partir d'un enumerable d'animaux
        ''' </summary>
        ''' <param name="queryResult">Le enumerable à partir duquel constituer la collection</param>
        ''' <returns>La collection</returns>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Bovin)) As BovinCollection
            ' Shadows the base factory so the result is typed as BovinCollection.
            Dim bovins As BovinCollection = BovinCollection.NewInstance()
            bovins.InitializeCollection(queryResult)
            Return bovins
        End Function

#End Region

#Region " METHODES STATIQUES DE RECHERCHE "

        '**********************************
        ' METHODES STATIQUES DE RECHERCHE
        '**********************************
        ''' <summary>
        ''' Renvoie une collection de bovins à partir des critères spécifiés
        ''' </summary>
        ''' <param name="numCheptelPassage">Cheptel de passage (inventaire) du bovin</param>
        ''' <param name="dtInventaire">Date de l'inventaire</param>
        ''' <param name="ageMinMois">Age minimum</param>
        ''' <param name="sexe">Sexe</param>
        Public Overloads Shared Function Load(ByVal numCheptelPassage As String, _
                                              ByVal dtInventaire As Date?, _
                                              ByVal ageMinMois As Integer?, _
                                              ByVal sexe As Sexe, _
                                              ByVal withRefGen As TriState) As BovinCollection
            ' Nothing as handler means no progress reporting.
            Return BovinCollection.LoadBovin(numCheptelPassage, dtInventaire, ageMinMois, sexe, withRefGen, Nothing)
        End Function

        ''' <summary>
        ''' Renvoie une collection de bovins à partir des critères spécifiés en cours l'évolution du chargement
        ''' </summary>
        ''' <param name="numCheptelPassage">Cheptel de passage (inventaire) du bovin</param>
        ''' <param name="dtInventaire">Date de l'inventaire</param>
        ''' <param name="ageMinMois">Age minimum</param>
        ''' <param name="sexe">Sexe</param>
        Public Overloads Shared Function Load(ByVal numCheptelPassage As String, _
                                              ByVal dtInventaire As Date?, _
                                              ByVal ageMinMois As Integer?, _
                                              ByVal sexe As Sexe, _
                                              ByVal withRefGen As TriState, _
                                              ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinCollection
            Return BovinCollection.LoadBovin(numCheptelPassage, dtInventaire, ageMinMois, sexe, withRefGen, handler)
        End Function

        ''' <summary>
        ''' Retourne la collection des animaux correspondants aux critères spécifiés pour un cheptel
        ''' </summary>
        ''' <param name="chept">Le cheptel dont on veut soumettre les veaux au CBP pour une année</param>
        ''' <param name="an">L'annéee dont on veut soumettre les veaux au CBP</param>
        ''' <returns>La collection d'animaux correspondante</returns>
        Public Overloads Shared Function LoadVeauxCBP(ByVal chept As IdentifiantCheptel, _
                                                      ByVal an As Annee) As BovinCollection
            ' Nothing as handler means no progress reporting. chept and an are checked in
            ' InternalLoadVeauxCBP.
            Return BovinCollection.InternalLoadVeauxCBP(chept, an, Nothing)
        End Function

        ''' <summary>
        ''' Retourne la collection des animaux correspondants aux critères spécifiés pour un cheptel avec 
        ''' reutour du pourcentage de chargement
        ''' </summary>
        ''' <param name="chept">Le cheptel dont on veut soumettre les veaux au CBP pour une année</param>
        ''' <param name="an">L'annéee dont on veut soumettre les veaux au CBP</param>
        ''' <param name="handler">Le EventHandler pour la remonte du % de chargement</param>
        ''' <returns>La collection d'animaux correspondante</returns>
        Public Overloads Shared Function LoadVeauxCBP(ByVal chept As IdentifiantCheptel, _
                                                      ByVal an As Annee, _
                                                      ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinCollection
            Return BovinCollection.InternalLoadVeauxCBP(chept, an, handler)
        End Function

#End Region

        '*********************************
        ' METHODES PRIVEES DE RECHERCHE
        '*********************************
#Region " METHODES PRIVEES "

        ''' <summary>
        ''' Charge une collection à partir des critères spécifiés
        ''' </summary>
        Private Overloads Shared Function LoadBovin(ByVal numCheptelPassage As String, _
                                                    ByVal dtInventaire As Date?, _
                                                    ByVal ageMinMois As Integer?, _
                                                    ByVal sexe As Sexe, _
                                                    ByVal withRefGen As TriState, _
                                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinCollection
            ' rangement des critères de recherches dans les variables de test
            Dim testNumCheptelPassage As Boolean = (Not String.IsNullOrEmpty(numCheptelPassage))
            ' Each criterion is sent as a Test flag plus a value. The flag is True only when the
            ' caller supplied that criterion.
            Dim testDtInventaire As Boolean = (dtInventaire.HasValue)
            Dim testAgeMinMois As Boolean = (ageMinMois.HasValue)
            ' Must stay after testAgeMinMois. .Value below throws InvalidOperationException on an
            ' empty Nullable, so a missing age is set to 0 only once the flag has recorded that
            ' none was given.
            If (Not ageMinMois.HasValue) Then ageMinMois = 0
            Dim testSexe As Boolean = (sexe <> Sexe.NonDefini)
            ' UseDefault gives @TestHasRefGen False, and hasRefGen then keeps its default of
            ' False.
            Dim testHasRefGen As Boolean = (withRefGen <> TriState.UseDefault)
            Dim hasRefGen As Boolean
            If (withRefGen = TriState.True) Then hasRefGen = True
            If (withRefGen = TriState.False) Then hasRefGen = False

            ' Traduction des sexes dans un type utilisable par la source de données
            Dim sexeEco As String

            ' NonDefini and any value outside the listed members both send "X". Only NonDefini
            ' also sends @TestSexe as False.
            Select Case sexe
                Case Sexe.Femelle
                    sexeEco = "F"

                Case Sexe.Mâle
                    sexeEco = "M"

                Case Sexe.NonDefini
                    sexeEco = "X"

                Case Else
                    sexeEco = "X"
            End Select

            ' A missing dtInventaire is sent as DBNull.Value, so SQL gets an explicit NULL. A
            ' SqlParameter whose Value is Nothing is not sent at all.
            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance
            Dim bovinCol As BovinCollection = BovinCollection.NewInstance
            BovinCollection.ConnectDataProcessingEvents(bovinCol, dataWorker, handler)

            ' chargement des données
            Dim dTable As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_BOV_MulticritereEcb", _
                                              New SqlParameter("@TestCheptel", testNumCheptelPassage), _
                                              New SqlParameter("@Cheptel", numCheptelPassage), _
                                              New SqlParameter("@TestDtRecherche", testDtInventaire), _
                                              New SqlParameter("@DtRecherche", If(dtInventaire.HasValue, CObj(dtInventaire.Value), DBNull.Value)), _
                                              New SqlParameter("@TestAgeMinMois", testAgeMinMois), _
                                              New SqlParameter("@AgeMinMois", ageMinMois.Value), _
                                              New SqlParameter("@TestSexe", testSexe), _
                                              New SqlParameter("@Sexe", sexeEco), _
                                              New SqlParameter("@TestHasRefGen", testHasRefGen), _
                                              New SqlParameter("@HasRefGen", hasRefGen))
            ' A Nothing table makes the method return Nothing rather than an empty collection.
            If (dTable Is Nothing) Then
                bovinCol = Nothing
            Else
                ' remplissage de la collection
                bovinCol.Fill(True, dTable)
            End If

            BovinCollection.DisconnectDataProcessingEvents(bovinCol, dataWorker, handler)

            Return bovinCol
        End Function

        ''' <summary>
        ''' Retourne la collection des animaux correspondants aux critères spécifiés pour un cheptel
        ''' </summary>
        ''' <param name="chept">Le cheptel dont on veut soumettre les veaux au CBP pour une année</param>
        ''' <param name="an">L'annéee dont on veut soumettre les veaux au CBP</param>
        ''' <returns>La collection d'animaux correspondante</returns>
        Private Overloads Shared Function InternalLoadVeauxCBP(ByVal chept As IdentifiantCheptel, _
                                                               ByVal an As Annee, _
                                                               ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            If an Is Nothing Then Throw New ArgumentNullException("an")

            ' Only chept.Numero and the first and last day of an are sent below. The herd's
            ' country code is not part of the query.
            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance
            Dim bovinCol As BovinCollection = BovinCollection.NewInstance
            ' Connected before the query and disconnected after the fill, so progress covers both
            ' the read and the fill.
            BovinCollection.ConnectDataProcessingEvents(bovinCol, dataWorker, handler)

            ' chargement des données
            Dim dTable As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_BOV_VeauxSoumisCPB", _
                                                              New SqlParameter("@Cheptel", chept.Numero), _
                                                              New SqlParameter("@DtDeb", an.PremierJour), _
                                                              New SqlParameter("@DtFin", an.DernierJour))
            ' A Nothing table makes the method return Nothing rather than an empty collection.
            If (dTable Is Nothing) Then
                bovinCol = Nothing
            Else
                ' remplissage de la collection
                bovinCol.Fill(True, dTable)
            End If

            BovinCollection.DisconnectDataProcessingEvents(bovinCol, dataWorker, handler)

            Return bovinCol
        End Function

#End Region
    End Class
End Namespace
