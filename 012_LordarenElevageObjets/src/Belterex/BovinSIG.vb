Imports System.Runtime.Serialization ' nécessaire pour la sérialisation (implémentation de l'interface <ISerializable>)
Imports Microsoft.Data.SqlClient
Imports Lordaren.Belterex.Data

Namespace Belterex

    ''' <summary>
    ''' Represente un bovin, défini par son numéro national, 
    ''' auquel est affectée une descendance complète.
    ''' </summary>
    <Serializable()> _
    <Obsolete("Utiliser la classe <Bovin> plutôt que <BovinSIG>")> _
    Public NotInheritable Class BovinSIG
        Inherits BaseBovin
        Implements GallaTor.Objets.Core.ICopyable(Of BovinSIG)

#Region "Liste des champs de la collection Bovin de la base interne BELTEREX"

        ' Numéro national : COPAIP & NUNATI ==> voir classe de base
        ' Sexe : SEXBOV ==> voir classe de base
        ' Nom du bovin : NOBOVI ==> voir classe de base
        ' Date de naissance : DANAIS ==> voir classe de base
        ' Indicatif du pays du cheptel naissance : COPCNA ==> voir classe de base
        ' Numéro du cheptel naissance : NUCHNA ==> voir classe de base
        ' Numéro de travail : NUTRAV ==> voir classe de base
        ' Type racial : TYRASU ==> voir classe de base
        ' Race du père : TYRAPE ==> voir classe de base
        ' Dernière référence génétique : DernRefGen
        ' Date de la dernière référence génétique : DernDateRefGen
        ' Date du premier vêlage : DatePremVelage ==> voir classe de base

#End Region

#Region "Champs d'état"

        ' Champs d'état (renseignés à la lecture des données) - "DernRefGen"/"DernDateRefGen"
        Private _DerniereRefGen As String
        Private _DerniereDateRefGen As Date

#End Region

#Region "Champs Etendus"

        ' Champs étendus : Mouvements
        Private _Mouvements As MvtCollection
        ' Champs étendus: Lactations et Observations Laitière (Perf_Laitieres)
        Private _Loaded_Lactations As Boolean
        Private _Lactations As LactationCollection
        Private _Loaded_ObservationsLaitieres As Boolean
        Private _ObservationsLaitieres As ObservationLaitiereCollection

#End Region

#Region "Constructeurs"

        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#Region "Constructeur pour la sérialisation/déserialisation"

#Region "Constructeur nécessaire à la désérialisation (démarche officielle)"

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            '
            ' cf. page http://msdn.microsoft.com/en-us/library/ms229752.aspx
            '
        End Sub

#End Region

#Region "Surclassement de la méthode GetObjectData()"

        ''' <summary>
        ''' Implémente l'interface ISerializable par le biais 
        ''' d'un surclassement de la méthode GetObjectData().
        ''' </summary>
        ''' <param name="info">Objet <c>SerializationInfo</c> recevant les données sérialisées</param>
        ''' <param name="context">
        ''' Une instance de la classe <c>StreamingContext</c> 
        ''' précisant la source et la destination des données 
        ''' sérialisées.
        ''' </param>
        ''' <remarks>
        ''' En règle générale, le surclassement doit être protégé par 
        ''' l'attribut SecurityCritical qui imposent l'exécution du code 
        ''' dans le contexte restreint de sécurité ("Full Trust").
        ''' </remarks>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            '
            ' --->>> AJOUT : rien 
            '
        End Sub

#End Region

#Region "Implémentation de la sérialisation/déserialisation des membres propres : <Fast_Serializer>"

        ''' <summary>
        ''' Sérialisation des membres propres de la classe.
        ''' </summary>
        ''' <param name="writer">Objet <c>SerializationWriter</c> de la bibliothèque de sérialisation rapide</param>
        ''' <remarks>
        ''' Les membres hérités de la classe de base sont sérialisés/déserialisés par un appel
        ''' aux procédures surclassées de la classe de base.
        ''' </remarks>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            ' Fields are written in a fixed order that InternalDeserializeOwnedData reads back in
            ' exactly the same order. That order is base data, the reference string, the reference
            ' date, the movements, then each loaded flag followed by its collection. Adding or
            ' moving a field on one side only makes every later read take the wrong value.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' Serialisation du type de base
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Sérialisation des champs  : <_DerniereRefGen> et <_DerniereDateRefGen>
            writer.WriteOptimized(_DerniereRefGen)
            writer.WriteOptimized(_DerniereDateRefGen)

            ' Sérialisation des champs étendus
            ' - Mouvements
            writer.WriteObject(_Mouvements)
            ' - Lactations
            writer.Write(_Loaded_Lactations)
            ' The flag travels with its collection, so a deserialized instance still knows whether
            ' Lactations was already queried. Without the flag it would default to False and the
            ' getter would query the database again.
            writer.WriteObject(_Lactations)
            ' - Observations Laitières
            writer.Write(_Loaded_ObservationsLaitieres)
            ' Same pairing as for lactations: the flag comes first, then the collection, and the
            ' reader expects them in that order.
            writer.WriteObject(_ObservationsLaitieres)

        End Sub

        ''' <summary>
        ''' Désérialisation des membres propres de la classe.
        ''' </summary>
        ''' <param name="reader">Objet <c>SerializationReader</c> de la bibliothèque de sérialisation rapide</param>
        ''' <remarks>
        ''' Les membres hérités de la classe de base sont sérialisés/déserialisés par un appel
        ''' aux procédures surclassées de la classe de base.
        ''' </remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            ' Déserialisation du type de base
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Reads mirror the write order in InternalSerializeOwnedData one for one. _Mouvements
            ' has no loaded flag: a Nothing read back here means the Mouvements getter queries the
            ' database on first access.
            With reader
                ' Déserialisation des champs <_DerniereRefGen> et <_DerniereDateRefGen> 
                _DerniereRefGen = .ReadOptimizedString()
                _DerniereDateRefGen = .ReadOptimizedDateTime()

                ' Déserialisation des champs étendus
                ' -- Mouvements
                _Mouvements = CType(.ReadObject(), MvtCollection)
                ' - Lactations
                _Loaded_Lactations = .ReadBoolean()
                _Lactations = CType(.ReadObject(), LactationCollection)
                ' - Observations Laitières
                _Loaded_ObservationsLaitieres = .ReadBoolean()
                _ObservationsLaitieres = CType(.ReadObject(), ObservationLaitiereCollection)
            End With

        End Sub

#End Region

#End Region

#End Region

#Region "implémentation de l'interface ICopyable(Of BovinSIG)"

        ''' <summary>
        ''' Effectue une copie "profonde" de l'instance <c>BovinSIG</c> active.
        ''' </summary>
        ''' <returns>Une copie "profonde" de l'instance active</returns>
        ''' <remarks>
        ''' Pour assurer la qualité de l'implémentation de la méthode de copie, il convient de 
        ''' procéder à un test unitaire comme suit:
        ''' Erreur courante = copie "profonde" non implémentée
        ''' <code>
        ''' <![CDATA[
        ''' ' Initialisation de l'instance
        ''' Dim obj As BovinSIG = BovinSIG.Load(...)
        ''' 
        ''' ' Création de la copie "profonde"
        ''' Dim copy As BovinSIG = obj.Copy()
        ''' 
        ''' ' Modif. d'un champ de la copie...
        ''' copy.NumTravail = "X"
        ''' 
        ''' ' Vérif. si l'instance originale a été modifiée par effet de bord (copie "superficielle")
        ''' Assert.AreNotEqual(obj.NumTravail, copy.NumTravail)
        ''' ]]>
        ''' </code>
        ''' </remarks>
        Public Shadows Function Copy() As BovinSIG Implements GallaTor.Objets.Core.ICopyable(Of BovinSIG).Copy
            ' The cast requires CopyCore to return an instance of this same type; any other type
            ' makes it throw InvalidCastException.
            Return CType(MyBase.CopyCore(), BovinSIG)
        End Function

#End Region

#Region "Propriétés communes aux Interfaces IEntite, IAnimal et IBovin"

        ''' <summary>
        ''' Indique le "type" de l'entité
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bovin"
            End Get
        End Property

        ''' <summary>
        ''' Maps one data row onto the entity. Optional text columns fall back to String.Empty and
        ''' optional dates to Date.MinValue, so no property ever holds DBNull.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            ' COPAIP, NUNATI, SEXBOV and DANAIS are read without a null test, so the row must
            ' always carry them. A DBNull in DANAIS makes the Date cast throw.
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' Numéros National
            SetNumAnimal(
              dRow.Item("COPAIP").ToString(),
              dRow.Item("NUNATI").ToString()
            )

            ' Sexe
            SetSexe(dRow.Item("SEXBOV").ToString())

            ' Nom Éventuel
            If Not dRow.IsNull("NOBOVI") Then
                SetNom(dRow.Item("NOBOVI").ToString())
            Else
                SetNom(String.Empty)
            End If

            ' Date de Naissance
            SetDateNaissance(CType(dRow.Item("DANAIS"), Date))

            ' Cheptel de Naissance
            If (Not dRow.IsNull("COPCNA")) And (Not dRow.IsNull("NUCHNA")) Then
                ' The country code and the number form one identifier. If either column is null,
                ' both are set empty rather than keeping half an identifier. The same rule applies
                ' to the mother and the father below.
                SetChepNaiss(dRow.Item("COPCNA").ToString(), dRow.Item("NUCHNA").ToString())
            Else
                SetChepNaiss(String.Empty, String.Empty)
            End If

            ' Numéro de travail
            If Not dRow.IsNull("NUTRAV") Then
                SetNumTravail(dRow.Item("NUTRAV").ToString())
            Else
                SetNumTravail(String.Empty)
            End If

            ' Type Racial
            If Not dRow.IsNull("TYRASU") Then
                SetTypeRacialSujet(dRow.Item("TYRASU").ToString())
            Else
                SetTypeRacialSujet(String.Empty)
            End If

            ' Numéro Géno de la mère
            If (Not dRow.IsNull("COPAMI")) And (Not dRow.IsNull("NUMEIP")) Then
                SetNumMere(dRow.Item("COPAMI").ToString(), dRow.Item("NUMEIP").ToString())
            Else
                SetNumMere(String.Empty, String.Empty)
            End If

            ' Type Racial de la mère
            If Not dRow.IsNull("TYRAME") Then
                SetTypeRacialMere(dRow.Item("TYRAME").ToString())
            Else
                SetTypeRacialMere(String.Empty)
            End If

            ' Numéro Géno du Père
            If (Not dRow.IsNull("COPAPI")) And (Not dRow.IsNull("NUPEIP")) Then
                SetNumPere(dRow.Item("COPAPI").ToString(), dRow.Item("NUPEIP").ToString())
            Else
                SetNumPere(String.Empty, String.Empty)
            End If

            ' Type Racial du Père
            If Not dRow.IsNull("TYRAPE") Then
                SetTypeRacialPere(dRow.Item("TYRAPE").ToString())
            Else
                SetTypeRacialPere(String.Empty)
            End If

            ' Date du premier vêlage
            If Not dRow.IsNull("DatePremVelage") Then
                SetDatePremierVelage(CType(dRow.Item("DatePremVelage"), Date))
            Else
                ' Date.MinValue is the "no first calving" value; callers compare against it rather
                ' than testing for Nothing.
                SetDatePremierVelage(Date.MinValue)
            End If

            ' Information d'Etat : Dernière Ref. Gén. et sa date
            _DerniereRefGen = If(
                Not dRow.IsNull("DernRefGen"),
                dRow.Item("DernRefGen").ToString(),
                String.Empty
            )
            ' Date.MinValue marks "no genetic reference date", just as String.Empty marks a
            ' missing reference.
            _DerniereDateRefGen = If(
                Not dRow.IsNull("DernDateRefGen"),
                CType(dRow.Item("DernDateRefGen"), Date),
                Date.MinValue
            )

            ' Champs étendus
            _Loaded_Lactations = False
            ' Both loaded flags are cleared whenever a row is applied, so Lactations and
            ' ObservationsLaitieres query the database again on their next access.
            _Loaded_ObservationsLaitieres = False

        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-reads this animal's own row by its national number through the same procedure
                ' that Load uses.
                Return ReadData(Me.Numero)
            End Get
        End Property

        Protected Overrides Function LoadGenealogie(bov As IdentifiantBovin) As BaseGenealogie
            ' The genealogy is loaded by this animal's own number.
            Return Lordaren.Elevage.Objets.Belterex.Genealogie.Load(Me.Numero)
        End Function

#Region "Date de la Derniere Ref Genetique"

        ''' <summary>
        ''' Dernière référence génétique du bovin
        ''' </summary>
        Public ReadOnly Property DerniereReferenceGenetique() As String
            Get
                Return _DerniereRefGen
            End Get
        End Property

        Public ReadOnly Property DateDerniereReferenceGenetique() As Date
            Get
                Return _DerniereDateRefGen
            End Get
        End Property

#End Region

        Public Overrides ReadOnly Property DateDerniereIA() As DateTime
            Get
                ' Not cached: each access runs a new query.
                Return GetDateDerniereIA(Me.Numero)
            End Get
        End Property

        Public Overrides ReadOnly Property DateDernierVelage() As Date
            Get
                ' Not cached. The value is the latest birth date among animals whose mother
                ' columns match this animal's number: with three recorded calves it returns the
                ' newest of their three birth dates, and with none it returns Date.MinValue.
                Return GetDateDernierVelage(Me.Numero)
            End Get
        End Property

        ''' <summary>
        ''' Flux des événements retraçant la vie du bovin
        ''' </summary>
        Public ReadOnly Property Mouvements() As MvtCollection
            Get
                ' Nothing means "not loaded". If LoadFromBovin returns Nothing, the query runs
                ' again on every access.
                If (_Mouvements Is Nothing) Then _Mouvements = MvtCollection.LoadFromBovin(Me)
                Return _Mouvements
            End Get
        End Property

#End Region

        ' Déclaration d'un membre "Shadows" : "Genealogie" de type <Genealogie> 
        ' (à la place de <BaseGenealogie>) ==> Cast
        Public Shadows ReadOnly Property Genealogie() As Genealogie
            Get
                ' The cast holds only while LoadGenealogie builds the genealogy through
                ' Genealogie.Load; any other type there makes this property throw.
                Return DirectCast(MyBase.Genealogie, Genealogie)
            End Get
        End Property

        Public ReadOnly Property Lactations() As LactationCollection
            Get
                ' The separate flag is needed because the loaded value may be empty. Replacing
                ' Nothing with an empty collection means this property never returns Nothing, and
                ' the flag prevents repeating the query.
                If Not _Loaded_Lactations Then
                    _Lactations = LactationCollection.Load(Me)
                    If (_Lactations Is Nothing) Then _Lactations = LactationCollection.NewInstance
                    _Loaded_Lactations = True
                End If
                Return _Lactations
            End Get
        End Property

        Public ReadOnly Property ObservationsLaitieres() As ObservationLaitiereCollection
            Get
                If Not _Loaded_ObservationsLaitieres Then
                    ' Same lazy pattern as Lactations: one query, and an empty collection instead
                    ' of Nothing.
                    _ObservationsLaitieres = ObservationLaitiereCollection.Load(Me)
                    If (_ObservationsLaitieres Is Nothing) Then _ObservationsLaitieres = ObservationLaitiereCollection.NewInstance
                    _Loaded_ObservationsLaitieres = True
                End If
                Return _ObservationsLaitieres
            End Get
        End Property

        Public ReadOnly Property MouvementCourant() As Mvt
            Get
                If (Mouvements Is Nothing) Then Return Nothing
                ' The newest DateEntree wins, and OrderByDescending is stable, so ties keep
                ' collection order. An empty collection gives Nothing.
                Return Mouvements.OrderByDescending(Function(m) m.DateEntree).ElementAtOrDefault(0)
            End Get
        End Property

#Region "Chargements"

#Region "Private Shared Functions"

        ''' <summary>
        ''' Recherche les données dans la table Belterex.
        ''' </summary>
        ''' <param name="bovin">Identifiant du bovin</param>
        ''' <returns>Une ligne de données</returns>
        Private Shared Function ReadData(ByVal bovin As IdentifiantBovin) As DataRow
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")

            ' Single-row lookup keyed on country code and national number.
            Return (
              BelterexDataWorker.NewInstance().
                GetDataRow(
                  CommandType.StoredProcedure,
                  "belterex.sp_get_BOVIDE",
                  New SqlParameter("@COPAIP", bovin.CodePays),
                  New SqlParameter("@NUNATI", bovin.NumeroNational)
                )
            )
        End Function

#End Region

        ''' <summary>
        ''' Charge un bovin (<c>BovinSIG</c>) à partir de la base BELTEREX à partir 
        ''' d'un identifiant <paramref name="bovin"/> de l'animal.
        ''' </summary>
        ''' <param name="bovin">Identifiant de l'animal</param>
        ''' <returns>Bovin, ou <c>Nothing</c> si aucune information.</returns>
        ''' <remarks>
        ''' Une exception est levée si le paramètre <paramref name="bovin"/> contient 
        ''' la valeur <c>Nothing</c>.
        ''' </remarks>
        Public Shared Function Load(ByVal bovin As IdentifiantBovin) As BovinSIG
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")
            ' récupérer les propriétés (données Bovin)

            Dim dRow As DataRow = ReadData(bovin)

            ' Nothing when the procedure returns no row; callers of Load must test for it.
            If dRow IsNot Nothing Then
                Return New BovinSIG(dRow, 1)
            Else ' si aucune donnée
                Return Nothing
            End If

        End Function

        Private Shared Function GetDateDerniereIA(ByVal bovin As IdentifiantBovin) As DateTime
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")

            ' Only events typed 'IA' count. Max over no matching rows yields NULL, which comes
            ' back as DBNull.
            Const COMMAND_TEXT As String =
                "SELECT Max(TDEven) AS DtDerniereIA " _
              + "FROM belterex.EVTREPRO " _
              + "WHERE ((PaysBovin=@PaysBovin) AND (Bovin=@Bovin) AND (TypeEven='IA'));"

            Dim rVal As Object = (
              BelterexDataWorker.NewInstance().
                ExecuteScalar(
                  CommandType.Text,
                  COMMAND_TEXT,
                  New SqlParameter("@PaysBovin", bovin.CodePays),
                  New SqlParameter("@Bovin", bovin.NumeroNational)
                )
            )

            ' Date.MinValue stands for "no insemination recorded".
            If (rVal Is Nothing) OrElse (rVal Is DBNull.Value) Then Return Date.MinValue

            Return CType(rVal, Date)
        End Function

        Private Shared Function GetDateDernierVelage(ByVal bovin As IdentifiantBovin) As DateTime
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")

            Const COMMAND_TEXT As String =
                "SELECT Max(DtNaissance) AS DtDernierVelage " _
              + "FROM belterex.BOVIDE " _
              + "WHERE ((COPAMI=@CpMere) AND (NUMEIP=@NumMere));"

            Dim rVal As Object = (
              BelterexDataWorker.NewInstance().
                ExecuteScalar(
                  CommandType.Text,
                  COMMAND_TEXT,
                  New SqlParameter("@CpMere", bovin.CodePays),
                  New SqlParameter("@NumMere", bovin.NumeroNational)
                )
            )
            ' Retourne "MinDate" si aucune information
            If (rVal Is Nothing) OrElse (rVal Is DBNull.Value) Then Return Date.MinValue

            Return CType(rVal, Date)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Collection de bovins (<c>BovinSIGCollection</c>)
    ''' </summary>
    <Serializable()>
    <Obsolete("Utiliser la classe <BovinCollection> plutôt que <BovinSIGCollection>")>
    Public NotInheritable Class BovinSIGCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of BovinSIG)


        ''' <summary>
        ''' Private, so instances come only from NewInstance or Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#Region "Constructeur pour la sérialisation/déserialisation"
#Region "Constructeur nécessaire à la désérialisation (démarche officielle)"

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            '
            ' cf. page http://msdn.microsoft.com/en-us/library/ms229752.aspx
            '
        End Sub

#End Region

#Region "Surclassement de la méthode GetObjectData()"

        ''' <summary>
        ''' Implémente l'interface ISerializable par le biais 
        ''' d'un surclassement de la méthode GetObjectData().
        ''' </summary>
        ''' <param name="info">Objet <c>SerializationInfo</c> recevant les données sérialisées</param>
        ''' <param name="context">
        ''' Une instance de la classe <c>StreamingContext</c> 
        ''' précisant la source et la destination des données 
        ''' sérialisées.
        ''' </param>
        ''' <remarks>
        ''' En règle générale, le surclassement doit être protégé par 
        ''' l'attribut SecurityCritical qui imposent l'exécution du code 
        ''' dans le contexte restreint de sécurité ("Full Trust").
        ''' </remarks>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            '
            ' --->>> AJOUT : rien 
            '
        End Sub

#End Region

#End Region

#Region "Création d'une instance vide"

        Public Shared Shadows Function NewInstance() As BovinSIGCollection
            Return New BovinSIGCollection()
        End Function

#End Region

#Region "Création et remplissage de l'instance"

        ''' <summary>
        ''' Shadows hides the base factory so that callers get this concrete collection type.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of BovinSIG)) As BovinSIGCollection
            Dim rVal As BovinSIGCollection
            '
            ' passage par une instance vide
            '
            rVal = NewInstance()
            '
            ' puis remplissage à partir de <queryResult>
            '
            rVal.InitializeCollection(queryResult)
            Return rVal
        End Function

#End Region

#Region "Chargement des données--> remplissage de la collection"

        ''' <summary>
        ''' Remplit, à partir de la base des données propre à BELTEREX, les bovins (<c>BovinSIG</c>)
        ''' répondant à plusieurs critères.
        ''' </summary>
        ''' <param name="numCheptelPassage">Numéro du cheptel de passage.</param>
        ''' <param name="dtInventaire">Date de l'inventaire (DateTime?)</param>
        ''' <param name="ageMinMois">
        ''' Age minimum en mois révolus 
        ''' (Ex: tous les animaux dont l'age est >= <paramref name="ageMinMois"/> seront inclus 
        ''' dans le résultat.)
        ''' </param>
        ''' <param name="sexe">
        ''' Sexe du bovin (note: la valeur <c>Sexe.Indefini</c> 
        ''' a pour effet de retirer ce critère de la sélection).
        ''' </param>
        ''' <param name="withRefGen">Indique si l'on souhaite ne conserver que les reproducteurs (ayant déjà une réf. génét. ou non).</param>
        ''' <returns>Une collection <c>BovinSIGCollection</c></returns>
        ''' <remarks>Renvoie <c>Nothing</c> si aucune table de données n'est obtenue.</remarks>
        Public Overloads Shared Function Load(ByVal numCheptelPassage As String,
                                              ByVal dtInventaire As Date?,
                                              ByVal ageMinMois As Integer?,
                                              ByVal sexe As Lordaren.Elevage.Objets.Belterex.Sexe,
                                              ByVal withRefGen As GallaTor.Objets.Core.TriState) As BovinSIGCollection
            ' Same search without an event handler.
            Return LoadBovin(
                numCheptelPassage,
                dtInventaire, ageMinMois, sexe, withRefGen,
                Nothing
            )
        End Function

        ''' <summary>
        ''' Remplit, à partir de la base des données propre à BELTEREX, les bovins (<c>BovinSIG</c>)
        ''' répondant à plusieurs critères.
        ''' </summary>
        ''' <param name="numCheptelPassage">Numéro du cheptel de passage.</param>
        ''' <param name="dtInventaire">Date de l'inventaire (DateTime?)</param>
        ''' <param name="ageMinMois">
        ''' Age minimum en mois révolus 
        ''' (Ex: tous les animaux dont l'age est >= <paramref name="ageMinMois"/> seront inclus 
        ''' dans le résultat.)
        ''' </param>
        ''' <param name="sexe">
        ''' Sexe du bovin (note: la valeur <c>Sexe.Indefini</c> 
        ''' a pour effet de retirer ce critère de la sélection).
        ''' </param>
        ''' <param name="withRefGen">Indique si l'on souhaite ne conserver que les reproducteurs (ayant déjà une réf. génét. ou non).</param>
        ''' <param name="handler">Délégué pour la prise en charge des événements</param>
        ''' <returns>Une collection <c>BovinSIGCollection</c></returns>
        ''' <remarks>Renvoie <c>Nothing</c> si aucune table de données n'est obtenue.</remarks>
        Public Overloads Shared Function Load(ByVal numCheptelPassage As String,
                                              ByVal dtInventaire As Date?,
                                              ByVal ageMinMois As Integer?,
                                              ByVal sexe As Lordaren.Elevage.Objets.Belterex.Sexe,
                                              ByVal withRefGen As GallaTor.Objets.Core.TriState,
                                              ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BovinSIGCollection
            Return LoadBovin(
                numCheptelPassage,
                dtInventaire, ageMinMois, sexe, withRefGen,
                handler
            )
        End Function

        ' =============================================================================
        Private Shared Function LoadBovin(ByVal numCheptelPassage As String,
                                          ByVal dtInventaire As Date?,
                                          ByVal ageMinMois As Integer?,
                                          ByVal sexe As Lordaren.Elevage.Objets.Belterex.Sexe,
                                          ByVal withRefGen As GallaTor.Objets.Core.TriState,
                                          ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BovinSIGCollection

#Region "Initialisation des paramètres"
            ' 
            ' Le numéro du cheptel de passage : si initialisé
            '
            Dim useNumCheptelPassage As Boolean = (Not String.IsNullOrEmpty(numCheptelPassage))
            '
            ' La date : si initialisée
            '
            Dim useDtInventaire As Boolean = dtInventaire.HasValue
            '
            ' L'age minimum (en nombre de mois): si initialisé
            '
            Dim useAgeMinMois As Boolean = ageMinMois.HasValue
            ' useAgeMinMois is captured before this default is applied, so the procedure still
            ' sees the filter as off. The default only keeps ageMinMois.Value from throwing below.
            ' For example, Nothing gives @TestAgeMinMois False and @AgeMinMois 0, while 24 gives
            ' True and 24.
            If (Not ageMinMois.HasValue) Then ageMinMois = 0
            '
            ' Le sexe du bovin : inutile si <Indefini>
            '
            Dim useSexe As Boolean = (sexe <> Lordaren.Elevage.Objets.Belterex.Sexe.Indefini)
            '
            ' Le flag restriction sur les reproducteurs : si initialisé
            '
            Dim useWithRefGen As Boolean = (withRefGen <> GallaTor.Objets.Core.TriState.UseDefault)
            ' Any withRefGen value other than UseDefault (-2) turns the filter on. True (-1) asks for
            ' animals with a reference and False (0) for animals without one. hasRefGen stays False
            ' for any other value.
            Dim hasRefGen As Boolean
            If (withRefGen = GallaTor.Objets.Core.TriState.True) Then hasRefGen = True
            If (withRefGen = GallaTor.Objets.Core.TriState.False) Then hasRefGen = False

#End Region

            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim rVal As BovinSIGCollection
            Dim dTable As DataTable

            ' Avec instanciation des paramètres
            ' //!!\\ Les noms des paramètres DOIVENT être cohérents avec ceux du stored procedure
            rVal = NewInstance()
            ' Events are hooked to the worker before the query so that the handler receives
            ' progress raised during GetDataTable. With a Nothing handler, LoadBovin is called the
            ' same way.
            GallaTor.Objets.Core.BaseDataEntityCollection(Of BovinSIG).ConnectDataProcessingEvents(rVal, worker, handler)
            ' Every value parameter is paired with a @Test flag. The value is always sent, even
            ' when its flag is False, so no value here may be Nothing or a null Nullable.
            ' Parameter names must match the stored procedure exactly.
            dTable = worker.GetDataTable(
                handler,
                CommandType.StoredProcedure,
                "belterex.sp_getcol_BOVIDE_MulticritereEcb",
                New SqlParameter("@TestCheptel", useNumCheptelPassage),
                New SqlParameter("@Cheptel", If(CObj(numCheptelPassage), DBNull.Value)),
                New SqlParameter("@TestDtRecherche", useDtInventaire),
                New SqlParameter("@DtRecherche", If(useDtInventaire, CObj(dtInventaire.Value), DBNull.Value)),
                New SqlParameter("@TestAgeMinMois", useAgeMinMois),
                New SqlParameter("@AgeMinMois", ageMinMois.Value),
                New SqlParameter("@TestSexe", useSexe),
                New SqlParameter("@Sexe", CInt(sexe)),
                New SqlParameter("@TestHasRefGen", useWithRefGen),
                New SqlParameter("@HasRefGen", hasRefGen)
            )
            ' Returns Nothing, not an empty collection, when the worker yields no table. Callers
            ' must tell this apart from a table with zero rows.
            If dTable Is Nothing Then
                rVal = Nothing
            Else
                rVal.Fill(True, dTable)
            End If
            GallaTor.Objets.Core.BaseDataEntityCollection(Of BovinSIG).DisconnectDataProcessingEvents(rVal, worker, handler)

            Return rVal
        End Function

#End Region

    End Class

End Namespace
