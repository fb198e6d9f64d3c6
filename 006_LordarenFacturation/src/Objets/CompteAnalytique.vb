Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports GallaTor.IO
Imports GallaTor.UI.Core

Namespace Objets

    ''' <summary>
    ''' Classe représentant un compte analytique
    ''' </summary>
    ''' <remarks>
    ''' Structure de la table FAC.COMPTE_ANALYTIQUE
    ''' - IdCompteAnalytique : contient l'identifiant du compte analytique
    ''' - CdComptabilite : contient la comptabilite
    ''' - NumCompte : contient le numero du compte analytique
    ''' - Libelle : contient le libellé du compte analytique
    ''' - DtDebValidite : contient la date de début de validité du compte
    ''' - DtFinValidite : contient la date de fin de validité du compte
    ''' </remarks>
    <Serializable()>
    Public NotInheritable Class CompteAnalytique
        Inherits SqlServerUpdatableDataEntity
        Implements ICopyable(Of CompteAnalytique)

#Region "Champs"

        Private _CdComptabilite As String
        Private _NumCompte As String
        Private _Libelle As String
        ''' <summary>
        ''' A Date cannot hold Nothing, so "no date" is stored as the default Date value
        ''' (Date.MinValue). The rest of the class reads that value as "no end date".
        ''' </summary>
        Private _DtDebValidite As Date
        Private _DtFinValidite As Date
#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur avec chargement valeurs à partir d'un datarow
        ''' </summary>
        ''' <param name="dRow">DataRow contenant une ligne devant être utilisée pour le remplissage</param>
        ''' <param name="rowPosition">Position de la ligne dans la collection d'éléments chargés. Cette information peut être utilisée pour remonter des informations dans les messages d'erreurs (facultatif)</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            ' Appeler le constructeur du parent 
            MyBase.New(dRow, rowPosition)

            ' Remplir la structure avec les valeurs de la base de données
#Disable Warning BC42016 ' Conversion de 'Object' en 'String'.
            ' The class is NotInheritable, so this overridable call from the constructor always
            ' runs this class's version. rowPosition is passed through for error messages only.
            FillEntityFromDataRow(dRow, rowPosition)
#Enable Warning BC42016 ' Conversion de 'Object' en 'String'.

        End Sub
#End Region

#Region " Constructeurs : sérialisation "
        ''' <summary>
        ''' Constructeur interne utilisé lors de la désérialisation binaire
        ''' </summary>
        ''' <param name="info">SerializationInfo : contient des informations supplémentaires sur l'objet à désérialiser</param>
        ''' <param name="context">StreamingContext : informations supplémentaires sur la source sérialisée</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub


        ''' <summary>
        ''' Sérialise les informations contenues dans l'objet avec le "buffer" de données passé en paramètre
        ''' </summary>
        ''' <param name="info">Buffer de données dans lequel les données sérialisées doivent aller</param>
        ''' <param name="context">Information supplémentaires relatives à la sérialisation</param>
        ''' <remarks></remarks>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' Sauvegarder les variables internes de la classe parente
            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Lors de la sérialisation FastSerializer, sérialise les données spécifiques au type
        ''' d'entité. Les données sont écrites avec le writer passé en paramètre
        ''' </summary>
        ''' <param name="writer">SerializationWriter devant être utilisé pour écrire les données spécifques à écrire</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            ' This guard runs before the base class writes anything, so a null writer fails
            ' without writing a partial stream.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' Sauvegarder les variables internes de la classe parente
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Note : l'ordre d'écriture dans le SerializationWriter doit être identique à l'ordre
            '        de lecture fait par le constructeur approprié du SerializationReader

            ' Ecriture des informations spécifiques à l'entité 
            writer.WriteOptimized(_CdComptabilite)
            ' The write order is string, string, string, date, date, and the reads in
            ' InternalDeserializeOwnedData must follow it exactly. A new field must go at the same
            ' position on both sides, or every later field is read into the wrong member.
            writer.WriteOptimized(_NumCompte)
            writer.WriteOptimized(_Libelle)
            ' Both dates are always written, even when the end date holds the default value, so
            ' the reader can always read exactly two dates.
            writer.WriteOptimized(_DtDebValidite)
            writer.WriteOptimized(_DtFinValidite)


        End Sub

        ''' <summary>
        ''' Lors de la sérialisation FastSerializer, récupère les données spécifiques au type
        ''' d'entité. Les données sont lues avec le reader passé en paramètre
        ''' </summary>
        ''' <param name="reader">SerializationReader devant être utilisé pour lire les données spécifques à écrire</param>
        ''' <param name="context">Contexte de sérialisation</param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            ' Sauvegarder les variables internes de la classe parente
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Note : l'ordre de lecture fait dans le SerializationReader doit être identique à l'ordre
            '        d'écriture du SerializationWriter correspondant


            ' Lecture des informations spécifiques à l'entité
            With reader
                ' This reads in the same order as the writes above. Reordering one line shifts
                ' every value after it.
                _CdComptabilite = .ReadOptimizedString()
                _NumCompte = .ReadOptimizedString()
                _Libelle = .ReadOptimizedString()
                _DtDebValidite = .ReadOptimizedDateTime()
                _DtFinValidite = .ReadOptimizedDateTime()
            End With

        End Sub
#End Region

#Region " ICopyable "

        ''' <summary>
        ''' Shadows replaces the untyped base Copy with a typed one. The cast assumes CopyCore
        ''' returns a CompteAnalytique.
        ''' </summary>
        Public Shadows Function Copy() As CompteAnalytique Implements ICopyable(Of CompteAnalytique).Copy
            Return CType(CopyCore(), CompteAnalytique)
        End Function


#End Region

#Region "Proprétés Any"
        ''' <summary>
        ''' Méthode renvoyant la dernière version des données de cette entité
        ''' </summary>
        ''' <value>DataRow contant la dernière version des données de l'entité</value>
        ''' <remarks>Cette propriété est virtuelle et doit être surchargée dans chaque classe fille</remarks>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' A reload uses the same stored procedure as the load by identifier.
                Return ReadData(IdCompteAnalytique)
            End Get
        End Property


        ''' <summary>
        ''' Insérer ici le code permettant de retourner le DBWorker permettant de mettre à jour 
        ''' l'entité dans la base de données
        ''' </summary>
        ''' <value>DBWorker permettant de mettre à jour l'entité</value>
        ''' <remarks>Cette propriété est virtuelle et doit être surchargée dans chaque classe fille</remarks>
        Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
            Get
                ' Each access creates a new worker; none is kept on the entity.
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property


#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Insérer ici le code de remplissage des données de l'entités à partir des données
        ''' contenues dans le DataRow passé en paramètre
        ''' </summary>
        ''' <param name="dRow">DataRow source contenant les données à utiliser pour remplir l'entité</param>
        ''' <param name="rowPosition">Position de la ligne lue dans la collection fille (si applicable)</param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)

            ' contrôles sur les paramètres d'entrée
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' Remplir les propriétés de la structure
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdCompteAnalytique")))
            ' Only the ledger code is trimmed, so it can be compared with
            ' Comptabilite.IdComptabilite in the Comptabilite setter. DBNull.ToString gives an
            ' empty string, so a NULL number or label loads as "" and then fails validation.
            _CdComptabilite = dRow("CdComptabilite").ToString().Trim
            _NumCompte = dRow("NumCompte").ToString()
            _Libelle = dRow("Libelle").ToString()
            ' CDate cannot convert DBNull, so the row must always carry a start date.
            _DtDebValidite = CDate(dRow("DtDebValidite"))

            ' A NULL end date becomes the default Date value. EstActif and IsValidForDate read
            ' that as an open-ended period.
            If Not dRow.IsNull("DtFinValidite") Then
                _DtFinValidite = CDate(dRow("DtFinValidite"))
            Else
                _DtFinValidite = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Insérer ici le code de validation de l'objet
        ''' </summary>
        ''' <param name="e">Instance contenant les données de l'événement Validating</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)

            ' Contrôles sur les paramètres d'entrée
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' Appel implémentation de la classe parente
            MyBase.OnValidating(e)

            ' Vérifier la validité de l'objet 
            If String.IsNullOrEmpty(CodeComptabilite) Then
                ' Checks run in order and stop at the first failure, so only one warning is shown
                ' per validation.
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code comptabilite de ce compte est obligatoire !")
                e.Validated = False

            ElseIf String.IsNullOrEmpty(_NumCompte) Then

                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le numéro de ce compte est obligatoire !")
                e.Validated = False

            ElseIf String.IsNullOrEmpty(_Libelle) Then

                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé de ce compte est obligatoire !")
                e.Validated = False

            ElseIf _DtDebValidite = Nothing Then

                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de début de validité de ce compte est obligatoire !")
                e.Validated = False

            ElseIf _DtFinValidite <> Nothing AndAlso _DtFinValidite <= _DtDebValidite Then

                ' The end date must be strictly after the start date, and an equal value is
                ' refused. This check is skipped when there is no end date.
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La date de fin de validité de ce compte ne peut être inférieure ou égale à la date de début de validité !")
                e.Validated = False

            ElseIf EstChevauchement(Me) Then
                ' The database checks run last, only once every local field has passed, because
                ' they send these values to stored procedures.
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La période de validité de ce compte est incompatible avec les autres périodes de ce type de compte !")
                e.Validated = False

            ElseIf EstIncoherent(Me) Then
                ' This checks against the elements that use this account, identified by its id,
                ' for the new period.
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La période de validité de ce compte est incompatible avec d'autres éléments utilisants ce compte !")
                e.Validated = False

            End If

        End Sub

        ''' <summary>
        ''' Insérer ici le code nécessaire pour supprimer l'objet 
        ''' </summary>
        ''' <returns>True si la suppression a réussi, False sinon</returns>
        ''' <remarks></remarks>
        Public Overrides Function Delete() As Boolean

            ' Each call runs a database query. While any pricing uses the account, the base Delete
            ' is never reached and False is returned.
            If EstUtilise Then ' Vérifier si le compte analytique est utilisé dans des tarifications et afficher un message
                ' {0} is the full label and {1} is the identifier.
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Le compte Analytique '{0} ({1})' ne peut être supprimé car il est utilisé dans des tarifications !", Me.LibelleComplet, Me.IdCompteAnalytique)
                Return False
            Else
                Dim id As Integer = Me.IdCompteAnalytique
                Dim deleted As Boolean = MyBase.Delete()
                If deleted Then ResetDictionary(id)
                Return deleted
            End If

        End Function
#End Region

#Region "Implementation IIdentifiableEntity"

        ''' <summary>
        ''' Identité de l'entité métier
        ''' </summary>
        ''' <value>Propriété en lecture seule renvoyant l'identité de l'entité métier sous forme de texte</value>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' An invariant format keeps the identity text the same whatever the current
                ' culture.
                Return Me.IdCompteAnalytique.ToNumberInvariantString
            End Get
        End Property

#End Region

#Region "Implementation ITypableEntity"

        ''' <summary>
        ''' Type de l'entité métier
        ''' </summary>
        ''' <value>Propriété en lecture seule renvoyant un texte représentant le type de l'entité métier</value>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Compte Analytique"
            End Get
        End Property

#End Region

#Region " Propriétés "

        Public ReadOnly Property IdCompteAnalytique As Integer
            Get
                ' The identifier is the base class primary key, set in FillEntityFromDataRow;
                ' there is no separate field for it.
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le code comptabilite du compte analytique
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property CodeComptabilite As String
            Get
                Return _CdComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Retourne la comptabilite du compte analytique
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Comptabilite As Comptabilite
            Get
                ' Only the code is held on the entity. Each read looks the object up again through
                ' Comptabilite.GetComptabilite.
                Return Lordaren.InterServices.Objets.Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
            Set(value As Comptabilite)
                ' Assigning Nothing stores an empty string, not Nothing.
                Dim newCode As String = If(value Is Nothing, "", value.IdComptabilite)

                ' Object.Equals accepts Nothing on either side. The change events are raised only
                ' when the code actually changes.
                If Not Object.Equals(_CdComptabilite, newCode) Then
                    OnPropertyChanging("CodeComptabilite", "Comptabilite")
                    _CdComptabilite = newCode
                    OnPropertyChanged("CodeComptabilite", "Comptabilite")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Retourne le numéro de compte compte analytique
        ''' </summary>
        ''' <remarks></remarks>
        Public Property NumeroCompte As String
            Get
                ' This getter never returns Nothing. EstChevauchement sends this property, so a
                ' missing number reaches the procedure as an empty string.
                If Not String.IsNullOrEmpty(_NumCompte) Then
                    Return _NumCompte
                Else
                    Return String.Empty
                End If
            End Get
            Set(value As String)
                If Not Object.Equals(_NumCompte, value) Then
                    ' LibelleComplet is built from the number, so its change notification is
                    ' raised here too.
                    OnPropertyChanging("NumeroCompte", "LibelleComplet")
                    _NumCompte = value
                    OnPropertyChanged("NumeroCompte", "LibelleComplet")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le libellés court du compte analytique
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Libelle As String
            Get
                Return _Libelle
            End Get
            Set(value As String)
                If Not Object.Equals(_Libelle, value) Then
                    OnPropertyChanging("Libelle", "LibelleComplet")
                    _Libelle = value
                    OnPropertyChanged("Libelle", "LibelleComplet")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le libellé complet du compte analytique
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property LibelleComplet As String
            Get
                ' For example, number "401" and label "Frais" give "401 - Frais".
                Return "{0} - {1}".ToFormatInvariant(_NumCompte, _Libelle)
            End Get
        End Property
        ''' <summary>
        ''' Retourne la date de début de validité du compte analytique
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DateDebutValidite As Date
            Get
                Return _DtDebValidite
            End Get
            Set(value As Date)
                ' Object.Equals on two boxed Date values compares their values, so assigning the
                ' same date raises no events.
                If Not Object.Equals(_DtDebValidite, value) Then
                    OnPropertyChanging("DateDebutValidite")
                    _DtDebValidite = value
                    OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne la date de fin de validité du compte analytique
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DateFinValidite As Date
            Get
                Return _DtFinValidite
            End Get
            Set(value As Date)
                If Not Object.Equals(_DtFinValidite, value) Then
                    OnPropertyChanging("DateFinValidite")
                    _DtFinValidite = value
                    OnPropertyChanged("DateFinValidite")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le statue de validité du compte 
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property EstActif As Boolean
            Get
                ' An account counts as active only when it has no end date at all. Any end date,
                ' past or future, makes it inactive.
                Return _DtFinValidite = Nothing
            End Get
        End Property

        ''' <summary>
        ''' Test si le compte analytique est utilisé dans une tarification
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property EstUtilise As Boolean
            Get
                Return CompteAnalytique.IsUsed(Me)
            End Get
        End Property

        ''' <summary>
        ''' Test si le compte analytique a une validitité a une date donnée
        ''' </summary>
        ''' <param name="dt">Date sur laquelle on veut connaitre la validité du compte</param>
        ''' <returns>Booleen indiquant si le compte et valide sur la date donnée</returns>
        ''' <remarks></remarks>
        Public Function IsValidForDate(dt As Date) As Boolean

            'on test si la plage de validité du compte est en accord avec la date
            If dt.Date < Me.DateDebutValidite.Date Then
                ' Only the date parts are compared, so the time of day is ignored on both sides.
                Return False
            ElseIf Me.DateFinValidite <> Nothing AndAlso dt.Date > Me.DateFinValidite.Date Then
                ' Both bounds are inclusive: the end date's day itself is valid and the following
                ' day is not. With no end date there is no upper bound.
                Return False
            End If


            Return True
        End Function
#End Region

#Region " Méthodes Statiques "

        ''' <summary>
        ''' Retourne le dataRow du compte analytique à charger
        ''' </summary>
        ''' <param name="idCompteAnalytique">Identifiant du compte analytique</param>
        ''' <returns>Instance du DataRow</returns>
        ''' <remarks></remarks>
        Private Shared Function ReadData(ByVal idCompteAnalytique As Integer) As System.Data.DataRow

            ' A new worker is created for each read.
            Dim WkrIS As SqlServerWorker = InterServicesDataWorker.NewInstance

            Return WkrIS.GetDataRow(System.Data.CommandType.StoredProcedure,
                                    "dbo.sp_get_FAC_COMPTE_ANALYTIQUE_id",
                               New SqlParameter("@IdCompteAnalytique", idCompteAnalytique)
                               )
        End Function

        ''' <summary>
        ''' Retourne une instance de l'objet Compte Analytique avec les informations chargés en base de données
        ''' </summary>
        ''' <param name="idCompteAnalytique">Identifiant du compte analytique</param>
        ''' <returns>Instance de l'objet si la requete renvoie des données, Nothing sinon</returns>
        ''' <remarks></remarks>
        Private Shared Function Load(ByVal idCompteAnalytique As Integer) As CompteAnalytique

            ' Récupérer les données par sécurité
            Dim dRow As DataRow = ReadData(idCompteAnalytique)

            ' Retourner null ou une instance d'objet correctement initialisé
            If dRow Is Nothing Then
                Return Nothing
            Else
                ' The single row is given position 1.
                Return New CompteAnalytique(dRow, 1)
            End If
        End Function


#Region "Load actifnum"
        ''' <summary>
        ''' Retourne une instance de l'objet Compte Analytique avec les informations chargés en base de données
        ''' </summary>
        ''' <returns>Instance de l'objet si la requete renvoie des données, Nothing sinon</returns>
        ''' <remarks></remarks>
        Public Shared Function Load(dtActif As Date, cdComptabilite As String, numCompte As String) As CompteAnalytique
            'creation de l'instance du datawoker 
            Dim wkrIS = InterServicesDataWorker.NewInstance

            ' Récupérer les données par sécurité
            Dim dRow As DataRow = wkrIS.GetDataRow(System.Data.CommandType.StoredProcedure,
                                    "dbo.sp_get_FAC_COMPTE_ANALYTIQUE_ActifNumComptabilite",
                                    New SqlParameter("@Dt", dtActif),
                                    New SqlParameter("@NumCompte", numCompte),
                                    New SqlParameter("@CdComptabilite", cdComptabilite)
                               )

            ' Retourner null ou une instance d'objet correctement initialisé
            If dRow Is Nothing Then
                ' Nothing is returned when the procedure gives no row. This result is not added to
                ' the cache.
                Return Nothing
            Else
                Return New CompteAnalytique(dRow, 1)
            End If
        End Function
#End Region

        ''' <summary>
        ''' Verifie si le compte analytique n'est pas utilisé dans une tarification
        ''' </summary>
        ''' <returns>Boolean True si le compte est utilisé et False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function IsUsed(ByVal compt As CompteAnalytique) As Boolean
            ' The procedure's scalar is read as a count, and any positive value means at least one
            ' pricing uses the account. The account id is sent under the parameter name
            ' @CdCompteAnalytique.
            Dim result As Integer

            'contrôles sur les paramètres d'entrée
            If compt Is Nothing Then Throw New ArgumentNullException("compt")

            'obtention du datarow et contrôle du résultat
            result = CInt((InterServicesDataWorker.NewInstance).ExecuteScalar(CommandType.StoredProcedure,
                            "dbo.sp_getUsed_FAC_COMPTE_ANALYTIQUE",
                            New SqlParameter("@CdCompteAnalytique", compt.IdCompteAnalytique)))

            Return (result > 0) ' si result>0 == true
        End Function

        ''' <summary>
        ''' Verifie s'il n'existe pas un chevauchement de période de validité avec les autres comptes analytiques de meme code comptabilité 
        ''' </summary>
        ''' <returns>Boolean True si la période fixée est en chevauchement et False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function EstChevauchement(ByVal compt As CompteAnalytique) As Boolean
            Dim result As Integer

            'contrôles sur les paramètres d'entrée
            If compt Is Nothing Then Throw New ArgumentNullException("compt")

            ' création des paramètres 
            Dim params(4) As SqlParameter
            ' Dim params(4) declares five elements, indices 0 to 4. The VarChar sizes of 3 and 10
            ' limit how much of the code and number is sent.
            params(0) = New SqlParameter("@IdCompteAnalytique", SqlDbType.Int)
            params(1) = New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            params(2) = New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
            params(3) = New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3)
            params(4) = New SqlParameter("@NumCompte", SqlDbType.VarChar, 10)

            'creation de l'instance du datawoker 
            Dim wkrIS = InterServicesDataWorker.NewInstance

            ' association des valeurs aux paramètres
            ' Note : utiliser la méthode utilitaire FillParameter du Worker pour
            ' une meilleure sécurité et compatibilité avec les bases de données NULL
            params(0).Value = SqlServerWorker.FillParameter(compt.IdCompteAnalytique)
            ' The account's own id is sent along with its period, ledger code and number.
            params(1).Value = SqlServerWorker.FillParameter(compt.DateDebutValidite)
            params(2).Value = SqlServerWorker.FillParameter(compt.DateFinValidite)
            params(3).Value = SqlServerWorker.FillParameter(compt.CodeComptabilite)
            params(4).Value = SqlServerWorker.FillParameter(compt.NumeroCompte)

            'obtention du datarow et controle du resultat
            result = CInt(wkrIS.ExecuteScalar(CommandType.StoredProcedure,
                         "dbo.sp_getchevauchement_FAC_COMPTE_ANALYTIQUE",
                         params))

            ' Any positive count means an overlap was found.
            Return (result > 0) ' si result>0 == true

        End Function

        ''' <summary>
        ''' Verifie s'il n'existe pas une incoherence avec les elements qui utilisent ce compte 
        ''' </summary>
        ''' <returns>Boolean True si une incoherence est detectée et False dans le cas contraire</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function EstIncoherent(ByVal compt As CompteAnalytique) As Boolean
            Dim result As Integer

            'contrôles sur les paramètres d'entrée
            If compt Is Nothing Then Throw New ArgumentNullException("compt")


            ' création des paramètres 
            Dim params(2) As SqlParameter
            ' Dim params(2) declares three elements: the id and the two bounds of the period.
            params(0) = New SqlParameter("@CdCompteAnalytique", SqlDbType.Int)
            params(1) = New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            params(2) = New SqlParameter("@DtFinValidite", SqlDbType.DateTime)

            'creation de l'instance du datawoker 
            Dim wkrIS = InterServicesDataWorker.NewInstance

            ' association des valeurs aux paramètres
            ' Note : utiliser la méthode utilitaire FillParameter du Worker pour
            ' une meilleure sécurité et compatibilité avec les bases de données NULL
            params(0).Value = SqlServerWorker.FillParameter(compt.IdCompteAnalytique)
            params(1).Value = SqlServerWorker.FillParameter(compt.DateDebutValidite)
            params(2).Value = SqlServerWorker.FillParameter(compt.DateFinValidite)

            'obtention du datarow et controle du resultat
            result = CInt(wkrIS.ExecuteScalar(CommandType.StoredProcedure,
                         "dbo.sp_getIncoherent_FAC_COMPTE_ANALYTIQUE",
                         params))

            ' Any positive count means an inconsistency was found.
            Return (result > 0) ' si result>0 == true
        End Function

#Region " Pattern Alimentation 'Synchronisation' Dictionnaire "
        ''' <summary>
        ''' Dictionnaire statique interne : contient les instances des comptes analytiques utilisés dans
        ''' cette application afin de ne pas les recharger inutilement en base de données 
        ''' </summary>
        Private Shared _DicCompte As CompteAnalytiqueDictionary

        ''' <summary>
        ''' Propriété silencieuse protégéee renvoyant le dictionnaire en instanciant
        ''' celui-ci à la première utilisation
        ''' </summary>
        ''' <value>Dictionnaire de comptes analytiques</value>
        ''' <remarks></remarks>
        Private Shared ReadOnly Property Dictionary As CompteAnalytiqueDictionary
            Get
                ' The dictionary is created on first use, and again after ResetDictionary has
                ' cleared it.
                If _DicCompte Is Nothing Then
                    _DicCompte = New CompteAnalytiqueDictionary
                End If

                Return _DicCompte
            End Get

        End Property


        ''' <summary>
        ''' Retourne une NOUVELLE instance THEORIQUEMENT modifiable d'un compte analytique à partir 
        ''' de son code. Le compte est chargé à partir du cache si il existe, 
        ''' depuis la fois la base de données sinon
        ''' </summary>
        ''' <param name="idCompteAnalytique">identifiant du compte analytique à retourner</param>
        ''' <returns>Instance du compte analytique si il existe, Nothing sinon</returns>
        ''' <remarks></remarks>
        Public Shared Function GetCompteAnalytique(ByVal idCompteAnalytique As Integer) As CompteAnalytique
            ' The cached instance itself is returned, so every caller shares the same object.
            ' Changes made through one reference are seen by all until the cache is reset.
            Dim ret As CompteAnalytique

            ' Vérifier si le compte existe
            If CompteAnalytique.Dictionary.ContainsKey(idCompteAnalytique) Then
                ' Si le compte existe, le retourner depuis le cache
                ret = CompteAnalytique.Dictionary(idCompteAnalytique)
            Else
                ' Si le compte n'existe pas, tenter de l'ajouter (en vérifiant s'il existe
                ' bien et en le rechargeant depuis la base de données le cas échéant)
                CompteAnalytique.UpdateDictionary(idCompteAnalytique)

                ' Retourner le compte s'il existe toujours à ce stade
                ret = If(CompteAnalytique.Dictionary.ContainsKey(idCompteAnalytique),
                         CompteAnalytique.Dictionary(idCompteAnalytique),
                         Nothing)

            End If

            ' Nothing is returned when the account is neither cached nor found in the database.
            Return ret

        End Function

        ''' <summary>
        ''' Retourne une valeur True ou False indiquant si le compte analytique avec l'identifiant passé
        ''' en paramètre existe dans le cache. Cette fonction vérifie également l'existence de la valeur
        ''' en base de données si elle n'était pas présente en cache
        ''' </summary>
        ''' <param name="idCompteAnalytique">Identifiant du compte analytique testé</param>
        ''' <returns>Valeur indiquant si le compte analytique existe</returns>
        ''' <remarks></remarks>
        Public Shared Function CompteAnalytiqueExists(ByVal idCompteAnalytique As Integer) As Boolean
            Dim exists As Boolean

            ' Vérifier si le compte analytique existe dans le cache
            If CompteAnalytique.Dictionary.ContainsKey(idCompteAnalytique) Then
                ' A cached account is reported as existing without checking the database again.
                exists = True
            Else
                ' Sinon, lancer une tentative de raffraichissement du dictionnaire et
                ' renvoyer la valeur sous-jacente renvoyée
                CompteAnalytique.UpdateDictionary(idCompteAnalytique)
                ' An id that is not found is never cached, so each later call for it queries the
                ' database again.
                exists = CompteAnalytique.Dictionary.ContainsKey(idCompteAnalytique)
            End If

            Return exists

        End Function

        ''' <summary>
        ''' Méthode partagée silencieuse vérifiant si le compte analytique passé en paramètre est présent
        ''' en base de données et alimentant ou mettant à jour le cache suivant la situation
        ''' </summary>
        ''' <param name="idCompteAnalytique">Identifiant du compte analytique à tester/mettre à jour</param>
        ''' <remarks></remarks>
        Private Shared Sub UpdateDictionary(ByVal idCompteAnalytique As Integer)
            ' Charger le compte auprès de la base de données
            Dim compte As CompteAnalytique = CompteAnalytique.Load(idCompteAnalytique)

            ' Ajouter le compte au cache si présent
            If compte IsNot Nothing Then
                ' Dictionary.Add throws on a duplicate key. Both callers call this method only
                ' after ContainsKey has returned False.
                CompteAnalytique.Dictionary.Add(idCompteAnalytique, compte)
            End If
        End Sub

        ''' <summary>
        ''' Vide l'ensemble du cache contenant les comptes analytiques chargés
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub ResetDictionary()
            ' The next access creates an empty dictionary. Instances already handed out keep their
            ' state but are no longer shared with later lookups.
            CompteAnalytique._DicCompte = Nothing
        End Sub

        ''' <summary>
        ''' Enlève l'instance de type CompteAnalytique de l'identifiant passé en paramètre 
        ''' du cache
        ''' </summary>
        ''' <param name="idCompteAnalytique">Identifiant du compte analytique à retirer du cache</param>
        ''' <remarks></remarks>
        Private Shared Sub ResetDictionary(ByVal idCompteAnalytique As Integer)

            ' Vider l'objet 
            If (_DicCompte IsNot Nothing) Then
                ' This does nothing when the cache has never been created or the id is not in it.
                If _DicCompte.ContainsKey(idCompteAnalytique) Then
                    ' Supprimer le compte du cache
                    _DicCompte.Remove(idCompteAnalytique)
                End If
            End If

        End Sub
#End Region

#End Region

#Region "Class Interne Dictionnaire"
        ''' <summary>
        ''' Dictionnaire strongly-typed de CompteAnalytique
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class CompteAnalytiqueDictionary
            Inherits Dictionary(Of Integer, CompteAnalytique)

            ''' <summary>
            ''' This is a plain dictionary keyed by IdCompteAnalytique.
            ''' </summary>
            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal queryResult As System.Collections.Generic.IEnumerable(Of CompteAnalytique))
                MyBase.New()

                ' Dictionary.Add throws ArgumentException if queryResult holds two accounts with
                ' the same id.
                For Each item As CompteAnalytique In queryResult
                    Me.Add(item.IdCompteAnalytique, item)
                Next
            End Sub

#Region " Constructeurs / Désérialisation "

            ''' <summary>
            ''' The Dictionary base class needs this constructor to restore its content during
            ''' binary deserialization.
            ''' </summary>
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <System.Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

#End Region
        End Class
#End Region

    End Class

End Namespace
