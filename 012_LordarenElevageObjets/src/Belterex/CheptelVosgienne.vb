' Represents a Vosgienne cheptel as a Tiers entity. It is built from one stored-procedure row and
' looks up its current détenteur when needed. Load goes through ReadData, which keeps only rows
' whose TypeTiers is 16, and then through the row constructor. Its FillEntityFromDataRow sets the
' détenteur country to "FR" and clears the lazily loaded fields. The label properties call
' Detenteur.Load on every read, while the mail and billing address go through DetenteurActuel,
' which caches its result behind a loaded flag. The custom serializer carries that flag and the
' cached objects, so a restored instance keeps its cache state.
#Region " Imports "

Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security

Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports Lordaren.Bellemex.Objets
Imports Lordaren.InterServices.Objets

#End Region

Namespace Belterex

    <Serializable()> Public Class CheptelVosgienne

        Inherits Tiers

        Implements ICopyable(Of CheptelVosgienne)

#Region " Champs "

#Region " Attributs BD "

        ''' <summary>
        ''' FillEntityFromDataRow always sets this to "FR". Every détenteur lookup, and
        ''' NumeroDetenteurActuelComplet, combines it with NumeroDetenteurActuel.
        ''' </summary>
        Private _PaysDetenteurActuel As String

#End Region ' Attributs BD

#Region " Variables de travail "

#Region " Evènements retardés "

        ' Période de conduite du cheptel
        Private _Loaded_CheptConduite As Boolean
        ''' <summary>
        ''' Paired with its loaded flag: FillEntityFromDataRow resets both, and the custom
        ''' serializer writes and reads both together.
        ''' </summary>
        Private _CheptConduite As PeriodeConduiteCheptelVosgienneCollection

        ' Détenteur actuel du cheptel
        Private _Loaded_DetenteurActuel As Boolean
        ''' <summary>
        ''' Cache behind _Loaded_DetenteurActuel. A value of Nothing with the flag set means the
        ''' lookup already ran and found no détenteur.
        ''' </summary>
        Private _DetenteurActuel As DetenteurVosgienne

#End Region ' Evènements retardés

#End Region ' Variables de travail

#End Region ' Champs

#Region " Constructeurs "

        ''' <summary>
        ''' Protected, so instances normally come from Load, which only passes rows that ReadData
        ''' accepted.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region ' Constructeurs

#Region " ISerializable "

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region ' ISerializable

#Region "SRL: sérialisation/désérialisation"

        ''' <summary>
        ''' Writes the base data first, then the country and the two flag/cache pairs.
        ''' InternalDeserializeOwnedData must read them in exactly this order and with matching
        ''' types, or every later field would be misread.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(Me._PaysDetenteurActuel)
            writer.Write(Me._Loaded_CheptConduite)
            writer.WriteObject(Me._CheptConduite)
            writer.Write(Me._Loaded_DetenteurActuel)
            writer.WriteObject(Me._DetenteurActuel)
        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData. Restoring each flag with its cache lets a
        ''' deserialized instance skip looking up a détenteur that was already fetched.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._PaysDetenteurActuel = .ReadOptimizedString
                Me._Loaded_CheptConduite = .ReadBoolean()
                Me._CheptConduite = DirectCast(.ReadObject, PeriodeConduiteCheptelVosgienneCollection)
                Me._Loaded_DetenteurActuel = .ReadBoolean()
                Me._DetenteurActuel = DirectCast(.ReadObject, DetenteurVosgienne)
            End With
        End Sub

#End Region

#Region " CopyCore: clone profond de l'entité métier "

        ''' <summary>
        ''' Returns the base deep copy typed as CheptelVosgienne; Shadows hides the base Copy so
        ''' callers on this type get the specific return type.
        ''' </summary>
        Public Shadows Function Copy() As CheptelVosgienne Implements ICopyable(Of CheptelVosgienne).Copy
            Return DirectCast(MyBase.CopyCore(), CheptelVosgienne)
        End Function

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Libellé de l'entité métier
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Cheptel OS Vosgienne"
            End Get
        End Property

        ''' <summary>
        ''' Les champs suivants provenant des sources de données héritées doivent être affectés par cette méthode:<br/>
        ''' _PaysDetenteurActuel &lt;- Pays du détenteur actuel sous le format "FR"<br />
        ''' </summary>
        ''' <param name="dRow"></param>
        ''' <param name="rowPosition"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            ' Traitement standard
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
            ' _PaysDetenteurActuel 
            _PaysDetenteurActuel = "FR"

            ' Période de conduite
            _Loaded_CheptConduite = False
            ' Resetting each flag together with its cache makes the next access load the data
            ' again, so a refill from a reloaded row does not keep the détenteur found for the
            ' previous row.
            _CheptConduite = Nothing

            ' Détenteur actuel
            _Loaded_DetenteurActuel = False
            _DetenteurActuel = Nothing

        End Sub

        ' Recharge la DataRow alimentant l'instance
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reloads through ReadData with the current NumeroCheptel. A reload therefore
                ' yields Nothing when the row no longer exists or its TypeTiers is no longer 16.
                Return ReadData(NumeroCheptel)
            End Get
        End Property

        ''' <summary>
        ''' Libelle complet "FR XXXXX - Nom commune CP (Date début activite - Date fin activite)"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property LibelleTiersComplet() As String
            Get
                ' On pourrait aussi utiliser le WS pour récupérer le détenteur à une date donnée, revient plus cher
                Dim det As Detenteur = Detenteur.Load(_PaysDetenteurActuel, Me.NumeroDetenteurActuel)

                ' Date.MinValue in DateFinActivite stands for an open activity, and the label then
                ' ends with "(start- Pas de fin)" instead of "(start-end)". The det?. accesses
                ' keep a missing détenteur from throwing; its name and commune are then passed as
                ' Nothing.
                If Me.DateFinActivite = Date.MinValue Then
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} [FR {1}] - {2} {3} ({4}- Pas de fin)", _
                            Me.FormattedNumeroTiers, Me.NumeroDetenteurActuel, det?.NomComplet, det?.Commune, Me.DateDebutActivite.ToShortDateString)
                Else
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} [FR {1}] - {2} {3} ({4}-{5})", _
                            Me.FormattedNumeroTiers, Me.NumeroDetenteurActuel, det?.NomComplet, det?.Commune, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Libelle numero detenteur seul "FR 0420881A"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property LibelleNumeroDetenteurSeul() As String
            Get
                ' The "FR" prefix is written literally here rather than taken from
                ' _PaysDetenteurActuel.
                Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("FR {0}", NumeroDetenteurActuel)
            End Get
        End Property

        ''' <summary>
        ''' Libelle numero detenteur et date "FR 0420881A (Date début activite - Date fin activite)"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property LibelleNumeroDetenteurDate() As String
            Get
                ' Same open-end rule as LibelleTiersComplet, but this label needs no détenteur
                ' lookup.
                If Me.DateFinActivite = Date.MinValue Then
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("FR {0} ({1}- Pas de fin)", Me.NumeroDetenteurActuel, Me.DateDebutActivite.ToShortDateString)
                Else
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("FR {0} ({1}-{2})", Me.NumeroDetenteurActuel, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Libelle numero detenteur et nom detenteur "FR 0610111X - Nom du détenteur"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property LibelleNumeroDetenteurNom() As String
            Get
                ' Detenteur.Load runs on every read of this property, unlike DetenteurActuel,
                ' which caches its result.
                Dim det As Detenteur = Detenteur.Load(_PaysDetenteurActuel, NumeroDetenteurActuel)
                Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("FR {0} - {1}", Me.NumeroDetenteurActuel, det?.NomComplet)
            End Get
        End Property

        ''' <summary>
        ''' Libelle numero detenteur nom detenteur et date: FR 0610111X - Nom du détenteur (Date début activite - Date fin activite)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property LibelleNumeroDetenteurNomDate() As String
            Get
                Dim det As Detenteur = Detenteur.Load(_PaysDetenteurActuel, NumeroDetenteurActuel)
                If Me.DateFinActivite = Date.MinValue Then
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("FR {0} - {1} ({2}- Pas de fin)", _
                            Me.NumeroDetenteurActuel, det?.NomComplet, Me.DateDebutActivite.ToShortDateString)
                Else
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("FR {0} - {1} ({2}-{3})", _
                            Me.NumeroDetenteurActuel, det?.NomComplet, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Libelle de la denomination seulement "EARL des accacias - M. XXXXXX"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property LibelleDenominationSeul() As String
            Get
                Dim det As Detenteur = Detenteur.Load(_PaysDetenteurActuel, NumeroDetenteurActuel)
                ' Returns an empty string when no détenteur is found, whereas the other labels
                ' pass Nothing into their format.
                If det Is Nothing Then
                    Return String.Empty
                End If
                Return det.NomComplet
            End Get
        End Property

        ''' <summary>
        ''' Libelle de la denomination et date "EARL des accacias - M. XXXXXX (Date début activite - Date fin activite)"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property LibelleDenominationDate() As String
            Get
                Dim det As Detenteur = Detenteur.Load(_PaysDetenteurActuel, NumeroDetenteurActuel)

                ' An open activity (DateFinActivite = Date.MinValue) is shown as "(start- Pas de
                ' fin)" after the détenteur name.
                If Me.DateFinActivite = Date.MinValue Then
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} ({1}- Pas de fin)", det?.NomComplet, Me.DateDebutActivite.ToShortDateString)
                Else
                    Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} ({1}-{2})", det?.NomComplet, Me.DateDebutActivite.ToShortDateString, Me.DateFinActivite.ToShortDateString)
                End If
            End Get
        End Property

        Protected Overrides Function GiveNomAgentCL() As String
            Return MyBase.GiveNomAgentCL()
        End Function

        ''' <summary>
        ''' Prefers the cheptel valid today. If Cheptel.Load finds none for Date.Now, it falls back
        ''' to the overload without a date and returns whatever that second load gives.
        ''' </summary>
        Protected Overrides Function GiveTiersActuel() As Tiers
            ' On essaie de charger le cheptel actuel à la date du jour
            Dim Cheptel As Cheptel = Cheptel.Load(Me.NumeroCheptel, Date.Now)
            If Cheptel Is Nothing Then
                Cheptel = Cheptel.Load(Me.NumeroCheptel)
            End If
            Return Cheptel
        End Function

        ''' <summary>
        ''' La source officiel de l'adresse de Courrier est l'interface
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub LoadAdresseCourrier()
            ' Setting this instance as the mail address source must come before the base load,
            ' which then works from it.
            MyBase.SetAdresseCourrier(Me)
            MyBase.LoadAdresseCourrier()
        End Sub

        Protected Overrides Sub LoadAdresseFacturation()
            ' Reading DetenteurActuel may trigger its lazy lookup. With no détenteur, no billing
            ' address is set before the base load runs.
            If DetenteurActuel IsNot Nothing Then
                MyBase.SetAdresseFacturation(DetenteurActuel.ToAdresse)
            End If
            MyBase.LoadAdresseFacturation()
        End Sub

        Protected Overrides Sub LoadInfoCheptel()
            ' RAZ puis alimentation
            MyBase.SetInfoCheptel(Nothing)
            MyBase.LoadInfoCheptel()
        End Sub

#Region " -- ICheptelInfo: Cheptel OS Vosgienne "

        Public Shadows ReadOnly Property InfoCheptel() As InfoCheptel
            Get
                ' Narrows the base InfoCheptel to the InfoCheptel type; DirectCast throws if the
                ' base holds an incompatible object.
                Return DirectCast(MyBase.InfoCheptel, InfoCheptel)
            End Get
        End Property

        Public Shadows ReadOnly Property Mail() As String
            Get
                ' Every read also pushes the value to the base through SetMail, keeping the stored
                ' mail in step with the cached détenteur. With no détenteur, both become empty.
                If Me.DetenteurActuel Is Nothing Then
                    Me.SetMail(String.Empty)
                    Return String.Empty
                Else
                    Me.SetMail(Me.DetenteurActuel.Mail)
                    Return Me.DetenteurActuel.Mail
                End If
            End Get
        End Property


#End Region

        Public Shadows ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                ' Builds a new IdentifiantCheptel from NumeroTiers on each read; ReadData and
                ' GiveTiersActuel use it as the lookup key.
                Return New IdentifiantCheptel(NumeroTiers)
            End Get
        End Property

        ''' <summary>
        ''' Pays du détenteur au format Iso 2 caractères: "FR"
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PaysDetenteurActuel() As String
            Get
                Return Me._PaysDetenteurActuel
            End Get
        End Property

        ''' <summary>
        ''' Numéro à 8 caractère sans le pays du détenteur = 'NumeroTiers
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumeroDetenteurActuel() As String
            Get
                ' Taken straight from NumeroTiers; the country is kept separately in
                ' _PaysDetenteurActuel.
                Return NumeroTiers.NumeroDetenteur
            End Get
        End Property

        ''' <summary>
        ''' concatene pays et numero de detenteur
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property NumeroDetenteurActuelComplet() As String
            Get
                ' Joins with a single space; for example, "FR" and "12345678" give "FR 12345678".
                Return Me._PaysDetenteurActuel & " " & Me.NumeroDetenteurActuel
            End Get
        End Property

        Public ReadOnly Property DetenteurActuel() As DetenteurVosgienne
            Get
                If Not _Loaded_DetenteurActuel Then
                    Me._DetenteurActuel = DetenteurVosgienne.Load(Me._PaysDetenteurActuel, NumeroDetenteurActuel)
                    ' maj du mail du cheptel
                    If Me._DetenteurActuel IsNot Nothing Then
                        Me.SetMail(Me._DetenteurActuel.Mail)
                    End If
                    ' The flag is set even when the load returned Nothing, so a missing détenteur
                    ' is searched for only once, until FillEntityFromDataRow resets the flag.
                    Me._Loaded_DetenteurActuel = True
                End If
                Return Me._DetenteurActuel
            End Get
        End Property

        Public Shadows ReadOnly Property EntrepriseBellemex As EntrepriseBellemex
            Get
                Return MyBase.EntrepriseBellemex
            End Get
        End Property

        Public ReadOnly Property InfoCheptelCategorie As String
            Get
                ' Returns an empty string instead of Nothing when no InfoCheptel is available.
                If Me.InfoCheptel IsNot Nothing Then
                    Return Me.InfoCheptel.Categorie
                End If
                Return String.Empty
            End Get
        End Property

#End Region

#Region " Accès aux données "

        ''' <summary>
        ''' Returns Nothing for a null identifier, for a missing row and for a rejected row, so only
        ''' matching rows reach the constructor. Both Load and ReloadDataRow rely on this filter.
        ''' </summary>
        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel) As DataRow
            If numeroCheptel Is Nothing Then
                Return Nothing
            End If

            Dim dRow As DataRow = BelterexDataWorker.NewInstance.GetDataRow( _
                CommandType.StoredProcedure, "belterex.sp_get_V_RVG_CheptelAsTiers", _
                New SqlParameter("@NumeroTiers", numeroCheptel.Numero))
            If dRow Is Nothing Then
                Return Nothing
            End If

            ' CInt needs TypeTiers to hold a value. Any value other than 16 is rejected in the
            ' same way as a missing row.
            If CInt(dRow("TypeTiers")) = 16 Then
                Return dRow
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Unlike ReadData, a null identifier here raises an exception. A missing or rejected row
        ''' gives Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As CheptelVosgienne
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException(NameOf(numeroCheptel))

            Dim dRow As DataRow = ReadData(numeroCheptel)

            If dRow IsNot Nothing Then
                Return New CheptelVosgienne(dRow, 1)
            End If

            Return Nothing
        End Function

#End Region

    End Class ' CheptelVosgienne

    ''' <summary>
    ''' Collection de CheptelVosgienne
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public NotInheritable Class CheptelVosgienneCollection

        Inherits BaseDataEntityCollection(Of CheptelVosgienne)

#Region "constructeurs"

        ''' <summary>
        ''' The private constructors force callers to create collections through NewInstance.
        ''' </summary>
        Private Sub New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, _
            ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " ISerializable "

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "méthodes de création"
        Public Shared Shadows Function NewInstance() As CheptelVosgienneCollection
            Return New CheptelVosgienneCollection
        End Function

        ''' <summary>
        ''' Starts from an empty collection and fills it from the query result through the base
        ''' InitializeCollection.
        ''' </summary>
        Public Shared Shadows Function NewInstance( _
            ByVal queryResult As IEnumerable(Of CheptelVosgienne)) As CheptelVosgienneCollection
            Dim result As CheptelVosgienneCollection = CheptelVosgienneCollection.NewInstance
            result.InitializeCollection(queryResult)

            Return result
        End Function


#End Region

    End Class

End Namespace 'CheptelVosgienne
