' Etablissement is a read-only establishment entity, built from one database row returned by a
' stored procedure. The shared Load functions (by id, SIRET, Numagrit or establishment code) each
' run a lookup and wrap the resulting row in a new instance. FillEntityFromDataRow copies the row
' into the private fields, trimming text and mapping nulls to defaults. The two addresses are
' fetched lazily on first access and cached with a loaded flag. InternalSerializeOwnedData and
' InternalDeserializeOwnedData move every field, plus the cached addresses and their flags, in one
' fixed order that both sides must share.
Option Explicit On
Option Strict On

Namespace Lordaren.Bellemex.Objets

    ''' <summary>
    ''' Classe représentant un établissement.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public NotInheritable Class Etablissement
        Inherits GallaTor.Objets.Core.DataEntity
        Implements IBellemexUpdateInfo

#Region " Champs privés "

        Private _LocId As String
        Private _LocEntId As String
        Private _LocEtabId As String
        Private _LocSiret As String
        Private _LocNumagrit As String
        Private _LocCodeInterne As String
        Private _LocCleRdo As String
        Private _LocTypeEtablissement As String
        Private _TypeEtablissementLibelle As String
        Private _LocCateg As String
        Private _CategLibelle As String
        Private _LocApet As String
        Private _ApetLibelle As String
        ''' <summary>
        ''' Holds the Date default (Date.MinValue) when the creation-date column is null;
        ''' _LocDateCessation below follows the same rule, so callers should test for that value
        ''' rather than Nothing.
        ''' </summary>
        Private _LocDateCreationEtab As Date
        Private _LocDateCessation As Date
        Private _LocMotifCessation As String
        Private _MotifCessationLibelle As String
        Private _LocStatut As String
        Private _StatutLibelle As String
        ''' <summary>
        ''' Filled with CBool and no null check, so a null Actif column makes loading fail rather
        ''' than default to False.
        ''' </summary>
        Private _Actif As Boolean
        Private _LocNotes As String
        Private _LocNotesVal As String
        Private _LocName As String
        Private _LocPhone As String
        Private _LocMobile As String
        Private _LocFax As String
        Private _LocEmail As String
        Private _LocCrDt As Date
        Private _LocCreId As String
        Private _LocUpd As Date
        Private _LocModId As String

#End Region

#Region " Constructeurs "

#Region " Constructeurs par défaut "
        ''' <summary>
        ''' Private, so instances come only from the shared Load functions in this class and from
        ''' deserialization; every one of those functions passes 1 as the row position.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region " Constructeur de sérialisation "

        ''' <summary>
        ''' Constructeur de sérialisation.
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Used by runtime serialization; all state is restored by the base class and by
            ' InternalDeserializeOwnedData, not here.
            MyBase.New(info, context)
        End Sub

#End Region

#End Region

#Region " Méthodes de sérialisation "

        ''' <summary>
        ''' Sérialise les données complémentaires.
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Adds nothing of its own; the establishment fields travel through
            ' InternalSerializeOwnedData instead.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Sérialise les données complémentaires.
        ''' </summary>
        ''' <param name="writer"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            ' Rejects a missing writer before anything is written, so no partial stream is
            ' produced.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' Base data goes first, and InternalDeserializeOwnedData reads it first as well; both
            ' methods must keep this order.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' From here the write order is the stream layout: each write pairs with the read at
            ' the same position in InternalDeserializeOwnedData. Adding, removing or reordering a
            ' field means changing both methods in step, or every later value is read into the
            ' wrong field.
            writer.WriteOptimized(_LocId)
            writer.WriteOptimized(_LocEntId)
            writer.WriteOptimized(_LocEtabId)
            writer.WriteOptimized(_LocSiret)
            writer.WriteOptimized(_LocNumagrit)
            writer.WriteOptimized(_LocCodeInterne)
            writer.WriteOptimized(_LocCleRdo)
            writer.WriteOptimized(_LocTypeEtablissement)
            writer.WriteOptimized(_TypeEtablissementLibelle)
            writer.WriteOptimized(_LocCateg)
            writer.WriteOptimized(_CategLibelle)
            writer.WriteOptimized(_LocApet)
            writer.WriteOptimized(_ApetLibelle)
            ' Dates use the optimized writer and come back through ReadOptimizedDateTime; a null
            ' column stored as Date.MinValue round-trips as that value.
            writer.WriteOptimized(_LocDateCreationEtab)
            writer.WriteOptimized(_LocDateCessation)
            writer.WriteOptimized(_LocMotifCessation)
            writer.WriteOptimized(_MotifCessationLibelle)
            writer.WriteOptimized(_LocStatut)
            writer.WriteOptimized(_StatutLibelle)
            ' The flag uses plain Write, matched by ReadBoolean on the read side.
            writer.Write(_Actif)
            writer.WriteOptimized(_LocNotes)
            writer.WriteOptimized(_LocNotesVal)
            writer.WriteOptimized(_LocName)
            writer.WriteOptimized(_LocPhone)
            writer.WriteOptimized(_LocMobile)
            writer.WriteOptimized(_LocFax)
            writer.WriteOptimized(_LocEmail)
            writer.WriteOptimized(_LocCrDt)
            writer.WriteOptimized(_LocCreId)
            writer.WriteOptimized(_LocUpd)
            writer.WriteOptimized(_LocModId)
            ' Cached addresses travel with their loaded flags. A copy whose address was already
            ' fetched keeps it without calling AdresseBellemex.Load again. One never fetched
            ' arrives as Nothing with False and is loaded on its first access after
            ' deserialization.
            writer.WriteObject(_AdrJuridique)
            writer.Write(_Loaded_AdrJuridique)
            writer.WriteObject(_AdrCorrespondance)
            writer.Write(_Loaded_AdrCorrespondance)
        End Sub

        ''' <summary>
        ''' Désérialise les données complémentaires.
        ''' </summary>
        ''' <param name="reader"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            ' Rejects a missing reader before any field is touched.
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            ' Base data is read first because InternalSerializeOwnedData wrote it first.
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Reads mirror InternalSerializeOwnedData one for one: string writes are read back as
            ' optimized strings, dates as optimized DateTimes, and the plain boolean as
            ' ReadBoolean.
            With reader
                _LocId = .ReadOptimizedString()
                _LocEntId = .ReadOptimizedString()
                _LocEtabId = .ReadOptimizedString()
                _LocSiret = .ReadOptimizedString()
                _LocNumagrit = .ReadOptimizedString()
                _LocCodeInterne = .ReadOptimizedString()
                _LocCleRdo = .ReadOptimizedString()
                _LocTypeEtablissement = .ReadOptimizedString()
                _TypeEtablissementLibelle = .ReadOptimizedString()
                _LocCateg = .ReadOptimizedString()
                _CategLibelle = .ReadOptimizedString()
                _LocApet = .ReadOptimizedString()
                _ApetLibelle = .ReadOptimizedString()
                _LocDateCreationEtab = .ReadOptimizedDateTime()
                _LocDateCessation = .ReadOptimizedDateTime()
                _LocMotifCessation = .ReadOptimizedString()
                _MotifCessationLibelle = .ReadOptimizedString()
                _LocStatut = .ReadOptimizedString()
                _StatutLibelle = .ReadOptimizedString()
                _Actif = .ReadBoolean()
                _LocNotes = .ReadOptimizedString()
                _LocNotesVal = .ReadOptimizedString()
                _LocName = .ReadOptimizedString()
                _LocPhone = .ReadOptimizedString()
                _LocMobile = .ReadOptimizedString()
                _LocFax = .ReadOptimizedString()
                _LocEmail = .ReadOptimizedString()
                _LocCrDt = .ReadOptimizedDateTime()
                _LocCreId = .ReadOptimizedString()
                _LocUpd = .ReadOptimizedDateTime()
                _LocModId = .ReadOptimizedString()
                ' Each cast assumes that the writer stored either Nothing or an AdresseBellemex at
                ' this position.
                _AdrJuridique = CType(.ReadObject(), AdresseBellemex)
                ' Restoring the flag together with the address keeps the lazy getter from
                ' reloading a value that was already fetched.
                _Loaded_AdrJuridique = .ReadBoolean()
                _AdrCorrespondance = CType(.ReadObject(), AdresseBellemex)
                _Loaded_AdrCorrespondance = .ReadBoolean()
            End With
        End Sub

#End Region

#Region " Methodes "

#Region " Gestion des propriétés interfacées "

        ''' <summary>
        ''' Retourne une description de l'entité métier 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>SHOULD override, cause default return the SystemId</remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                ' A fixed label; it does not vary with the row's data.
                Return "Etablissement BELLEMEX"
            End Get
        End Property

        ''' <summary>
        ''' Retourne une description de l'identité fonctionnelle (%métier) de l'entité métier
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>SHOULD override, cause default return the SystemId</remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Identity is the establishment key exposed by Id, which is the trimmed LocId of
                ' the source row.
                Return Id
            End Get
        End Property

#End Region

#Region " Réponse au cycle de vie de l'objet "


#Region " FillEntityFromDataRow "

        ''' <summary>
        ''' Remplit une entité à partir des données d'un DataRow.
        ''' </summary>
        ''' <param name="dRow"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            ' A missing row is rejected before any field changes.
            If dRow Is Nothing Then
                Throw New System.NullReferenceException("dRow")
            End If

            With dRow
                ' The row key becomes the object's database primary key, which Id, ReloadDataRow
                ' and LienHttpBellemex all read back.
                SetObjectDatabasePrimaryKeyValue(.Item("LocId").ToString.Trim)
                ' Nullable text columns become trimmed strings, and DBNull becomes an empty
                ' string. For example, "  ABC " gives "ABC" and a null gives "". The same pattern
                ' applies to every column below that uses If(Not .IsNull(...)).
                _LocEntId = If(Not .IsNull("LocEntId"), .Item("LocEntId").ToString.Trim, "")
                _LocEtabId = If(Not .IsNull("LocEtabId"), .Item("LocEtabId").ToString.Trim, "")
                _LocSiret = If(Not .IsNull("LocSiret"), .Item("LocSiret").ToString.Trim, "")
                _LocNumagrit = If(Not .IsNull("LocNumagrit"), .Item("LocNumagrit").ToString.Trim, "")
                _LocCodeInterne = If(Not .IsNull("LocCodeInterne"), .Item("LocCodeInterne").ToString.Trim, "")
                _LocCleRdo = If(Not .IsNull("LocCleRdo"), .Item("LocCleRdo").ToString.Trim, "")
                _LocTypeEtablissement = If(Not .IsNull("LocTypeEtablissement"), .Item("LocTypeEtablissement").ToString.Trim, "")
                _TypeEtablissementLibelle = If(Not .IsNull("TypeEtablissementLibelle"), .Item("TypeEtablissementLibelle").ToString.Trim, "")
                _LocCateg = If(Not .IsNull("LocCateg"), .Item("LocCateg").ToString.Trim, "")
                _CategLibelle = If(Not .IsNull("CategLibelle"), .Item("CategLibelle").ToString.Trim, "")
                _LocApet = If(Not .IsNull("LocApet"), .Item("LocApet").ToString.Trim, "")
                _ApetLibelle = If(Not .IsNull("ApetLibelle"), .Item("ApetLibelle").ToString.Trim, "")
                ' Null dates become Nothing, which for a Date is Date.MinValue; non-null values go
                ' through CDate.
                _LocDateCreationEtab = If(Not .IsNull("LocDateCreationEtab"), CDate(.Item("LocDateCreationEtab")), Nothing)
                _LocDateCessation = If(Not .IsNull("LocDateCessation"), CDate(.Item("LocDateCessation")), Nothing)
                _LocMotifCessation = If(Not .IsNull("LocMotifCessation"), .Item("LocMotifCessation").ToString.Trim, "")
                _MotifCessationLibelle = If(Not .IsNull("MotifCessationLibelle"), .Item("MotifCessationLibelle").ToString.Trim, "")
                ' The status and label columns are read without a null check; a DBNull there
                ' becomes an empty string through ToString. Actif, LocCrDt and LocUpd also have no
                ' check, and CBool or CDate on DBNull throws, so those columns must be non-null.
                _LocStatut = .Item("LocStatut").ToString.Trim
                _StatutLibelle = .Item("StatutLibelle").ToString.Trim
                _Actif = CBool(.Item("Actif"))
                _LocNotes = If(Not .IsNull("LocNotes"), .Item("LocNotes").ToString.Trim, "")
                _LocNotesVal = If(Not .IsNull("LocNotesVal"), .Item("LocNotesVal").ToString.Trim, "")
                _LocName = If(Not .IsNull("LocName"), .Item("LocName").ToString.Trim, "")
                _LocPhone = If(Not .IsNull("LocPhone"), .Item("LocPhone").ToString.Trim, "")
                _LocMobile = If(Not .IsNull("LocMobile"), .Item("LocMobile").ToString.Trim, "")
                _LocFax = If(Not .IsNull("LocFax"), .Item("LocFax").ToString.Trim, "")
                _LocEmail = If(Not .IsNull("LocEmail"), .Item("LocEmail").ToString.Trim, "")
                _LocCrDt = CDate(.Item("LocCrDt"))
                _LocCreId = .Item("LocCreId").ToString.Trim
                _LocUpd = CDate(.Item("LocUpd"))
                _LocModId = .Item("LocModId").ToString.Trim
                ' Clears the address cache and its flags, so that after a refill from a new row
                ' each address is queried again on first access instead of showing the previous
                ' row's address.
                _AdrJuridique = Nothing
                _Loaded_AdrJuridique = False
                _AdrCorrespondance = Nothing
                _Loaded_AdrCorrespondance = False
            End With
        End Sub

#End Region

#Region " ReloadDataRow (EXPERTMENT) "

        ''' <summary>
        ''' Gets the data row based on the database primary key value.
        ''' Can be redefined if there is several primary key values 
        ''' or if the table have not been formatted in a way that supports
        ''' this default behavior enough
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-queries by the current key through the same procedure LoadId uses; if Id is
                ' empty, ReadData returns Nothing without a database call.
                Return ReadData(Id)
            End Get
        End Property

#End Region

#End Region

#Region " Interface IBellemexUpdateInfo "

        ''' <summary>
        ''' Audit dates and user codes come straight from the row's creation and update columns.
        ''' </summary>
        Public ReadOnly Property DateCreation() As Date Implements IBellemexUpdateInfo.DateCreation
            Get
                Return _LocCrDt
            End Get
        End Property

        Public ReadOnly Property CodeUserCreation() As String Implements IBellemexUpdateInfo.CodeUserCreation
            Get
                Return _LocCreId
            End Get
        End Property
        ''' <summary>
        ''' Calls Acteur.GetActeur on every access with no caching, so repeated reads repeat the
        ''' lookup.
        ''' </summary>
        Public ReadOnly Property ActeurCreation() As Acteur Implements IBellemexUpdateInfo.ActeurCreation
            Get
                Return Acteur.GetActeur(_LocCreId)
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string rather than Nothing when no Acteur matches the creator code.
        ''' </summary>
        Public ReadOnly Property UserCreation() As String Implements IBellemexUpdateInfo.UserCreation
            Get
                Dim acteurObj As Acteur = Acteur.GetActeur(Me._LocCreId)
                If acteurObj Is Nothing Then Return String.Empty
                Return acteurObj.NomPrenom
            End Get
        End Property

        Public ReadOnly Property DateModification() As Date Implements IBellemexUpdateInfo.DateModification
            Get
                Return _LocUpd
            End Get
        End Property

        Public ReadOnly Property CodeUserModification() As String Implements IBellemexUpdateInfo.CodeUserModification
            Get
                Return _LocModId
            End Get
        End Property

        ''' <summary>
        ''' Like ActeurCreation, this looks the actor up again on each call, keyed by the modifier
        ''' code.
        ''' </summary>
        Public ReadOnly Property ActeurModification() As Acteur Implements IBellemexUpdateInfo.ActeurModification
            Get
                Return Acteur.GetActeur(_LocModId)
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string when the modifier code matches no Acteur; otherwise returns that
        ''' actor's NomPrenom.
        ''' </summary>
        Public ReadOnly Property UserModification() As String Implements IBellemexUpdateInfo.UserModification
            Get
                Dim acteurObj As Acteur = Acteur.GetActeur(Me._LocModId)
                If acteurObj Is Nothing Then Return String.Empty
                Return acteurObj.NomPrenom
            End Get
        End Property

#End Region

#End Region

#Region " Proprietes publiques "

        Public ReadOnly Property Id() As String
            Get
                ' Reads the primary key set from LocId in FillEntityFromDataRow and converts it to
                ' text.
                Return Me.DatabasePrimaryKeyValue.ToString
            End Get
        End Property

        Public ReadOnly Property EntrepriseId() As String
            Get
                Return _LocEntId
            End Get
        End Property

        Public ReadOnly Property EtablissementId() As String
            Get
                Return _LocEtabId
            End Get
        End Property

        Public ReadOnly Property Siret() As String
            Get
                Return _LocSiret
            End Get
        End Property

        Public ReadOnly Property Numagrit() As String
            Get
                Return _LocNumagrit
            End Get
        End Property

        Public ReadOnly Property CodeInterne() As String
            Get
                Return _LocCodeInterne
            End Get
        End Property

        Public ReadOnly Property CleRdo() As String
            Get
                Return _LocCleRdo
            End Get
        End Property

        Public ReadOnly Property TypeEtablissement() As String
            Get
                Return _LocTypeEtablissement
            End Get
        End Property

        ''' <summary>
        ''' Libelle Type d'etablissement
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TypeEtablissementLibelle() As String
            Get
                Return _TypeEtablissementLibelle
            End Get
        End Property

        ''' <summary>
        ''' Nomenclature catégorie d'établissement
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CategorieEtablissement() As String
            Get
                Return _LocCateg
            End Get
        End Property

        ''' <summary>
        ''' Libelle catégorie d'établissement
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CategorieEtablissementLibelle() As String
            Get
                Return _CategLibelle
            End Get
        End Property

        ''' <summary>
        ''' Code APET
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Apet() As String
            Get
                Return _LocApet
            End Get
        End Property

        Public ReadOnly Property ApetLibelle() As String
            Get
                Return _ApetLibelle
            End Get
        End Property

        ''' <summary>
        ''' Date d'ouverture de l'établissement
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DateOuverture() As Date
            Get
                ' Returns Date.MinValue when the source column was null.
                Return _LocDateCreationEtab
            End Get
        End Property


        ''' <summary>
        ''' Date de cessation d'activité
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DateCessation() As Date
            Get
                ' Returns Date.MinValue when no cessation date was stored, which is how callers
                ' can tell the establishment has none.
                Return _LocDateCessation
            End Get
        End Property

        Public ReadOnly Property CodeMotifCessation() As String
            Get
                Return _LocMotifCessation
            End Get
        End Property
        ''' <summary>
        ''' Motif de cessation d'activité de l'établissement
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property MotifCessation() As String
            Get
                Return _MotifCessationLibelle
            End Get
        End Property

        Public ReadOnly Property StatutFiche() As String
            Get
                Return _LocStatut
            End Get
        End Property

        Public ReadOnly Property StatutFicheLibelle() As String
            Get
                Return _StatutLibelle
            End Get
        End Property

        Public ReadOnly Property EstActif() As Boolean
            Get
                Return _Actif
            End Get
        End Property

        Public ReadOnly Property Note() As String
            Get
                Return _LocNotes
            End Get
        End Property

        Public ReadOnly Property NotesValidation() As String
            Get
                Return _LocNotesVal
            End Get
        End Property

        ''' <summary>
        ''' Name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Name() As String
            Get
                Return _LocName
            End Get
        End Property

        ''' <summary>
        ''' Téléphone
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Phone() As String
            Get
                Return _LocPhone
            End Get
        End Property

        ''' <summary>
        ''' Mobile
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Mobile() As String
            Get
                Return _LocMobile
            End Get
        End Property


        ''' <summary>
        ''' Fax
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Fax() As String
            Get
                Return _LocFax
            End Get
        End Property

        ''' <summary>
        ''' Email
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Email() As String
            Get
                Return _LocEmail
            End Get
        End Property

#Region " Adresses "

        ''' <summary>
        ''' Charge les données d'une adresse selon son type.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function LoadAdresse(ByVal typeAdresse As BellemexAdresseType) As AdresseBellemex
            ' Passes this entity and the address type to AdresseBellemex.Load; both address
            ' properties go through here.
            Return AdresseBellemex.Load(Me, typeAdresse)
        End Function

        ' Adresse juridique
        Private _AdrJuridique As AdresseBellemex
        ''' <summary>
        ''' The flag separates "not yet loaded" from "loaded but Nothing", so an establishment
        ''' without this address does not hit the database on each access.
        ''' </summary>
        Private _Loaded_AdrJuridique As Boolean
        Public ReadOnly Property AdresseJuridique() As AdresseBellemex
            Get
                ' The first access loads and sets the flag; later accesses return the cached
                ' value, even Nothing. FillEntityFromDataRow resets the flag, and deserialization
                ' restores it.
                If Not _Loaded_AdrJuridique Then
                    _AdrJuridique = LoadAdresse(BellemexAdresseType.Juridique)
                    _Loaded_AdrJuridique = True
                End If
                Return _AdrJuridique
            End Get
        End Property

        ' Adresse de correspondance
        Private _AdrCorrespondance As AdresseBellemex
        Private _Loaded_AdrCorrespondance As Boolean
        Public ReadOnly Property AdresseCorrespondance() As AdresseBellemex
            Get
                ' Same lazy pattern as the legal address, with its own cache and flag.
                If Not _Loaded_AdrCorrespondance Then
                    _AdrCorrespondance = LoadAdresse(BellemexAdresseType.Correspondance)
                    _Loaded_AdrCorrespondance = True
                End If
                Return _AdrCorrespondance
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Retourne le lien HTTP vers l'établissement.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LienHttpBellemex() As Uri
            Get
                ' The link is built from Id, so it follows the primary key set during filling.
                Return BellemexUriBuilder.BuildLocationUri(Me.Id)
            End Get
        End Property


#End Region

#Region " Methodes publiques d'alimentation "

        ''' <summary>
        ''' Retourne les données d'un établissement depuis son identifiant.
        ''' </summary>
        ''' <param name="locId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function ReadData(ByVal locId As String) As DataRow
            ' A null or empty key returns Nothing without opening a data worker or calling the
            ' database.
            If String.IsNullOrEmpty(locId) Then Return Nothing
            ' A new data worker is taken for each lookup; no connection state is kept between
            ' calls.
            Dim dataWorker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            ' Runs the id lookup procedure with one parameter. LoadId treats a Nothing result as
            ' "not found".
            Return dataWorker.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_LOCATION_Id",
                                         New Microsoft.Data.SqlClient.SqlParameter("@LocId", locId))
        End Function


        ''' <summary>
        ''' Returns Nothing for an empty key or when no row comes back; otherwise wraps the row in a
        ''' new instance.
        ''' </summary>
        Public Shared Function LoadId(ByVal locId As String) As Etablissement
            Dim dRow As DataRow = ReadData(locId)
            If dRow Is Nothing Then Return Nothing

            ' Row position 1 is the value every Load function passes to the private constructor.
            Return New Etablissement(dRow, 1)
        End Function

        ''' <summary>
        ''' Same shape as LoadId, keyed by SIRET through its own procedure; an empty number or no
        ''' matching row gives Nothing.
        ''' </summary>
        Public Shared Function LoadSiret(ByVal numSiret As String) As Etablissement
            If String.IsNullOrEmpty(numSiret) Then Return Nothing

            Dim dataWorker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim dataRow As DataRow = dataWorker.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_LOCATION_Siret",
                                                           New Microsoft.Data.SqlClient.SqlParameter("@LocSiret", numSiret))
            If dataRow Is Nothing Then Return Nothing

            Return New Etablissement(dataRow, 1)
        End Function

        ''' <summary>
        ''' Looks the establishment up by Numagrit. The same null and empty rules apply, and the
        ''' resulting row is filled exactly as for the other lookups.
        ''' </summary>
        Public Shared Function LoadAgrit(ByVal numAgrit As String) As Etablissement
            If String.IsNullOrEmpty(numAgrit) Then Return Nothing

            Dim dataWorker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim dataRow As DataRow = dataWorker.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_LOCATION_Numagrit",
                                                           New Microsoft.Data.SqlClient.SqlParameter("@LocNumagrit", numAgrit))
            If dataRow Is Nothing Then Return Nothing

            Return New Etablissement(dataRow, 1)
        End Function

        ''' <summary>
        ''' Looks the establishment up by establishment code through the EtabId procedure; it
        ''' returns Nothing when the code is empty or no row matches.
        ''' </summary>
        Public Shared Function LoadCodeEtablissement(ByVal cdEtablissement As String) As Etablissement
            If String.IsNullOrEmpty(cdEtablissement) Then Return Nothing

            Dim dataWorker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim dataRow As DataRow = dataWorker.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_LOCATION_EtabId",
                                                           New Microsoft.Data.SqlClient.SqlParameter("@LocEtabId", cdEtablissement))
            If dataRow Is Nothing Then Return Nothing

            Return New Etablissement(dataRow, 1)
        End Function

#End Region

    End Class

End Namespace
