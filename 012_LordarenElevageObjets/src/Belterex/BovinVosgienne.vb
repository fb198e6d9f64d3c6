Imports System.Runtime.Serialization ' nécessaire pour la sérialisation (implémentation de l'interface <ISerializable>)
Imports Microsoft.Data.SqlClient
Imports Lordaren.Belterex.Data

Namespace Belterex
    ''' <summary>
    ''' Represente un bovin, défini par son numéro national, 
    ''' auquel est affectée une descendance complète.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BovinVosgienne
        Inherits BaseBovin
        Implements GallaTor.Objets.Core.ICopyable(Of BovinVosgienne)

#Region "Liste des champs de la collection Vosgienne de la base interne BELTEREX"

        ' Numéro national : COPAIP & NUNATI ==> voir classe de base
        ' Sexe : SEXBOV ==> voir classe de base
        ' Numéro du cheptel naissance : NUCHNA ==> voir classe de base
        ' Type racial : TYRASU ==> voir classe de base
        ' Date du premier vêlage : DtPremVelage ==> voir classe de base

#End Region

#Region "Champs Etendus"

        ' Champs étendus : Mouvements
        Private _Mouvements As MvtVosgienneCollection
        ' Champs étendus: Lactations
        Private _Loaded_Lactations As Boolean
        Private _Lactations As LactationVosgienneCollection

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
            ' Write order must match InternalDeserializeOwnedData exactly: base data, movements,
            ' then the lactation flag followed by its collection. There are no genetic reference
            ' fields for this breed.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' Serialisation du type de base
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Sérialisation des champs étendus
            ' - Mouvements
            writer.WriteObject(_Mouvements)
            ' - Lactations
            writer.Write(_Loaded_Lactations)
            ' The flag is written before its collection so that a deserialized instance does not
            ' query the lactations again.
            writer.WriteObject(_Lactations)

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

            ' Reads mirror the write order. _Mouvements has no flag: a Nothing read back means the
            ' getter loads it on first access.
            With reader
                ' Déserialisation des champs étendus
                ' -- Mouvements
                _Mouvements = DirectCast(.ReadObject(), MvtVosgienneCollection)
                ' - Lactations
                _Loaded_Lactations = .ReadBoolean()
                _Lactations = DirectCast(.ReadObject(), LactationVosgienneCollection)
            End With

        End Sub

#End Region

#End Region

#End Region

        Public Shadows Function Copy() As BovinVosgienne Implements GallaTor.Objets.Core.ICopyable(Of BovinVosgienne).Copy
            Return DirectCast(MyBase.CopyCore(), BovinVosgienne)
        End Function

#Region "Propriétés communes aux Interfaces IEntite, IAnimal et IBovin"

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bovin (Race vosgienne)"
            End Get
        End Property

        ''' <summary>
        ''' Maps one row from belterex.sp_get_RVG_BOVIDE. Unlike the general table, the sex is
        ''' upper-cased here with the invariant culture, and the first calving date is read from
        ''' DtPremVelage. COPAIP, NUNATI, SEXBOV and DANAIS must always be present, since they have
        ''' no null test.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' Numéros National
            SetNumAnimal(
              dRow.Item("COPAIP").ToString(),
              dRow.Item("NUNATI").ToString()
            )

            ' Sexe
            SetSexe(dRow.Item("SEXBOV").ToString().ToUpperInvariant)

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
                ' As in the general class, the mother's country and number are kept only when both
                ' are present; otherwise both are set empty.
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
            If Not dRow.IsNull("DtPremVelage") Then
                ' Date.MinValue marks "no first calving".
                SetDatePremierVelage(CType(dRow.Item("DtPremVelage"), Date))
            Else
                SetDatePremierVelage(Date.MinValue)
            End If

            ' pas de champ supplémentaire pour la race Vosgienne

            ' Champs étendus
            _Loaded_Lactations = False

        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-reads this animal's row through the breed-specific procedure, not
                ' belterex.sp_get_BOVIDE.
                Return ReadData(Me.Numero)
            End Get
        End Property

        Protected Overrides Function LoadGenealogie(bov As IdentifiantBovin) As BaseGenealogie
            ' Uses the breed's own genealogy type, which the Genealogie property below depends on.
            Return GenealogieVosgienne.Load(Me.Numero)
        End Function

        Public Overrides ReadOnly Property DateDernierVelage() As Date
            Get
                ' Not cached: each access runs LoadDateDernierVelage again.
                Return LoadDateDernierVelage(Me.Numero)
            End Get
        End Property

        Public Overrides ReadOnly Property DateDerniereIA() As Date
            Get
                ' Always Date.MinValue for this breed, so callers cannot tell "no insemination"
                ' from "not available".
                Return Date.MinValue
                ' La date de la dernière IA n'est pas directement disponible pour les vosgiennes
                ' alors la fonction ne renvoie rien
                ' (Date.MinValue)
            End Get
        End Property

        ''' <summary>
        ''' Flux des événements retraçant la vie du bovin
        ''' </summary>
        Public ReadOnly Property Mouvements() As MvtVosgienneCollection
            Get
                ' Nothing means "not loaded". A Nothing result from LoadFromBovin is queried again
                ' on every access.
                If (_Mouvements Is Nothing) Then _Mouvements = MvtVosgienneCollection.LoadFromBovin(Me)
                Return _Mouvements
            End Get
        End Property

        Public Shadows ReadOnly Property Genealogie() As GenealogieVosgienne
            Get
                ' The cast holds only while LoadGenealogie returns a GenealogieVosgienne; any
                ' other type makes it throw.
                Return DirectCast(MyBase.Genealogie, GenealogieVosgienne)
            End Get
        End Property

        Public ReadOnly Property Lactations() As LactationVosgienneCollection
            Get
                ' Loads once. An empty collection replaces Nothing, so the property never returns
                ' Nothing.
                If Not _Loaded_Lactations Then
                    _Lactations = LactationVosgienneCollection.Load(Me)
                    If (_Lactations Is Nothing) Then _Lactations = LactationVosgienneCollection.NewInstance
                    _Loaded_Lactations = True
                End If
                Return _Lactations
            End Get
        End Property

        Public ReadOnly Property MouvementCourant() As MvtVosgienne
            Get
                If (Mouvements Is Nothing) Then Return Nothing
                ' The newest DateEntree is taken as current, with ties kept in collection order.
                ' An empty collection gives Nothing.
                Return Mouvements.OrderByDescending(Function(m) m.DateEntree).ElementAtOrDefault(0)
            End Get
        End Property

#End Region

#Region "Private Shared Functions"

        ''' <summary>
        ''' Recherche les données dans la table Belterex.
        ''' </summary>
        ''' <param name="bovin">Identifiant du bovin</param>
        ''' <returns>Une ligne de données</returns>
        Private Shared Function ReadData(ByVal bovin As IdentifiantBovin) As DataRow
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")

            ' This breed's procedure takes @CpBovin and @NumBovin; the names must match the stored
            ' procedure.
            Return (
              BelterexDataWorker.NewInstance().
                GetDataRow(
                  CommandType.StoredProcedure,
                  "belterex.sp_get_RVG_BOVIDE",
                  New SqlParameter("@CpBovin", bovin.CodePays),
                  New SqlParameter("@NumBovin", bovin.NumeroNational)
                )
            )
        End Function

#End Region

#Region "Charger un Bovin Vosgienne"

        ''' <summary>
        ''' Charge un bovin Vosgienne (<c>BovinVosgienne</c>) à partir de la base BELTEREX à partir 
        ''' d'un identifiant <paramref name="bovin"/> de l'animal.
        ''' </summary>
        ''' <param name="bovin">Identifiant de l'animal</param>
        ''' <returns>Bovin Vosgienne, ou <c>Nothing</c> si aucune information.</returns>
        ''' <remarks>
        ''' Une exception est levée si le paramètre <paramref name="bovin"/> contient 
        ''' la valeur <c>Nothing</c>.
        ''' </remarks>
        Public Shared Function Load(ByVal bovin As IdentifiantBovin) As BovinVosgienne
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")
            ' récupérer les propriétés (données Bovin)

            Dim dRow As DataRow = ReadData(bovin)

            ' Nothing when the procedure finds no row; callers must test for it.
            If dRow IsNot Nothing Then
                Return New BovinVosgienne(dRow, 1)
            Else ' si aucune donnée
                Return Nothing
            End If
        End Function

#End Region

        ''' <summary>
        ''' Public and shared, so it can be called without loading the animal. It matches COPAIP and
        ''' NUNATI against the animal's own number, whatever the parameter names say.
        ''' </summary>
        Public Shared Function LoadDateDernierVelage(ByVal bovin As IdentifiantBovin) As Date
            If (bovin Is Nothing) Then Throw New ArgumentNullException("bovin")

            Const COMMAND_TEXT As String =
                "SELECT Max(DAFIGE) AS DtDernierVelage " _
              + "FROM belterex.RVG_BOFIGE " _
              + "WHERE ((COPAIP=@CpMere) AND (NUNATI=@NumMere));"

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

    End Class

    ''' <summary>
    ''' Collection de bovins (<c>BovinVosgienneCollection</c>)
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BovinVosgienneCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of BovinVosgienne)

#Region "Constructeurs"

        ''' <summary>
        ''' Private, so instances come only from NewInstance.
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

#End Region

#Region "Creation d'une instance vide"

        Public Shared Shadows Function NewInstance() As BovinVosgienneCollection
            Return New BovinVosgienneCollection()
        End Function

#End Region

#Region "Création et remplissage de l'instance"

        ''' <summary>
        ''' Builds an empty instance first, then fills it from queryResult.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of BovinVosgienne)) As BovinVosgienneCollection
            Dim rVal As BovinVosgienneCollection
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

    End Class

End Namespace
