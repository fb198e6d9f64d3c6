Imports Lordaren.Belterex.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports BE = GallaTor

Namespace Belterex

    ''' <summary>
    ''' Collection d'objets métiers <see cref="AboNotifElec"/>.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class AboNotifElecCollection
        Inherits BaseDataEntityCollection(Of AboNotifElec)

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur "simple".
        ''' </summary>
        Private Sub New()

            ' Private, so instances only come from the NewInstance factories and the Load methods.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur permettant la désérialisation de type <see cref="Runtime.Serialization.SerializationInfo"/>.
        ''' </summary>
        ''' <param name="info">
        ''' Paquet d'information contenant les données sérialisées.
        ''' </param>
        ''' <param name="context">
        ''' Source et destination de données (pas utilisé ici).
        ''' </param>
        ''' <remarks>
        ''' Le constructeur est déclaré <b>Private</b> pour se conformer au pattern de désérialisation.
        ''' </remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            ' Required by the serialization pattern; restoring the items is left entirely to the
            ' base class.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Retourne les données sérialisées de l'instance actuelle.
        ''' </summary>
        ''' <param name="info">Paquet d'information contenant les données sérialisées.</param>
        ''' <param name="context">Source et destination de données (pas utilisé ici).</param>
        <Security.SecurityCritical>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            ' The class declares no fields of its own, so the base class writes all serialized
            ' data.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Propriétés calculées "

        ''' <summary>
        ''' Récupère la liste filtrée des abonnements actifs (pas qui sont expirés).
        ''' </summary>
        Public ReadOnly Property AbonnementsActifs() As AboNotifElecCollection
            Get
                ' A new collection is built on every read, filtering ActiveItems again by EstActif
                ' so expired subscriptions drop out. Properties that read this repeatedly redo the
                ' filter each time.
                Return NewInstance(From abo In ActiveItems Where abo.EstActif Select abo)
            End Get
        End Property

        ''' <summary>
        ''' Détermine s'il y a des abonnements actifs chez l'éleveur.
        ''' </summary>
        ''' <returns>Un booléen indiquant s'il y a des abonnements actifs chez l'éleveur.</returns>
        Public ReadOnly Property HasAbonnementActifs() As Boolean
            Get
                Return (AbonnementsActifs.Count > 0)
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné aux informations bovins.
        ''' </summary>
        ''' <returns>
        ''' Un booléen indiquant si l'éleveur est abonné aux informations bovins.
        ''' </returns>
        Public ReadOnly Property EstAbonneBovins() As Boolean
            Get
                ' Or, unlike OrElse, always evaluates both sides, so both service lookups run,
                ' each rebuilding AbonnementsActifs, even when the first is True. The result is
                ' True if either the EstElevage or the Site Neutre cattle service is active.
                Return Me.EstAbonneEstElevageBovin Or Me.EstAbonneSiteNeutreBovin
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné aux informations ovins.
        ''' </summary>
        ''' <returns>
        ''' Un booléen indiquant si l'éleveur est abonné aux informations ovins.
        ''' </returns>
        Public ReadOnly Property EstAbonneOvins() As Boolean
            Get
                ' Or evaluates both sides, so both lookups run; True if either the EstElevage or
                ' the Site Neutre sheep/goat service is active.
                Return Me.EstAbonneEstElevageOvin Or Me.EstAbonneSiteNeutreOvin
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné au service EstElevage Bovins.
        ''' </summary>
        ''' <returns>Un booléen indiquant si l'éleveur est abonné au service EstElevage Bovins.</returns>
        Public ReadOnly Property EstAbonneEstElevageBovin() As Boolean
            Get
                ' Compared with CodeService after trimming and upper-casing, so the literal's case
                ' does not matter but its spelling must match the stored code.
                Return ServiceIsActif("EST_BOVIN")
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné au service EstElevage Ovins-Caprins / Ovicap.
        ''' </summary>
        ''' <returns>
        ''' Un booléen indiquant si l'éleveur est abonné au service EstElevage Ovins-Caprins / Ovicap.
        ''' </returns>
        Public ReadOnly Property EstAbonneEstElevageOvin() As Boolean
            Get
                Return ServiceIsActif("EST_OVICAP")
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné au service Site Neutre Bovins / Ede Bovins.
        ''' </summary>
        ''' <returns>
        ''' Un booléen indiquant si l'éleveur est abonné au service Site Neutre Bovins / Ede Bovins.
        ''' </returns>
        ''' <remarks>
        ''' A noter que le service Site Neutre Bovins / Ede Bovins était persisté avec le code service / CO_OFF sous "WEB_ACCNT", mais que WEB_ACCNT étant depuis référencé comme un service "FTP", le nouveau code du service utilisé est "WEB_EDE_BO" (préfixe "WEB_" + code offre "EDE_BO").
        ''' </remarks>
        Public ReadOnly Property EstAbonneSiteNeutreBovin() As Boolean
            Get
                Return ServiceIsActif("WEB_EDE_BO")
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné au service Site Neutre Ovins-Caprins / Ede OC / Ovins Caprins.
        ''' </summary>
        ''' <returns>
        ''' Un booléen indiquant si l'éleveur est abonné au service Site Neutre Ovins-Caprins / Ede OC / Ovins Caprins.
        ''' </returns>
        ''' <remarks>
        ''' A noter que le service Site Neutre Bovins / Ede Bovins était persisté avec le code service / CO_OFF sous "WEB_ACCNT", mais que WEB_ACCNT étant depuis référencé comme un service "FTP", le nouveau code du service utilisé est "WEB_EDE_OC" (préfixe "WEB_" + code offre "EDE_OC").
        ''' </remarks>
        Public ReadOnly Property EstAbonneSiteNeutreOvin() As Boolean
            Get
                Return ServiceIsActif("WEB_EDE_OC")
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné au service FTP BrabeVik.
        ''' </summary>
        ''' <returns>
        ''' Un booléen indiquant si l'éleveur est abonné au service FTP BrabeVik.
        ''' </returns>
        Public ReadOnly Property EstAbonneFtp() As Boolean
            Get
                ' Matched against CodeService like the other service codes, after trimming and
                ' upper-casing.
                Return ServiceIsActif("FTP")
            End Get
        End Property

        ''' <summary>
        ''' Indique si l'éleveur est abonné au pack Essentiel bovins / "BO_ESS".
        ''' </summary>
        ''' <returns>
        ''' Un booléen indiquant si l'éleveur est abonné au pack Essentiel bovins / "BO_ESS".
        ''' </returns>
        Public ReadOnly Property EstAbonneEstElevageBovinPackEssentiel() As Boolean
            Get
                ' A pack code, checked against CodePack through PackIsActif rather than against a
                ' service code.
                Return PackIsActif("BO_ESS")
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Indique si l'éleveur est abonné au service passé en paramètre.
        ''' </summary>
        ''' <param name="codeService">Le code du service recherché parmi les abonnements actifs.</param>
        ''' <returns>Un booléen indiquant si l'éleveur est abonné au service passé en paramètre.</returns>
        Private Function ServiceIsActif(ByVal codeService As String) As Boolean
            ' Both sides are trimmed and upper-cased with the invariant culture, so " est_bovin "
            ' matches "EST_BOVIN". Only subscriptions kept by AbonnementsActifs are searched.
            Dim result As IEnumerable(Of AboNotifElec) = From abo In AbonnementsActifs Where abo.CodeService.ToUpperInvariant().Trim() = codeService.ToUpperInvariant().Trim()

            If result IsNot Nothing Then
                ' Any stops at the first matching subscription.
                Return result.Any()
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Indique si l'éleveur est abonné au pack passé en paramètre.
        ''' </summary>
        ''' <param name="codePack">Le code du Pack auquel sont abonnées les notifications associées à un éleveur.</param>
        ''' <returns>Un booléen indiquant si l'éleveur est abonné au pack passé en paramètre.</returns>
        Private Function PackIsActif(ByVal codePack As String) As Boolean
            ' Matches on CodePack, not CodeService, with the same trim and invariant upper-case
            ' rule as ServiceIsActif.
            Dim result As IEnumerable(Of AboNotifElec) = From abo In AbonnementsActifs Where abo.CodePack.ToUpperInvariant().Trim() = codePack.ToUpperInvariant().Trim()

            If result IsNot Nothing Then
                Return result.Any()
            Else
                Return False
            End If
        End Function

#Region " Factory Methods "

        ''' <summary>
        ''' Crée une nouvelle instance de <see cref="AboNotifElecCollection"/>.
        ''' </summary>
        ''' <returns>
        ''' Une instance de la classe <see cref="AboNotifElecCollection"/>.
        ''' </returns>
        Public Shared Function NewInstance() As AboNotifElecCollection

            ' Every loader and AbonnementsActifs start from this empty collection.
            Return New AboNotifElecCollection
        End Function

        ''' <summary>
        ''' Crée une nouvelle instance de <see cref="AboNotifElecCollection"/>.
        ''' </summary>
        ''' <param name="queryResult">Résultat d'une requête Linq de type <see cref="IEnumerable(Of AboNotifElec)"/>.</param>
        ''' <returns>
        ''' Une instance de la classe <see cref="AboNotifElecCollection"/> pré-remplie.
        ''' </returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of AboNotifElec)) As AboNotifElecCollection

            ' Always a new collection; the source query is handed to InitializeCollection to fill
            ' it.
            Dim result As AboNotifElecCollection = NewInstance()
            result.InitializeCollection(queryResult)

            Return result
        End Function

        ''' <summary>
        ''' Retourne la plus petite valeur de date de début d'abonnement actif pour l'abonnement "de base" BOVINS. Retourne DateTime.MinValue si pas d'abonnement bovins. Définition : J'ai besoin de connaître la date de début de contrat Bovins actif à une date dans l'historique. Càd la date mini de mes abos Bovins actifs à DtSql. Remarque : les abos BoEss et BoEvo sont des Bovins...
        ''' </summary>
        Public Shared Function DateMinimumActifBovin(chept As Cheptel, dtActif As Date) As Date

            Dim dateResult As Date = Date.MinValue
            ' Each call runs the active-at-date stored procedure, and the date filter is applied
            ' there, not here. A Nothing chept or a dtActif equal to Date.MinValue raises
            ' ArgumentNullException through LoadActif.
            Dim colls As AboNotifElecCollection = LoadActif(chept, dtActif)

            ' An empty result returns Date.MinValue at once, which EstActifBovin reads as "no
            ' cattle contract".
            If colls Is Nothing OrElse colls.Count = 0 Then
                Return Date.MinValue
            End If

            For Each item As AboNotifElec In colls
                ' The ordinal prefix test is case-sensitive, so "BO_ESS" counts but "bo_ess" does
                ' not, unlike PackIsActif, which upper-cases both sides. Every pack code beginning
                ' with "BO" counts, not one exact code.
                If item.CodePack.StartsWith("BO", StringComparison.Ordinal) Then
                    ' Date.MinValue stands for "nothing found yet", so the first "BO" item seeds
                    ' the minimum and later ones can only lower it. For example, active "BO"
                    ' starts on day 40, day 10 and day 25 of a year give day 10. A stored start
                    ' equal to Date.MinValue cannot be told apart from no match.
                    If dateResult = Date.MinValue Then
                        dateResult = item.DateDebutAbonnement
                    End If
                    If item.DateDebutAbonnement < dateResult Then
                        dateResult = item.DateDebutAbonnement
                    End If
                End If
            Next

            Return dateResult
        End Function

        ''' <summary>
        ''' Retourne la plus petite valeur de date de début d'abonnement actif pour l'abonnement "de base" OVINS-CAPRINS. Retourne DateTime.MinValue si pas d'abonnement OVINS-CAPRINS. Définition : J'ai besoin de connaître la date de début de contrat OVINS-CAPRINS actif à une date dans l'historique. Càd la date mini de mes abos OVINS-CAPRINS actifs à DtSql. Remarque : les abos BoEss et BoEvo sont des Bovins...
        ''' </summary>
        Public Shared Function DateMinimumActifOvinCaprin(chept As Cheptel, dtActif As Date) As Date

            Dim dateResult As Date = Date.MinValue
            ' Same load as the cattle version; only the pack prefix tested below differs.
            Dim colls As AboNotifElecCollection = LoadActif(chept, dtActif)

            If colls Is Nothing OrElse colls.Count = 0 Then
                Return Date.MinValue
            End If

            For Each item As AboNotifElec In colls
                ' Same ordinal, case-sensitive prefix rule as the cattle version, here on "OC".
                If item.CodePack.StartsWith("OC", StringComparison.Ordinal) Then
                    ' Same seeding rule as the cattle version: Date.MinValue means "none yet", and
                    ' the first "OC" item sets the starting minimum.
                    If dateResult = Date.MinValue Then
                        dateResult = item.DateDebutAbonnement
                    End If
                    If item.DateDebutAbonnement < dateResult Then
                        dateResult = item.DateDebutAbonnement
                    End If
                End If
            Next

            Return dateResult
        End Function

        ''' <summary>
        ''' Retourne la plus petite valeur de date de début d'abonnement actif pour l'abonnement "de base" BOVINS. Retourne True si abonnement bovin, False sinon. Définition : J'ai besoin de connaître la date de début de contrat Bovins actif à une date dans l'historique. Càd la date mini de mes abos Bovins actifs à DtSql. Remarque : les abos BoEss et BoEvo sont des Bovins...
        ''' </summary>
        Public Shared Function EstActifBovin(chept As Cheptel, dtActif As Date) As Boolean

            ' True only when some active pack code starts with "BO" and its start date differs
            ' from Date.MinValue. Each call reloads from the database, so a caller that also needs
            ' the date can call DateMinimumActifBovin once and test the result itself.
            Return Not (DateMinimumActifBovin(chept, dtActif) = Date.MinValue)
        End Function

        ''' <summary>
        ''' Retourne la plus petite valeur de date de début d'abonnement actif pour l'abonnement "de base" OVINS-CAPRINS. Retourne True si abonnement OVINS-CAPRINS, False sinon. Définition : J'ai besoin de connaître la date de début de contrat OVINS-CAPRINS actif à une date dans l'historique. Càd la date mini de mes abos OVINS-CAPRINS actifs à DtSql. Remarque : les abos BoEss et BoEvo sont des Bovins...
        ''' </summary>
        Public Shared Function EstActifOvinCaprin(chept As Cheptel, dtActif As Date) As Boolean

            ' True only when some active pack code starts with "OC" and its start date differs
            ' from Date.MinValue. Each call reloads from the database.
            Return Not (DateMinimumActifOvinCaprin(chept, dtActif) = Date.MinValue)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="chept">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function Load(chept As Cheptel) As AboNotifElecCollection

            If (chept Is Nothing) Then
                Throw New ArgumentNullException("chept")
            End If

            ' Checked here as well as in InternalLoadCheptel so that the exception names the
            ' caller's parameter "chept"; a Cheptel whose NumeroCheptel is Nothing is then
            ' reported as "numeroCheptel".
            Return InternalLoadCheptel(chept.NumeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="chept">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function Load(chept As Cheptel, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            If (chept Is Nothing) Then
                Throw New ArgumentNullException("chept")
            End If

            Return InternalLoadCheptel(chept.NumeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function Load(numeroCheptel As IdentifiantCheptel) As AboNotifElecCollection

            If (numeroCheptel Is Nothing) Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return InternalLoadCheptel(numeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function Load(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            If (numeroCheptel Is Nothing) Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return InternalLoadCheptel(numeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="chept">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function LoadActif(chept As Cheptel, dtActif As Date) As AboNotifElecCollection

            If (chept Is Nothing) Then
                Throw New ArgumentNullException("chept")
            End If

            ' Same early check as Load, so the exception names "chept"; the dtActif check happens
            ' in InternalLoadCheptel.
            Return InternalLoadCheptel(chept.NumeroCheptel, dtActif, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="chept">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function LoadActif(chept As Cheptel, dtActif As Date, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            If (chept Is Nothing) Then
                Throw New ArgumentNullException("chept")
            End If

            Return InternalLoadCheptel(chept.NumeroCheptel, dtActif, handler)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function LoadActif(numeroCheptel As IdentifiantCheptel, dtActif As Date) As AboNotifElecCollection

            If (numeroCheptel Is Nothing) Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return InternalLoadCheptel(numeroCheptel, dtActif, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un éleveur à partir de son numéro de cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">Le nuéro de cheptel de la situation que l'on charge.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>Une instance de <see cref="AboNotifElecCollection"/> associée à l'éleveur.</returns>
        Public Overloads Shared Function LoadActif(numeroCheptel As IdentifiantCheptel, dtActif As Date, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            If (numeroCheptel Is Nothing) Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            Return InternalLoadCheptel(numeroCheptel, dtActif, handler)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un service d'abonnement identifié à partir d'un code de service.
        ''' </summary>
        ''' <param name="codeService">Le code de service dans les abonnements aux notifications électroniques du cheptel dans BELTEREX.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveurs abonnés au service d'abonnement identifié par un code de service passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadService(codeService As String) As AboNotifElecCollection

            ' Not limited to one herd: returns the subscriptions of every herd held for this
            ' service code.
            Return InternalLoadService(codeService, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un service d'abonnement identifié à partir d'un code de service.
        ''' </summary>
        ''' <param name="codeService">Le code de service dans les abonnements aux notifications électroniques du cheptel dans BELTEREX.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveur abonnés au service d'abonnement identifié par un code de service passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadService(codeService As String, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            Return InternalLoadService(codeService, handler)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un service d'abonnement identifié à partir d'un code de service.
        ''' </summary>
        ''' <param name="codeService">Le code de service dans les abonnements aux notifications électroniques du cheptel dans BELTEREX.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveurs abonnés au service d'abonnement identifié par un code de service passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadServiceActif(codeService As String, dtActif As Date) As AboNotifElecCollection

            ' Returns every herd's subscriptions for this service that the stored procedure counts
            ' as active at dtActif.
            Return InternalLoadService(codeService, dtActif, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un service d'abonnement identifié à partir d'un code de service.
        ''' </summary>
        ''' <param name="codeService">Le code de service dans les abonnements aux notifications électroniques du cheptel dans BELTEREX.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveur abonnés au service d'abonnement identifié par un code de service passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadServiceActif(codeService As String, dtActif As Date, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            Return InternalLoadService(codeService, dtActif, handler)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un Pack d'abonnement identifié à partir du code du Pack.
        ''' </summary>
        ''' <param name="codePack">Le code du Pack auquel sont abonnées les notifications associées à un éleveur.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveurs abonnés aux nitifications associées au Pack identifié par le code passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadPack(codePack As String) As AboNotifElecCollection

            ' Not limited to one herd: returns the subscriptions of every herd held for this pack
            ' code.
            Return InternalLoadPack(codePack, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un Pack d'abonnement identifié à partir du code du Pack.
        ''' </summary>
        ''' <param name="codePack">Le code du Pack auquel sont abonnées les notifications associées à un éleveur.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveurs abonnés aux nitifications associées au Pack identifié par le code passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadPack(codePack As String, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            Return InternalLoadPack(codePack, handler)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un Pack d'abonnement identifié à partir du code du Pack.
        ''' </summary>
        ''' <param name="codePack">Le code du Pack auquel sont abonnées les notifications associées à un éleveur.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveurs abonnés aux nitifications associées au Pack identifié par le code passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadPackActif(codePack As String, dtActif As Date) As AboNotifElecCollection

            ' Returns every herd's subscriptions for this pack that the stored procedure counts as
            ' active at dtActif.
            Return InternalLoadPack(codePack, dtActif, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les <see cref="AboNotifElec"/> associés à des <see cref="NotificationElectronique"/> qui sont associées à un Pack d'abonnement identifié à partir du code du Pack.
        ''' </summary>
        ''' <param name="codePack">Le code du Pack auquel sont abonnées les notifications associées à un éleveur.</param>
        ''' <param name="handler">Le délégué qui recevra le retour de la méthode.</param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection"/> associée aux éleveurs abonnés aux nitifications associées au Pack identifié par le code passé en paramètre.
        ''' </returns>
        Public Overloads Shared Function LoadPackActif(codePack As String, dtActif As Date, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            Return InternalLoadPack(codePack, dtActif, handler)
        End Function

#End Region

#Region " Factory Support Methods "

        ''' <summary>
        ''' Chargement d'une instance de <see cref="AboNotifElecCollection" /> a partir d'un numero de cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">
        ''' Le nuéro de cheptel de la situation que l'on charge.
        ''' </param>
        ''' <param name="handler">
        ''' Le delegue qui recevra le retour de la methode apres la fin de son execution.
        ''' </param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection" /> chargee a partir des donnees stockees.
        ''' </returns>
        Private Shared Function InternalLoadCheptel(numeroCheptel As IdentifiantCheptel, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            If (numeroCheptel Is Nothing) Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            ' A fresh worker and a fresh collection are created on each call, so nothing is shared
            ' between loads.
            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As AboNotifElecCollection = NewInstance()

            ' Paired with the DisconnectDataProcessingEvents call below on the same collection,
            ' worker and handler; any new return path added between them has to keep that pairing.
            ConnectDataProcessingEvents(result, worker, handler)

            Dim rawData As DataTable

            ' The herd is identified to the stored procedure by numeroCheptel.Numero.
            rawData = worker.GetDataTable(handler,
                                        CommandType.StoredProcedure,
                                        "belterex.sp_getcol_ABO_INTERNET_Cheptel",
                                        New SqlParameter("@Cheptel", numeroCheptel.Numero))


            ' When the worker returns no table the caller receives Nothing, not an empty
            ' collection, so callers must test for Nothing before using Count or iterating.
            If (rawData Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, rawData)
            End If

            DisconnectDataProcessingEvents(result, worker, handler)

            Return result
        End Function

        ''' <summary>
        ''' Chargement d'une instance de <see cref="AboNotifElecCollection" /> a partir d'un numero de cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">
        ''' Le nuéro de cheptel de la situation que l'on charge.
        ''' </param>
        ''' <param name="handler">
        ''' Le delegue qui recevra le retour de la methode apres la fin de son execution.
        ''' </param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection" /> chargee a partir des donnees stockees.
        ''' </returns>
        Private Shared Function InternalLoadCheptel(numeroCheptel As IdentifiantCheptel, dtActif As Date, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            If (numeroCheptel Is Nothing) Then
                Throw New ArgumentNullException("numeroCheptel")
            End If

            ' Date is a value type, so "= Nothing" compares with Date.MinValue. Passing
            ' Date.MinValue, or a Date never set, throws ArgumentNullException here even though a
            ' Date can never be null.
            If (dtActif = Nothing) Then
                Throw New ArgumentNullException("dtActif")
            End If

            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As AboNotifElecCollection = NewInstance()

            ConnectDataProcessingEvents(result, worker, handler)

            Dim rawData As DataTable

            ' Filtering to subscriptions active at dtActif is done by the stored procedure through
            ' @DtActif; this class applies no date filter of its own.
            rawData = worker.GetDataTable(handler,
                                        CommandType.StoredProcedure,
                                        "belterex.sp_getcol_ABO_INTERNET_CheptelActif",
                                        New SqlParameter("@Cheptel", numeroCheptel.Numero),
                                        New SqlParameter("@DtActif", dtActif)
                                        )


            If (rawData Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, rawData)
            End If

            DisconnectDataProcessingEvents(result, worker, handler)

            Return result
        End Function

        ''' <summary>
        ''' Chargement d'une instance de <see cref="AboNotifElecCollection" /> a partir d'un code de service.
        ''' </summary>
        ''' <param name="codeService">
        ''' Le code de service dans les abonnements aux notifications électroniques du cheptel dans BELTEREX.
        ''' </param>
        ''' <param name="handler">
        ''' Le delegue qui recevra le retour de la methode apres la fin de son execution.
        ''' </param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection" /> chargee a partir des donnees stockees.
        ''' </returns>
        Private Shared Function InternalLoadService(codeService As String, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection

            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As AboNotifElecCollection = NewInstance()

            ConnectDataProcessingEvents(result, worker, handler)

            Dim rawData As DataTable

            rawData = worker.GetDataTable(handler,
                                        CommandType.StoredProcedure,
                                        "belterex.sp_getcol_ABO_INTERNET_Service",
                                        New SqlParameter("@CodeService", codeService)
                                        )


            If (rawData Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, rawData)
            End If

            DisconnectDataProcessingEvents(result, worker, handler)

            Return result
        End Function

        ''' <summary>
        ''' Chargement d'une instance de <see cref="AboNotifElecCollection" /> a partir d'un code de service.
        ''' </summary>
        ''' <param name="codeService">
        ''' Le code de service dans les abonnements aux notifications électroniques du cheptel dans BELTEREX.
        ''' </param>
        ''' <param name="handler">
        ''' Le delegue qui recevra le retour de la methode apres la fin de son execution.
        ''' </param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection" /> chargee a partir des donnees stockees.
        ''' </returns>
        Private Shared Function InternalLoadService(codeService As String, dtActif As Date, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection
            ' Same rule as the herd load: a dtActif equal to Date.MinValue throws
            ' ArgumentNullException before any database call.
            If (dtActif = Nothing) Then
                Throw New ArgumentNullException("dtActif")
            End If

            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As AboNotifElecCollection = NewInstance()

            ConnectDataProcessingEvents(result, worker, handler)

            Dim rawData As DataTable

            rawData = worker.GetDataTable(handler,
                                        CommandType.StoredProcedure,
                                        "belterex.sp_getcol_ABO_INTERNET_ServiceActif",
                                        New SqlParameter("@CodeService", codeService),
                                        New SqlParameter("@DtActif", dtActif)
                                        )


            If (rawData Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, rawData)
            End If

            DisconnectDataProcessingEvents(result, worker, handler)

            Return result
        End Function

        ''' <summary>
        ''' Chargement d'une instance de <see cref="AboNotifElecCollection" /> a partir d'un code de pack.
        ''' </summary>
        ''' <param name="codePack">
        ''' Le code du Pack auquel sont abonnées les notifications associées à un éleveur.
        ''' </param>
        ''' <param name="handler">
        ''' Le delegue qui recevra le retour de la methode apres la fin de son execution.
        ''' </param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection" /> chargee a partir des donnees stockees.
        ''' </returns>
        Private Shared Function InternalLoadPack(codePack As String, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection
            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As AboNotifElecCollection = NewInstance()

            ConnectDataProcessingEvents(result, worker, handler)

            Dim rawData As DataTable

            rawData = worker.GetDataTable(handler,
                                        CommandType.StoredProcedure,
                                        "belterex.sp_getcol_ABO_INTERNET_Pack",
                                        New SqlParameter("@CodePack", codePack)
                                        )

            If (rawData Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, rawData)
            End If

            DisconnectDataProcessingEvents(result, worker, handler)

            Return result
        End Function

        ''' <summary>
        ''' Chargement d'une instance de <see cref="AboNotifElecCollection" /> a partir d'un code de pack.
        ''' </summary>
        ''' <param name="codePack">
        ''' Le code du Pack auquel sont abonnées les notifications associées à un éleveur.
        ''' </param>
        ''' <param name="dtActif">
        ''' La date à laquelle l'on doit retourner que les données actives.
        ''' </param>
        ''' <param name="handler">
        ''' Le delegue qui recevra le retour de la methode apres la fin de son execution.
        ''' </param>
        ''' <returns>
        ''' Une instance de <see cref="AboNotifElecCollection" /> chargee a partir des donnees stockees.
        ''' </returns>
        Private Shared Function InternalLoadPack(codePack As String, dtActif As Date, handler As EventHandler(Of BE.Data.DataProcessingEventArgs)) As AboNotifElecCollection
            ' Same rule as the herd load: a dtActif equal to Date.MinValue throws
            ' ArgumentNullException before any database call.
            If (dtActif = Nothing) Then
                Throw New ArgumentNullException("dtActif")
            End If

            Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As AboNotifElecCollection = NewInstance()

            ConnectDataProcessingEvents(result, worker, handler)

            Dim rawData As DataTable

            rawData = worker.GetDataTable(handler,
                                        CommandType.StoredProcedure,
                                        "belterex.sp_getcol_ABO_INTERNET_PackActif",
                                        New SqlParameter("@CodePack", codePack),
                                        New SqlParameter("@DtActif", dtActif)
                                        )

            If (rawData Is Nothing) Then
                result = Nothing
            Else
                result.Fill(True, rawData)
            End If

            DisconnectDataProcessingEvents(result, worker, handler)

            Return result
        End Function

#End Region

    End Class

End Namespace
