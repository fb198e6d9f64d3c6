Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Infrastructure

Namespace Elevage.Objets.Statistiques

    ''' <summary>
    ''' Collection de <see cref="CalculUbe" />.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CalculUbeCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of CalculUbe)

#Region " Constructeur "

        ''' <summary>
        ''' The constructor is private, so instances come only from NewInstance or from
        ''' deserialization.
        ''' </summary>
        Private Sub New()
            MyBase.New()  ' Appel du constructeur adéquate.
        End Sub  ' New

        ''' <summary>
        ''' The serialization pattern needs this constructor to rebuild the collection. It can stay
        ''' private because the class is NotInheritable.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)  ' appel du constructeur adéquate.
        End Sub  ' New

        ''' <summary>
        ''' Peuple les données de sérialisation de la collection.
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks>
        ''' Inutile d'implémenter <see cref="ISerializable" />, l'interface 
        ''' est déjà implémentée par <see cref="BaseDataEntityCollection(Of TBaseDataEntity)" />.
        ''' Par contre, il est nécessaire de réimplémenter la méthode
        ''' <see cref="GetObjectData" /> du pattern.
        ''' </remarks>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            ' The base class writes the whole state. This class adds no fields, so nothing else
            ' needs to be stored.
            MyBase.GetObjectData(info, context)
            ' Rien à faire de plus ici.
        End Sub  ' GetObjectData

#End Region  ' Constructeur

#Region " Fabrique "

        ''' <summary>
        ''' Créer une nouvelle instance de <see cref="CalculUbeCollection" />.
        ''' </summary>
        ''' <returns>
        ''' Une <see cref="CalculUbeCollection" />.
        ''' </returns>
        Public Shared Function NewInstance() As CalculUbeCollection
            ' The collection starts empty. The Load methods fill it only after the query returns a
            ' table.
            Return New CalculUbeCollection
        End Function  ' NewInstance

        ''' <summary>
        ''' Créer un nouvelle entité et la remplit avec le résultat d'une requête.
        ''' </summary>
        ''' <param name="queryResult">Le résultat d'une requête sur la table 
        ''' stats.CALCUL_UBE .</param>
        ''' <returns>
        ''' Un <see cref="CalculUbeCollection" />.
        ''' </returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CalculUbe)) As CalculUbeCollection
            ' The collection built by NewInstance is then filled from queryResult by
            ' InitializeCollection. No database call is made on this path.
            Dim res As CalculUbeCollection = NewInstance()
            ' Copie dans la collection.
            res.InitializeCollection(queryResult)
            Return res
        End Function  ' NewInstance

#End Region  ' Fabrique

#Region " Charger "

        ''' <overloads>
        ''' Charge des données sur stats.CALCUL_UBE au sein de la collection.
        ''' </overloads>
        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' un cheptel donné.</summary>
        ''' <param name="chept">Une <see cref="Cheptel" /> majeure.
        ''' </param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont au <paramref name="chept" /> majeure ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Public Shared Function Load(ByVal chept As Cheptel) As CalculUbeCollection
            ' The check comes before NumeroCheptel is read, so a missing herd gives
            ' ArgumentNullException rather than a NullReferenceException.
            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If
            ' Nothing as handler means no caller handler is attached to the processing events.
            Return InternalLoad(chept.NumeroCheptel, Nothing)
        End Function  ' Load

        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' un cheptel donné.</summary>
        ''' <param name="chept">Une <see cref="Cheptel" /> majeure.
        ''' </param>
        ''' <param name="handler">Gestionnaire d'evenements de traitement de
        ''' données.</param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont au <paramref name="chept" /> majeure ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CalculUbeCollection
            ' The check comes before NumeroCheptel is read, so a missing herd gives
            ' ArgumentNullException rather than a NullReferenceException.
            If chept Is Nothing Then
                Throw New ArgumentNullException("chept")
            End If
            Return InternalLoad(chept.NumeroCheptel, handler)
        End Function  ' Load

        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' un cheptel donné.</summary>
        ''' <param name="numeroCheptel">Un <see cref="IdentifiantCheptel" />.
        ''' </param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont au <paramref name="numeroCheptel" /> ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As CalculUbeCollection
            ' InternalLoad reads CodePays and Numero without testing numeroCheptel, so this check
            ' must stay in every public overload that reaches it.
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If
            ' Nothing as handler means no caller handler is attached to the processing events.
            Return InternalLoad(numeroCheptel, Nothing)
        End Function  ' Load

        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' un cheptel donné.</summary>
        ''' <param name="numeroCheptel">Un <see cref="IdentifiantCheptel" />.
        ''' </param>
        ''' <param name="handler">Gestionnaire d'evenements de traitement de
        ''' données.</param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont au <paramref name="numeroCheptel" /> ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CalculUbeCollection
            ' InternalLoad reads CodePays and Numero without testing numeroCheptel, so this check
            ' must stay in every public overload that reaches it.
            If numeroCheptel Is Nothing Then
                Throw New ArgumentNullException("numeroCheptel")
            End If
            Return InternalLoad(numeroCheptel, handler)
        End Function  ' Load

        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' une année donnée.</summary>
        ''' <param name="an">Une <see cref="Annee" />.
        ''' </param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont à l'<paramref name="an" /> donnée ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Public Shared Function Load(ByVal an As Annee, ByVal dept As Departement) As CalculUbeCollection
            ' Nothing as handler means no caller handler is attached. dept keeps the filter rule
            ' of InternalLoad, where 0 selects every department.
            Return InternalLoad(an, dept, Nothing)
        End Function  ' Load

        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' une année donnée.</summary>
        ''' <param name="an">Une <see cref="Annee" />.
        ''' </param>
        ''' <param name="handler">Gestionnaire d'evenements de traitement de
        ''' données.</param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont à l'<paramref name="an" /> donnée ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Public Shared Function Load(ByVal an As Annee, ByVal dept As Departement, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CalculUbeCollection
            ' No check is made here, because InternalLoad rejects a missing year before any
            ' database work.
            Return InternalLoad(an, dept, handler)
        End Function  ' Load

        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' un cheptel donné.</summary>
        ''' <param name="numeroCheptel">Un <see cref="IdentifiantCheptel" />.
        ''' </param>
        ''' <param name="handler">Gestionnaire d'evenements de traitement de
        ''' données.</param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont au <paramref name="numeroCheptel" /> ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CalculUbeCollection
            ' Créer un nouveau DataWorker.
            Dim dataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()

            ' Créer une nouvelle entité.
            Dim coll As CalculUbeCollection = CalculUbeCollection.NewInstance()

            ' Connecter les évènements de data worker à ceux de la collection.
            BaseDataEntityCollection(Of CalculUbe).ConnectDataProcessingEvents(coll, dataWorker, handler)

            ' Récupération des données
            Dim dt As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, _
            "stats.sp_getcol_CALCUL_UBE_Cheptel", _
            New Microsoft.Data.SqlClient.SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
            New Microsoft.Data.SqlClient.SqlParameter("@NumCheptel", numeroCheptel.Numero) _
                )

            ' A table of Nothing is treated as a failure and the result becomes Nothing. A table
            ' with no rows still goes to Fill, so callers must tell Nothing apart from an empty
            ' collection.
            If dt Is Nothing Then
                ' Aucune donnée.
                coll = Nothing
            Else
                ' Copie dans la collection.
                coll.Fill(True, dt)
            End If

            ' Déconnecter les évènements de data worker à ceux de la collection.
            BaseDataEntityCollection(Of CalculUbe).DisconnectDataProcessingEvents(coll, dataWorker, handler)
            ' Callers may get Nothing here rather than an exception when the query fails.
            Return coll
        End Function  ' InternalLoad

        ''' <summary>Charge les données de stats.CALCUL_UBE pour 
        ''' une année donnée.</summary>
        ''' <param name="an">Une <see cref="Annee" />.
        ''' </param>
        ''' <param name="handler">Gestionnaire d'evenements de traitement de
        ''' données.</param>
        ''' <returns>
        ''' En cas de succès, une collection avec Aucun élement si aucune donnée
        ''' ne correspont à l'<paramref name="an" /> donnée ;
        ''' sinon, une <see cref="CalculUbeCollection" /> dont chaque élement 
        ''' correspond à une ligne remontée par la requête.
        ''' <para>En cas d'erreur, <c>Nothing</c>.</para>
        ''' </returns>
        Private Shared Function InternalLoad(ByVal an As Annee, ByVal dept As Departement, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CalculUbeCollection
            ' Both public year overloads rely on this check, since neither tests an before
            ' delegating here.
            If an Is Nothing Then
                Throw New ArgumentNullException("an")
            End If

            ' Créer un nouveau DataWorker.
            Dim dataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()

            ' Créer une nouvelle entité.
            Dim coll As CalculUbeCollection = CalculUbeCollection.NewInstance()

            ' Connecter les évènements de data worker à ceux de la collection.
            BaseDataEntityCollection(Of CalculUbe).ConnectDataProcessingEvents(coll, dataWorker, handler)

            ' A department of 0 means no filter, and "%" is sent as @Departement instead of a
            ' number. Any other value is sent as its integer value turned into text by
            ' ToNumberInvariantString. A caller that omits the department must therefore pass 0.
            Dim departement As String = If(dept = 0, "%", CInt(dept).ToNumberInvariantString())

            ' Récupération des données
            Dim dt As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, _
                "stats.sp_getcol_CALCUL_UBE_Annee", _
                New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", an.Notation2Chiffres), _
                New Microsoft.Data.SqlClient.SqlParameter("@Departement", departement))

            ' A table of Nothing is treated as a failure and the result becomes Nothing. A table
            ' with no rows still goes to Fill, so callers must tell Nothing apart from an empty
            ' collection.
            If dt Is Nothing Then
                ' Aucune donnée.
                coll = Nothing
            Else
                ' Copie dans la collection.
                coll.Fill(True, dt)
            End If

            ' Déconnecter les évènements de data worker à ceux de la collection.
            BaseDataEntityCollection(Of CalculUbe).DisconnectDataProcessingEvents(coll, dataWorker, handler)
            ' Callers may get Nothing here rather than an exception when the query fails.
            Return coll
        End Function  ' InternalLoad

#End Region  ' Charger

    End Class  ' CalculUbeCollection

End Namespace  ' Lordaren.Elevage.Objets.Statistiques
