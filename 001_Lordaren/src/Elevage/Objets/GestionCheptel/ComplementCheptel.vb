Option Explicit On
Option Strict On
Option Infer Off

#Region " Imports "
Imports Microsoft.Data.SqlClient
Imports GallaTor.Extensions
Imports GallaTor.Extensions.Runtime.Serialization
Imports GallaTor.Objets.Core.Extensions
Imports Lordaren.Core.Objets.Extensions
Imports Lordaren.Core.Objets.Ihm.Extensions
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Data.Extensions
Imports Lordaren.Elevage.Objets.Belterex
#End Region

Namespace Elevage.Objets.GestionCheptel

    ''' <summary>
    ''' Complément d'information pour un cheptel.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ComplementCheptel
        Inherits EdeLordarenUpdatableDataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of ComplementCheptel)

#Region " Attributs "
        ''' <summary>
        ''' The end date uses Date.MinValue to mean "no end date", and the record then counts as
        ''' active. The start date uses the same value to mean "not entered", which OnValidating
        ''' rejects.
        ''' </summary>
        Private _Cheptel As Cheptel
        Private _TypeComplement As TypeComplementCheptel
        Private _DtDebutValidite As Date
        Private _DtFinValidite As Date
        Private _Observations As String
#End Region

#Region " Interfaces "
#Region " Constructeurs "
        ''' <summary>
        ''' Crée une nouvelle complément de cheptel
        ''' </summary>
        ''' <remarks>
        ''' Cette usine est utilisée pour initialiser une nouvelle complément de cheptel.
        ''' </remarks>
        Public Sub New()
            ' Both constructors pass the same four authorisation rules in the same order. A change
            ' to one must be copied to the other, or new and loaded records will behave
            ' differently.
            MyBase.New(Lordaren.Core.Objets.RegleAutorisationEntite.Duplicable, _
                       Lordaren.Core.Objets.RegleAutorisationEntite.Modifiable, _
                       Lordaren.Core.Objets.RegleAutorisationEntite.Modifiable, _
                       Lordaren.Core.Objets.RegleAutorisationEntite.Modifiable)

        End Sub

        ''' <summary>
        ''' Crée et charge un complément de cheptel depuis une ligne de données.
        ''' </summary>
        ''' <param name="dRow">La ligne de données contenant les informations initiales.</param>
        ''' <param name="rowPosition">La position de cette ligne de données par rapport à la source de données initiale.</param>
        ''' <remarks>
        ''' Cette usine est utilisée pour le chargement d'un complément de cheptel existant depuis la base de données.
        ''' </remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' The data row and its position go to the base constructor along with the same rules
            ' as a new record.
            MyBase.New(Lordaren.Core.Objets.RegleAutorisationEntite.Duplicable, _
                       Lordaren.Core.Objets.RegleAutorisationEntite.Modifiable, _
                       Lordaren.Core.Objets.RegleAutorisationEntite.Modifiable, _
                       Lordaren.Core.Objets.RegleAutorisationEntite.Modifiable, dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Crée et charge un complément de cheptel depuis des informations de sérialisation.
        ''' </summary>
        ''' <param name="info">Information de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' All field state comes from the base class's deserialisation. This class reads
            ' nothing extra here.
            MyBase.New(info, context)

        End Sub
#End Region

#Region " Sérialisation "
        ''' <summary>
        ''' Renvoie les données nécessaires à la sérialisation du membre.
        ''' </summary>
        ''' <param name="info">Les informations de sérialisation.</param>
        ''' <param name="context">Le contexte de sérialisation.</param>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' No field of this class is added to the SerializationInfo. The record's own data
            ' travels only through InternalSerializeOwnedData.
            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Renvoie les données nécessaires à la sérialisation performante du membre.
        ''' </summary>
        ''' <param name="writer">Le sérialiseur.</param>
        ''' <param name="context">Le contexte de sérialisation.</param>
        ''' <exception cref="System.ArgumentNullException">
        ''' Si <paramref name="writer"/> est à <c>null</c>.
        ''' </exception>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The write order must match the read order in InternalDeserializeOwnedData exactly.
            ' Adding, removing or reordering a field on one side only corrupts every value read
            ' after it.
            writer.WriteObject(Me._Cheptel)
            writer.WriteObject(Me._TypeComplement)
            writer.WriteOptimized(Me._DtDebutValidite)
            writer.WriteOptimized(Me._DtFinValidite)
            writer.WriteOptimized(Me._Observations)

        End Sub

        ''' <summary>
        ''' Charge les données nécessaires à la dé-sérialisation performante du membre.
        ''' </summary>
        ''' <param name="reader">Le dé-sérialiseur.</param>
        ''' <param name="context">Le contexte de dé-sérialisation.</param>
        ''' <exception cref="System.ArgumentNullException">
        ''' Si <paramref name="reader"/> est à <c>null</c>.
        ''' </exception>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' The read order mirrors InternalSerializeOwnedData: herd, type, start date, end date,
            ' observations.
            With reader
                Me._Cheptel = DirectCast(.ReadObject(), Cheptel)
                Me._TypeComplement = DirectCast(.ReadObject(), TypeComplementCheptel)
                Me._DtDebutValidite = .ReadOptimizedDateTime()
                Me._DtFinValidite = .ReadOptimizedDateTime()
                Me._Observations = .ReadOptimizedString()
            End With
        End Sub

        ''' <summary>
        ''' Effectue une copie de ce membre.
        ''' </summary>
        ''' <returns>Un nouveau complément de cheptel.</returns>
        ''' <remarks>
        ''' Cette méthode délègue l'opération à la méthode <see cref="CopyCore"/>.
        ''' </remarks>
        Public Shadows Function Copy() As ComplementCheptel Implements GallaTor.Objets.Core.ICopyable(Of ComplementCheptel).Copy
            ' This gives ICopyable a strongly typed result. The cast throws InvalidCastException
            ' if CopyCore ever returns another type.
            Return DirectCast(Me.CopyCore(), ComplementCheptel)

        End Function
#End Region

#Region " Rechargement "
        ''' <summary>
        ''' La ligne de données à utiliser pour recharger les données depuis la source de données externes.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' A reload reads the row again by the record's current id, through the same
                ' procedure used by Load(idCompl).
                Return ReadData(Me.IdComplement)
            End Get
        End Property

        ''' <summary>
        ''' Recharge les informations depuis la source de données externe.
        ''' </summary>
        ''' <param name="dRow">La ligne de la table contenant les informations à charger.</param>
        ''' <param name="rowPosition">La position de cette ligne de données par rapport à la source de données initiale.</param>
        ''' <exception cref="System.ArgumentNullException">
        ''' Si <paramref name="dRow"/> est à une référence <c>Nothing</c>.
        ''' </exception>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' Chargement standard
            MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdComplement")))
            ' The herd is always rebuilt with the French country code, whatever the row holds, and
            ' only the herd number is read from the row.
            Me._Cheptel = Cheptel.Load(New IdentifiantCheptel(Cheptel.CodePays_FR, dRow("Cheptel").ToString()))
            ' The type is identified by the pair of type code and issuing body code, so both
            ' columns are needed to find it.
            Me._TypeComplement = TypeComplementCheptel.Load(dRow("CdTypeComplement").ToString(), dRow("CdOrganisme").ToString())
            Me._DtDebutValidite = CDate(dRow("DtDebutValidite"))
            ' A NULL end date becomes Date.MinValue, the open-ended marker that EstActif and
            ' validation rely on.
            Me._DtFinValidite = If(dRow.IsNull("DtFinValidite"), Date.MinValue, CDate(dRow("DtFinValidite")))
            ' A NULL becomes an empty string, and stored text is trimmed. A loaded record
            ' therefore never holds Nothing here, although the Observations setter can still
            ' assign it.
            Me._Observations = If(dRow.IsNull("Observations"), String.Empty, dRow("Observations").ToString().Trim())

            ' Traitement post-initialisation 
            MyBase.Organisme = If(Me._TypeComplement Is Nothing OrElse Me._TypeComplement.Organisme Is Nothing, Nothing, Me._TypeComplement.Organisme)

        End Sub
#End Region

#Region " Validation "
        ''' <summary>
        ''' Valide les informations de ce complément de cheptel.
        ''' </summary>
        ''' <param name="e">Les informations liées à l'événement de validation.</param>
        ''' <exception cref="System.ArgumentNullException">
        ''' Si <paramref name="e"/> est à <c>null</c> (<c>Nothing</c> en Visual Basic).
        ''' </exception>
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            ' The checks run in this order and only the first failure is reported. The overlap
            ' query runs last, so the database is asked only once herd, type and dates are all
            ' present and consistent.
            If (Me._Cheptel Is Nothing) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le cheptel de ce complément est obligatoire !")
                e.Validated = False
            ElseIf (Me._TypeComplement Is Nothing) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de complément est obligatoire !")
                e.Validated = False
            ElseIf (Me._DtDebutValidite = Date.MinValue) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité de ce complément est obligatoire !")
                e.Validated = False
            ElseIf (Me._DtFinValidite <> Date.MinValue AndAlso Me._DtFinValidite <= Me._DtDebutValidite) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité de ce complément ne peut être inférieure ou égale à la date de début de validité !")
                e.Validated = False
            ElseIf EstChevauchement(Me) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de ce complément est incompatible avec les autres périodes de ce type de complément !")
                e.Validated = False
            End If

        End Sub
#End Region
#End Region

#Region " Propriétés "
        ''' <summary>
        ''' L'identité de cette complément de cheptel dans un message utilisateur.
        ''' </summary>
        ''' <value>L'identité de cette complément de cheptel.</value>
        ''' <returns>Une <see cref="System.String"/> contenant l'identité de cette complément de cheptel.</returns>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The identity shown to users is the numeric id, so every record not yet saved
                ' shows whatever value the key holds before saving.
                Return Me.IdComplement.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' Le type de l'entité métier.
        ''' </summary>
        ''' <value>La valeur de cette propriété est constante.</value>
        ''' <returns>Une <see cref="System.String"/> contenant <c>"Complément d'information pour un cheptel"</c>.</returns>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Complément d'information pour un cheptel"
            End Get
        End Property

        ''' <summary>
        ''' Identifiant du complement
        ''' </summary>
        Public ReadOnly Property IdComplement() As Integer
            Get
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Identifiant du cheptel
        ''' </summary>
        Public Property NumeroCheptel() As IdentifiantCheptel
            Get
                ' This returns Nothing when no herd is attached.
                Return Me._Cheptel?.NumeroCheptel
            End Get
            Set(ByVal value As IdentifiantCheptel)
                ' Herd numbers are compared with Object.Equals, so the herd is reloaded only when
                ' the number really changes.
                If Not Object.Equals(Me._Cheptel?.NumeroCheptel, value) Then
                    MyBase.OnPropertyChanging("NumeroCheptel", "Cheptel")
                    ' The herd object is replaced by a fresh load, so anything held on the
                    ' previous instance is dropped.
                    Me._Cheptel = Cheptel.Load(value)
                    MyBase.OnPropertyChanged("NumeroCheptel", "Cheptel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Le cheptel de cette complément. Cette propriété est liée à <c>NumeroCheptel</c>.
        ''' </summary>
        Public Property Cheptel() As Cheptel
            Get
                Return Me._Cheptel
            End Get
            Set(ByVal value As Cheptel)
                If Not Object.Equals(Me._Cheptel, value) Then
                    ' Both property names are raised because NumeroCheptel is derived from the
                    ' same field.
                    MyBase.OnPropertyChanging("NumeroCheptel", "Cheptel")
                    Me._Cheptel = value
                    MyBase.OnPropertyChanged("NumeroCheptel", "Cheptel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Le code de l'organisme source de l'entité métier.
        ''' </summary>
        ''' <value>Le code de l'organisme source de l'entité métier.</value>
        ''' <returns>Une <see cref="System.String"/> contenant le code de l'organisme source de l'entité métier.</returns>
        Public Shadows ReadOnly Property CodeOrganisme() As String
            Get
                ' This is read-only here. The value changes only as a side effect of loading or of
                ' setting TypeComplement.
                Return MyBase.CodeOrganisme
            End Get
        End Property

        ''' <summary>
        ''' L'organisme source de l'entité métier.
        ''' </summary>
        ''' <value>L'organisme source de l'entité métier.</value>
        ''' <returns>Les informations de l'organisme.</returns>
        Public Shadows ReadOnly Property Organisme() As Lordaren.InterServices.Objets.Organisme
            Get
                ' This is read-only here, for the same reason as CodeOrganisme: the body follows
                ' the type.
                Return MyBase.Organisme
            End Get
        End Property

        ''' <summary>
        ''' Le libellé du type de complement.
        ''' </summary>
        Public ReadOnly Property LibelleTypeComplement() As String
            Get
                ' With no type this gives an empty string rather than Nothing, so bindings and
                ' messages never receive Nothing.
                If Me._TypeComplement IsNot Nothing Then
                    Return Me._TypeComplement.LibelleTypeComplement
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Le code du type de complement.
        ''' </summary>
        Public ReadOnly Property CodeTypeComplement() As String
            Get
                ' With no type this gives an empty string. EstChevauchement sends this value as
                ' the type code.
                If Me._TypeComplement IsNot Nothing Then
                    Return Me._TypeComplement.IdTypeComplement
                Else
                    Return String.Empty
                End If
            End Get
        End Property


        ''' <summary>
        ''' Le type du complement
        ''' </summary>
        Public Property TypeComplement() As TypeComplementCheptel
            Get
                Return Me._TypeComplement
            End Get
            Set(ByVal value As TypeComplementCheptel)
                If Not Object.Equals(Me._TypeComplement, value) Then
                    ' The three names announced here all derive from the single type field.
                    MyBase.OnPropertyChanging("CodeTypeComplement", _
                                              "TypeComplement", _
                                              "LibelleTypeComplement")
                    ' The issuing body is updated before OnPropertyChanged fires, so listeners
                    ' notified of the new type already see the matching body.
                    Me._TypeComplement = value
                    'quand le libellé est changé , on informe que le code et l'organisme ont également changés , car les deux sont liés 
                    MyBase.Organisme = If(Me._TypeComplement Is Nothing OrElse Me._TypeComplement.Organisme Is Nothing, Nothing, Me._TypeComplement.Organisme)
                    MyBase.OnPropertyChanged("CodeTypeComplement", _
                                             "TypeComplement", _
                                             "LibelleTypeComplement")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Dt. debut validation du complement.
        ''' </summary>
        Public Property DateDebutValidite() As Date
            Get
                Return Me._DtDebutValidite
            End Get
            Set(ByVal value As Date)
                ' Change events fire only when the value really differs, so assigning the same
                ' date again raises nothing.
                If Not Object.Equals(Me._DtDebutValidite, value) Then
                    MyBase.OnPropertyChanging("DateDebutValidite")
                    Me._DtDebutValidite = value
                    MyBase.OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Dt. fin validation du complement.
        ''' </summary>
        Public Property DateFinValidite() As Date
            Get
                Return Me._DtFinValidite
            End Get
            Set(ByVal value As Date)
                ' Assigning Date.MinValue removes the end date and makes EstActif return True.
                If Not Object.Equals(Me._DtFinValidite, value) Then
                    MyBase.OnPropertyChanging("DateFinValidite")
                    Me._DtFinValidite = value
                    MyBase.OnPropertyChanged("DateFinValidite")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Observation du complement.
        ''' </summary>
        Public Property Observations() As String
            Get
                Return Me._Observations
            End Get
            Set(ByVal value As String)
                ' Unlike loading, this setter accepts Nothing as given.
                If Not Object.Equals(Me._Observations, value) Then
                    MyBase.OnPropertyChanging("Observations")
                    Me._Observations = value
                    MyBase.OnPropertyChanged("Observations")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Est actif
        ''' </summary>
        Public ReadOnly Property EstActif() As Boolean
            Get
                ' Only the absence of an end date counts here. The start date and the current date
                ' are ignored, so a record with end 31/12 is inactive even on 30/12.
                Return (Me._DtFinValidite = Date.MinValue)
            End Get
        End Property
#End Region

#Region " Méthodes "
#Region " Lecture "
        ''' <summary>
        '''   Lit un enregistrement d'un complément depuis la base de données.
        ''' </summary>
        ''' <param name="idCompl">Identifiant du complement</param>
        ''' <remarks>
        '''   Cette méthode est réservée aux membres de cette classe.
        ''' </remarks>
        ''' <exception cref="GallaTor.Data.DataOperationException">
        ''' Si une erreur survient lors de la lecture de la donnée.
        ''' </exception>
        Private Shared Function ReadData(ByVal idCompl As Int32) As DataRow

            ' Each read uses a new worker instance.
            With EdeDataWorker.NewInstance()
                Return .GetDataRow(CommandType.StoredProcedure, _
                                   "ede.sp_get_CHEP_COMPLEMENTS_Id", _
                                   New SqlParameter("@IdComplement", idCompl))
            End With

        End Function

        ''' <summary>
        ''' Charge un Complément de cheptel depuis son identifiant.
        ''' </summary>
        ''' <param name="idCompl">L'identifiant du complément à charger.</param>
        ''' <returns>Le complément chargée.</returns>
        Public Shared Function Load(ByVal idCompl As Int32) As ComplementCheptel
            Dim dRow As DataRow = ReadData(idCompl)
            ' A missing row gives Nothing rather than an exception. The row position passed is
            ' always 1.
            If dRow IsNot Nothing Then Return New ComplementCheptel(dRow, 1) Else Return Nothing
        End Function

        ''' <summary>
        ''' Charge un Complément de cheptel depuis son informations (cheptel,type,date).
        ''' </summary>
        ''' <param name="chept">cheptel</param>
        ''' <param name="typeCompl">type du cheptel</param>
        ''' <param name="dt">date de validité</param>
        ''' <returns><see>Complement</see> chargée ou <c>Nothing</c>.</returns>
        Public Shared Function Load(ByVal chept As Cheptel, _
                                    ByVal typeCompl As TypeComplementCheptel, _
                                    ByVal dt As Date) As ComplementCheptel
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")
            If (typeCompl Is Nothing) Then Throw New ArgumentNullException("typeCompl")
            ' Date.MinValue is treated as a missing date and rejected as a null argument.
            If (dt = Date.MinValue) Then Throw New ArgumentNullException("dt")

            ' The herd overload only validates its arguments, then searches by herd number.
            Return Load(chept.NumeroCheptel, typeCompl, dt)

        End Function

        ''' <summary>
        ''' Charge un Complément de cheptel depuis son informations (cheptel,type,date).
        ''' </summary>
        ''' <param name="numeroCheptel">numéro cheptel</param>
        ''' <param name="typeCompl">type du cheptel</param>
        ''' <param name="dt">date de validité</param>
        ''' <returns><see>Complement</see> chargée ou <c>Nothing</c>.</returns>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                    ByVal typeCompl As TypeComplementCheptel, _
                                    ByVal dt As Date) As ComplementCheptel
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            If (typeCompl Is Nothing) Then Throw New ArgumentNullException("typeCompl")
            If (dt = Date.MinValue) Then Throw New ArgumentNullException("dt")

            ' The herd is sent as its third-party number, together with the type code, body code
            ' and search date, so the lookup is by key plus date.
            Dim dRow As DataRow = EdeDataWorker.NewInstance() _
               .GetDataRow(CommandType.StoredProcedure, _
                           "ede.sp_get_CHEP_COMPLEMENTS_CheptelOrgaTypeDt", _
                           New SqlParameter("@Cheptel", CType(numeroCheptel, Lordaren.InterServices.Objets.IdentifiantTiers).Numero), _
                           New SqlParameter("@CdOrganisme", typeCompl.CodeOrganisme), _
                           New SqlParameter("@CdTypeComplement", typeCompl.IdTypeComplement), _
                           New SqlParameter("@DtRecherche", dt))
            ' Nothing means no record matched this herd, type and date.
            If dRow IsNot Nothing Then Return New ComplementCheptel(dRow, 1) Else Return Nothing


        End Function

        ''' <summary>
        ''' Détermine le nombre de complément validée pour un cheptel à une date.
        ''' </summary>
        ''' <param name="chept">cheptel à évaluer.</param>
        ''' <param name="typeCompl">type de complément à évaluer.</param>
        ''' <param name="dt">date à évaluer.</param>
        ''' <returns>Un entier 32 bits contenant le nombre de complément validée.</returns>
        Public Shared Function GetCount(ByVal chept As Cheptel, _
                                        ByVal typeCompl As TypeComplementCheptel, _
                                        ByVal dt As Date) As Integer

            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")
            If (typeCompl Is Nothing) Then Throw New ArgumentNullException("typeCompl")
            If (dt = Date.MinValue) Then Throw New ArgumentNullException("dt")

            ' The argument checks repeat those of the number overload, so a herd without a number
            ' fails there instead.
            Return GetCount(chept.NumeroCheptel, typeCompl, dt)

        End Function

        ''' <summary>
        ''' Détermine le nombre de complément validée pour un cheptel à une date.
        ''' </summary>
        ''' <param name="numeroCheptel">cheptel à évaluer.</param>
        ''' <param name="typeCompl">type de complément à évaluer.</param>
        ''' <param name="dt">date à évaluer.</param>
        ''' <returns>Un entier 32 bits contenant le nombre de complément validée.</returns>
        Public Shared Function GetCount(ByVal numeroCheptel As IdentifiantCheptel, _
                                        ByVal typeCompl As TypeComplementCheptel, _
                                        ByVal dt As Date) As Integer

            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            If (typeCompl Is Nothing) Then Throw New ArgumentNullException("typeCompl")
            If (dt = Date.MinValue) Then Throw New ArgumentNullException("dt")

            Dim result As Object = EdeDataWorker.NewInstance() _
               .ExecuteScalar(CommandType.StoredProcedure, _
                              "ede.sp_getCount_CHEP_COMPLEMENTS_CheptelOrgaTypeDt", _
                              New SqlParameter("@Cheptel", CType(numeroCheptel, Lordaren.InterServices.Objets.IdentifiantTiers).Numero), _
                              New SqlParameter("@CdOrganisme", typeCompl.CodeOrganisme), _
                              New SqlParameter("@CdTypeComplement", typeCompl.IdTypeComplement), _
                              New SqlParameter("@DtRecherche", dt))
            ' A missing scalar is read as a count of zero.
            If result IsNot Nothing Then Return DirectCast(result, Int32) Else Return 0
        End Function

        ''' <summary>
        ''' Détermine si un complément est actif a une date donné
        ''' </summary>
        ''' <param name="chept">cheptel à évaluer.</param>
        ''' <param name="typeCompl">type de complément à évaluer.</param>
        ''' <param name="dt">date à évaluer.</param>
        Public Shared Function IsActif(ByVal chept As Cheptel, _
                                       ByVal typeCompl As TypeComplementCheptel, _
                                       ByVal dt As Date) As Boolean

            ' Unlike the EstActif property, this answers for the given date through the database.
            ' Null or MinValue arguments still throw, through GetCount.
            Return GetCount(chept, typeCompl, dt) > 0

        End Function

        ''' <summary>
        '''  Détermine si un complément est actif a une date donné
        ''' </summary>
        ''' <param name="numeroCheptel">cheptel à évaluer.</param>
        ''' <param name="typeCompl">type de complément à évaluer.</param>
        ''' <param name="dt">date à évaluer.</param>
        Public Shared Function IsActif(ByVal numeroCheptel As IdentifiantCheptel, _
                                       ByVal typeCompl As TypeComplementCheptel, _
                                       ByVal dt As Date) As Boolean

            ' True when at least one record of this type covers the date for this herd.
            Return GetCount(numeroCheptel, typeCompl, dt) > 0

        End Function


        ''' <summary>
        '''   Détermine s'il y aune erreur de  chevauchement de date pour ce complément.
        ''' </summary>
        ''' <param name = "compl">
        '''   Le Complément
        ''' </param>
        ''' <returns>
        '''    <c>True</c> s'il y aune erreur de  chevauchement ,
        '''   <c>false</c> dans le cas contraire
        ''' </returns>
        ''' <exception cref = "System.ArgumentNullException">
        '''   <paramref name = "compl"/> est à <c>null</c>.
        ''' </exception>
        Public Shared Function EstChevauchement(ByVal compl As ComplementCheptel) As Boolean
            ' This returns True when the database reports at least one conflicting period for the
            ' same herd, body and type.
            If (compl Is Nothing) Then Throw New ArgumentNullException("compl")

            ' These parameters are declared with explicit SQL types and sizes, unlike the other
            ' queries, which let the value decide the type.
            Dim pIdComplement As New SqlParameter("@IdComplement", SqlDbType.Int)
            Dim pCheptel As New SqlParameter("@Cheptel", SqlDbType.Char, 8)
            Dim pOrganisme As New SqlParameter("@CdOrganisme", SqlDbType.Char, 5)
            Dim pCdTypeComplement As New SqlParameter("@CdTypeComplement", SqlDbType.VarChar, 10)
            Dim pDtDebut As New SqlParameter("@DtDebutValidite", SqlDbType.DateTime)
            Dim pDtFin As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)
            With EdeDataWorker.NewInstance
                ' The record's own id is sent with its key and period, including for a record not
                ' yet saved.
                pIdComplement.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(compl.IdComplement)
                ' A herd is required. Without one, the access to Numero throws
                ' NullReferenceException, and OnValidating calls this only after the herd check.
                pCheptel.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(DirectCast(compl.NumeroCheptel, Lordaren.InterServices.Objets.IdentifiantTiers).Numero)
                pOrganisme.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(compl.CodeOrganisme)
                pCdTypeComplement.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(compl.CodeTypeComplement)
                pDtDebut.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(compl.DateDebutValidite)
                ' An open-ended period is sent as Date.MinValue passed through FillParameter, like
                ' the other values.
                pDtFin.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(compl.DateFinValidite)

                ' Any positive count means overlap. Zero or less means the period fits alongside
                ' the others.
                Return CInt(.ExecuteScalar(CommandType.StoredProcedure, _
                                           "ede.sp_getchevauchement_CHEP_COMPLEMENTS", _
                                           pIdComplement, _
                                           pCheptel, _
                                           pOrganisme, _
                                           pCdTypeComplement, _
                                           pDtDebut, _
                                           pDtFin)) > 0
            End With
        End Function


#End Region
#End Region

    End Class
End Namespace
