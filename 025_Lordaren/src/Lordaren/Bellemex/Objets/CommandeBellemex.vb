' Represents a read-only order record and a collection of such orders, both loaded through stored
' procedures into DataRows. A single order is built by LoadId or LoadCleRdo. Its fields are copied
' from the row in FillEntityFromDataRow and then exposed only through read-only properties, some
' of which resolve actor codes into Acteur objects on every read. The fast-serialization pair
' writes and reads the same fields in one fixed sequence, so both must change together. The
' billing-voucher collection is fetched lazily through the _Loaded_Bafs flag, which is reset on
' every fill and carried across serialization.
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Bellemex.Objets

    ''' <summary>
    ''' Sealed entity with no setters: after a fill or a deserialization, its state changes only
    ''' when the billing vouchers are loaded lazily.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CommandeBellemex
        Inherits DataEntity
        Implements IBellemexUpdateInfo

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' Private, so code outside the class gets instances through LoadId or LoadCleRdo; the row
        ''' and its position go straight to the DataEntity base.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructor used by standard .NET serialization; all state restoration is left to the
        ''' base class.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " IDENTITE METIER "

        ''' <summary>
        ''' Adds nothing to the base implementation; there is no extra state for standard
        ''' serialization to write.
        ''' </summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region  'Identité métier

#Region " SERIALISATION "

        ''' <summary>
        ''' The write order here is a contract with InternalDeserializeOwnedData. The base data goes
        ''' first, then each field in the same sequence the reader expects. Adding, removing or
        ''' reordering a field on one side only shifts every later value and corrupts the object.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_OppTitle)
            writer.WriteOptimized(_OppActId)
            writer.WriteOptimized(_OppDate)
            writer.WriteOptimized(_OppDateDevis)
            writer.WriteOptimized(_OppCreId)
            writer.WriteOptimized(_OppModId)
            writer.WriteOptimized(_OppCrDt)
            writer.WriteOptimized(_OppUpd)
            writer.WriteOptimized(_OppNumRefCmd)
            writer.WriteOptimized(_OppTechAdrFactTiersId)
            writer.WriteOptimized(_OppEntPay)
            writer.WriteOptimized(_OppPerPay)
            writer.WriteOptimized(_OppPerPayeurId)
            writer.WriteOptimized(_OppTiersPay)
            writer.WriteOptimized(_OppEtabPay)
            writer.WriteOptimized(_OppEntId)
            writer.WriteOptimized(_OppEntFact)
            writer.WriteOptimized(_OppPerId)
            writer.WriteOptimized(_OppEtabBeneficiaireId)
            writer.WriteOptimized(_OppLieuGeoBeneficiaireId)
            writer.WriteOptimized(_OppEde)
            writer.WriteOptimized(_OppLgNumEde)
            writer.WriteOptimized(_OppStatut)
            writer.WriteOptimized(_StatutLibelle)
            ' The Boolean uses the plain Write overload, matched by ReadBoolean in the reader.
            writer.Write(_OppPrelevement)
            writer.WriteOptimized(_OppEnCours)
            writer.WriteOptimized(_OppValideurId)
            writer.WriteOptimized(_OppCleRdo)
            writer.WriteOptimized(_OppMontantHT)
            writer.WriteOptimized(_OppMontantTVA)
            writer.WriteOptimized(_OppMontantTTC)
            writer.WriteOptimized(_OppAvoirCommande)
            writer.WriteOptimized(_AvoirCommandeLibelle)

            ' The loaded flag travels with the collection. A copy that already loaded its vouchers
            ' does not query again, and a copy that had not loaded them still loads on first
            ' access.
            writer.Write(_Loaded_Bafs)
            writer.WriteObject(_Bafs)
        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData field for field. Each Read call must use the same
        ''' type and optimized form the writer used, for example ReadOptimizedDecimal for
        ''' _OppEnCours, which was written with WriteOptimized.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _OppTitle = .ReadOptimizedString()
                _OppActId = .ReadOptimizedString()
                _OppDate = .ReadOptimizedDateTime()
                _OppDateDevis = .ReadOptimizedDateTime()
                _OppCreId = .ReadOptimizedString()
                _OppModId = .ReadOptimizedString()
                _OppCrDt = .ReadOptimizedDateTime()
                _OppUpd = .ReadOptimizedDateTime()
                _OppNumRefCmd = .ReadOptimizedString()
                _OppTechAdrFactTiersId = .ReadOptimizedString()
                _OppEntPay = .ReadOptimizedString()
                _OppPerPay = .ReadOptimizedString()
                _OppPerPayeurId = .ReadOptimizedString()
                _OppTiersPay = .ReadOptimizedString()
                _OppEtabPay = .ReadOptimizedString()
                _OppEntId = .ReadOptimizedString()
                _OppEntFact = .ReadOptimizedString()
                _OppPerId = .ReadOptimizedString()
                _OppEtabBeneficiaireId = .ReadOptimizedString()
                _OppLieuGeoBeneficiaireId = .ReadOptimizedString()
                _OppEde = .ReadOptimizedString()
                _OppLgNumEde = .ReadOptimizedString()
                _OppStatut = .ReadOptimizedString()
                _StatutLibelle = .ReadOptimizedString()
                _OppPrelevement = .ReadBoolean()
                ' _OppEnCours is a Decimal even though it sits among string fields, so it needs
                ' the decimal reader here.
                _OppEnCours = .ReadOptimizedDecimal()
                _OppValideurId = .ReadOptimizedString()
                _OppCleRdo = .ReadOptimizedString()
                _OppMontantHT = .ReadOptimizedDecimal()
                _OppMontantTVA = .ReadOptimizedDecimal()
                _OppMontantTTC = .ReadOptimizedDecimal()
                _OppAvoirCommande = .ReadOptimizedString()
                _AvoirCommandeLibelle = .ReadOptimizedString()

                _Loaded_Bafs = .ReadBoolean()
                ' DirectCast lets Nothing through unchanged, so an unloaded collection comes back
                ' as Nothing. Any other object type raises InvalidCastException.
                _Bafs = DirectCast(.ReadObject(), BafBellemexCollection)
            End With
        End Sub

#End Region  'Sérialisation

#Region " PROPRIETES SIMPLES "

        ''' <summary>
        ''' Fixed label for the entity type, the same for every instance.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Commande BELLEMEX"
            End Get
        End Property

        ''' <summary>
        ''' The business identity is the primary key string, the same value as Id.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return Me.Id
            End Get
        End Property

#Region " SQL "
        ''' <summary>
        ''' Raw column values. FillEntityFromDataRow sets them and the serialization pair restores
        ''' them. Nullable string columns are stored as empty strings, never Nothing.
        ''' </summary>
        Private _OppTitle As String
        Private _OppActId As String
        Private _OppDate As Date
        Private _OppDateDevis As Date
        Private _OppCreId As String
        Private _OppModId As String
        Private _OppCrDt As Date
        Private _OppUpd As Date
        Private _OppNumRefCmd As String
        Private _OppTechAdrFactTiersId As String
        Private _OppEntPay As String
        Private _OppPerPay As String
        Private _OppPerPayeurId As String
        Private _OppTiersPay As String
        Private _OppEtabPay As String
        Private _OppEntId As String
        Private _OppEntFact As String
        Private _OppPerId As String
        Private _OppEtabBeneficiaireId As String
        Private _OppLieuGeoBeneficiaireId As String
        Private _OppEde As String
        Private _OppLgNumEde As String
        Private _OppStatut As String
        Private _StatutLibelle As String
        Private _OppPrelevement As Boolean
        Private _OppEnCours As Decimal
        Private _OppValideurId As String
        Private _OppCleRdo As String
        Private _OppMontantHT As Decimal
        Private _OppMontantTVA As Decimal
        Private _OppMontantTTC As Decimal
        Private _OppAvoirCommande As String
        Private _AvoirCommandeLibelle As String

        ''' <summary>
        ''' Lazy-load state for the billing vouchers. _Bafs is meaningful only when _Loaded_Bafs is
        ''' True.
        ''' </summary>
        Private _Loaded_Bafs As Boolean
        Private _Bafs As BafBellemexCollection

#End Region  'SQL

        ''' <summary>
        ''' Re-reads the row with the current Id through the same procedure LoadId uses. With an
        ''' empty Id, ReadData returns Nothing without querying.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return ReadData(Me.Id)
            End Get
        End Property

        ''' <summary>
        ''' Copies one result row into the fields. Guarded columns map DBNull to an empty string.
        ''' Unguarded string columns also become empty, because DBNull.ToString returns an empty
        ''' string. The CDate, CDec and CBool conversions throw InvalidCastException on DBNull, so
        ''' those columns must always hold values.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New NullReferenceException("dRow")
            End If
            ' The trimmed OppId becomes the primary key that Id, ReadData reloads and the lazy
            ' voucher query all depend on.
            SetObjectDatabasePrimaryKeyValue(dRow("OppId").ToString().Trim())
            Me._OppTitle = dRow("OppTitle").ToString().Trim()
            ' Pattern for optional columns: the value is checked with IsNull before ToString and
            ' Trim, and falls back to an empty string.
            Me._OppActId = If(Not dRow.IsNull("OppActId"), dRow("OppActId").ToString().Trim(), String.Empty)
            ' There is no null guard on date columns: a DBNull here throws instead of producing a
            ' default date.
            Me._OppDate = CDate(dRow("OppDate"))
            Me._OppDateDevis = CDate(dRow("OppDateDevis"))
            Me._OppCreId = dRow("OppCreId").ToString().Trim()
            Me._OppModId = dRow("OppModId").ToString().Trim()
            Me._OppCrDt = CDate(dRow("OppCrDt"))
            Me._OppUpd = CDate(dRow("OppUpd"))
            Me._OppNumRefCmd = If(Not dRow.IsNull("OppNumRefCmd"), dRow("OppNumRefCmd").ToString().Trim(), String.Empty)
            Me._OppTechAdrFactTiersId = If(Not dRow.IsNull("OppTechAdrFactTiersId"), dRow("OppTechAdrFactTiersId").ToString().Trim(), String.Empty)
            Me._OppEntPay = If(Not dRow.IsNull("OppEntPay"), dRow("OppEntPay").ToString().Trim(), String.Empty)
            Me._OppPerPay = If(Not dRow.IsNull("OppPerPay"), dRow("OppPerPay").ToString().Trim(), String.Empty)
            Me._OppPerPayeurId = If(Not dRow.IsNull("OppPerPayeurId"), dRow("OppPerPayeurId").ToString().Trim(), String.Empty)
            Me._OppTiersPay = If(Not dRow.IsNull("OppTiersPay"), dRow("OppTiersPay").ToString().Trim(), String.Empty)
            Me._OppEtabPay = If(Not dRow.IsNull("OppEtabPay"), dRow("OppEtabPay").ToString().Trim(), String.Empty)
            Me._OppEntId = If(Not dRow.IsNull("OppEntId"), dRow("OppEntId").ToString().Trim(), String.Empty)
            Me._OppEntFact = If(Not dRow.IsNull("OppEntFact"), dRow("OppEntFact").ToString().Trim(), String.Empty)
            Me._OppPerId = If(Not dRow.IsNull("OppPerId"), dRow("OppPerId").ToString().Trim(), String.Empty)
            Me._OppEtabBeneficiaireId = If(Not dRow.IsNull("OppEtabBeneficiaireId"), dRow("OppEtabBeneficiaireId").ToString().Trim(), String.Empty)
            Me._OppLieuGeoBeneficiaireId = If(Not dRow.IsNull("OppLieuGeoBeneficiaireId"), dRow("OppLieuGeoBeneficiaireId").ToString().Trim(), String.Empty)
            Me._OppEde = If(Not dRow.IsNull("OppEde"), dRow("OppEde").ToString().Trim(), String.Empty)
            Me._OppLgNumEde = If(Not dRow.IsNull("OppLgNumEde"), dRow("OppLgNumEde").ToString().Trim(), String.Empty)
            ' OppStatut, StatutLibelle, OppAvoirCommande and AvoirCommandeLibelle are read without
            ' IsNull, relying on DBNull.ToString to yield an empty string.
            Me._OppStatut = dRow("OppStatut").ToString().Trim()
            Me._StatutLibelle = dRow("StatutLibelle").ToString().Trim()
            ' CBool accepts a database bit or number; a DBNull throws.
            Me._OppPrelevement = CBool(dRow("OppPrelevement"))
            Me._OppEnCours = CDec(dRow("OppEnCours"))
            Me._OppValideurId = If(Not dRow.IsNull("OppValideurId"), dRow("OppValideurId").ToString().Trim(), String.Empty)
            Me._OppCleRdo = If(Not dRow.IsNull("OppCleRdo"), dRow("OppCleRdo").ToString().Trim(), String.Empty)
            Me._OppMontantHT = CDec(dRow("OppMontantHT"))
            Me._OppMontantTVA = CDec(dRow("OppMontantTVA"))
            Me._OppMontantTTC = CDec(dRow("OppMontantTTC"))
            Me._OppAvoirCommande = dRow("OppAvoirCommande").ToString().Trim()
            Me._AvoirCommandeLibelle = dRow("AvoirCommandeLibelle").ToString().Trim()
            ' Resetting the flag makes a refilled entity query its vouchers again on next access
            ' instead of reusing the collection from the previous row.
            Me._Loaded_Bafs = False
        End Sub

        Public ReadOnly Property DateCreation As Date Implements IBellemexUpdateInfo.DateCreation
            Get
                Return _OppCrDt
            End Get
        End Property
        Public ReadOnly Property CodeUserCreation As String Implements IBellemexUpdateInfo.CodeUserCreation
            Get
                Return _OppCreId
            End Get
        End Property
        ''' <summary>
        ''' Looks up the actor on every read; nothing is cached on the entity.
        ''' </summary>
        Public ReadOnly Property ActeurCreation As Acteur Implements IBellemexUpdateInfo.ActeurCreation
            Get
                Return Acteur.GetActeur(_OppCreId)
            End Get
        End Property
        ''' <summary>
        ''' Returns the actor's NomPrenom, or an empty string when GetActeur finds no actor for the
        ''' code.
        ''' </summary>
        Public ReadOnly Property UserCreation As String Implements IBellemexUpdateInfo.UserCreation
            Get
                Dim acteurCrea As Acteur = Acteur.GetActeur(_OppCreId)
                If acteurCrea IsNot Nothing Then
                    Return acteurCrea.NomPrenom
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property DateModification As Date Implements IBellemexUpdateInfo.DateModification
            Get
                Return _OppUpd
            End Get
        End Property
        Public ReadOnly Property CodeUserModification As String Implements IBellemexUpdateInfo.CodeUserModification
            Get
                Return _OppModId
            End Get
        End Property
        Public ReadOnly Property ActeurModification As Acteur Implements IBellemexUpdateInfo.ActeurModification
            Get
                Return Acteur.GetActeur(_OppModId)
            End Get
        End Property
        Public ReadOnly Property UserModification As String Implements IBellemexUpdateInfo.UserModification
            Get
                Dim acteurModif As Acteur = Acteur.GetActeur(_OppModId)
                If acteurModif IsNot Nothing Then
                    Return acteurModif.NomPrenom
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Derived from the primary key set by SetObjectDatabasePrimaryKeyValue during the fill, so
        ''' it is the trimmed OppId text.
        ''' </summary>
        Public ReadOnly Property Id As String
            Get
                Return Me.DatabasePrimaryKeyValue.ToString()
            End Get
        End Property

        Public ReadOnly Property Titre As String
            Get
                Return _OppTitle
            End Get
        End Property

        ''' <summary>
        ''' _OppActId is an empty string when the column was null, so the lookup gets an empty code
        ''' rather than Nothing.
        ''' </summary>
        Public ReadOnly Property ActeurCommande As Acteur
            Get
                Return Acteur.GetActeur(_OppActId)
            End Get
        End Property
        ''' <summary>
        ''' Same lookup as ActeurCommande, reduced to a display name with an empty-string fallback.
        ''' </summary>
        Public ReadOnly Property UserCommande As String
            Get
                Dim acteurCmd As Acteur = Acteur.GetActeur(_OppActId)
                If acteurCmd IsNot Nothing Then
                    Return acteurCmd.NomPrenom
                End If
                Return String.Empty
            End Get
        End Property
        Public ReadOnly Property DateCommande As Date
            Get
                Return _OppDate
            End Get
        End Property
        Public ReadOnly Property DateDevis As Date
            Get
                Return _OppDateDevis
            End Get
        End Property
        Public ReadOnly Property NumeroReferenceCommande As String
            Get
                Return _OppNumRefCmd
            End Get
        End Property
        Public ReadOnly Property IdentifiantTechniqueTiers As String
            Get
                Return _OppTechAdrFactTiersId
            End Get
        End Property
        Public ReadOnly Property EntreprisePayeur As String
            Get
                Return _OppEntPay
            End Get
        End Property
        Public ReadOnly Property PersonnePayeur As String
            Get
                Return _OppPerPay
            End Get
        End Property
        Public ReadOnly Property PersonnePayeurId As String
            Get
                Return _OppPerPayeurId
            End Get
        End Property
        Public ReadOnly Property TiersPayeur As String
            Get
                Return _OppTiersPay
            End Get
        End Property
        Public ReadOnly Property EtablissementPayeur As String
            Get
                Return _OppEtabPay
            End Get
        End Property
        Public ReadOnly Property EntepriseId As String
            Get
                Return _OppEntId
            End Get
        End Property
        Public ReadOnly Property EntrepriseFacture As String
            Get
                Return _OppEntFact
            End Get
        End Property
        Public ReadOnly Property PersonneId As String
            Get
                Return _OppPerId
            End Get
        End Property
        Public ReadOnly Property EtablissementBeneficiareId As String
            Get
                Return _OppEtabBeneficiaireId
            End Get
        End Property
        Public ReadOnly Property LieuGeographiqueBeneficiaireId As String
            Get
                Return _OppLieuGeoBeneficiaireId
            End Get
        End Property

        Public ReadOnly Property Ede As String
            Get
                Return _OppEde
            End Get
        End Property
        Public ReadOnly Property NumEde As String
            Get
                Return _OppLgNumEde
            End Get
        End Property
        ''' <summary>
        ''' Each call rebuilds a new IdentifiantTiers from NumEde; nothing is cached.
        ''' </summary>
        Public ReadOnly Property NumeroCheptel As IdentifiantTiers
            Get
                ' Only the Bellemex form "FR" plus exactly eight digits is accepted. Anything else
                ' gives Nothing instead of an exception: empty, a wrong prefix, or a wrong length.
                If String.IsNullOrEmpty(NumEde) Then
                    Return Nothing
                End If
                'Format de l'Ede sur Bellemex : FR11111111
                If NumEde.StartsWith("FR") = False Then
                    Return Nothing
                End If
                ' Length 10 is the two-letter prefix plus eight characters, so "FR1234567" (9
                ' characters) is rejected.
                If NumEde.Length <> 10 Then
                    Return Nothing
                End If
                ' Checks indexes 2 through 9, exactly the eight characters after the prefix.
                ' Char.IsDigit accepts any Unicode decimal digit, not only 0 to 9.
                For i As Integer = 2 To 9
                    If Char.IsDigit(NumEde(i)) = False Then
                        Return Nothing
                    End If
                Next
                ' Drops the "FR" prefix: "FR01234567" gives the identifier "01234567" with type
                ' Cheptel.
                Return New IdentifiantTiers(NumEde.Substring(2, 8), TypeTiersEnum.Cheptel)
            End Get
        End Property
        Public ReadOnly Property Statut As String
            Get
                Return _OppStatut
            End Get
        End Property
        Public ReadOnly Property LibelleStatut As String
            Get
                Return _StatutLibelle
            End Get
        End Property
        Public ReadOnly Property Prelevement As Boolean
            Get
                Return _OppPrelevement
            End Get
        End Property
        Public ReadOnly Property EnCours As Decimal
            Get
                Return _OppEnCours
            End Get
        End Property
        ''' <summary>
        ''' The validator code is an empty string when the column was null; the result is whatever
        ''' GetActeur returns for that code.
        ''' </summary>
        Public ReadOnly Property ActeurValideur As Acteur
            Get
                Return Acteur.GetActeur(_OppValideurId)
            End Get
        End Property
        ''' <summary>
        ''' Display name of the validator, or an empty string when no actor is found.
        ''' </summary>
        Public ReadOnly Property UserValideur As String
            Get
                Dim acteurValid As Acteur = Acteur.GetActeur(_OppValideurId)
                If acteurValid IsNot Nothing Then
                    Return acteurValid.NomPrenom
                End If
                Return String.Empty
            End Get
        End Property
        Public ReadOnly Property CleRdo As String
            Get
                Return _OppCleRdo
            End Get
        End Property
        ''' <summary>
        ''' The three amounts are returned exactly as stored; no property recomputes TTC from HT and
        ''' TVA.
        ''' </summary>
        Public ReadOnly Property MontantHT As Decimal
            Get
                Return _OppMontantHT
            End Get
        End Property
        Public ReadOnly Property MontantTVA As Decimal
            Get
                Return _OppMontantTVA
            End Get
        End Property
        Public ReadOnly Property MontantTtc As Decimal
            Get
                Return _OppMontantTTC
            End Get
        End Property
        Public ReadOnly Property AvoirCommande As String
            Get
                Return _OppAvoirCommande
            End Get
        End Property
        Public ReadOnly Property LibelleAvoirCommande As String
            Get
                Return _AvoirCommandeLibelle
            End Get
        End Property
        ''' <summary>
        ''' Builds a fresh Uri from Id on each read; the format is entirely up to
        ''' BellemexUriBuilder.
        ''' </summary>
        Public ReadOnly Property LienHttpBellemex As Uri
            Get
                Return BellemexUriBuilder.BuildOpportunityUri(Me.Id)
            End Get
        End Property


#End Region  'Propriétés simples

#Region " NAVIGATION "
        ''' <summary>
        ''' Queries at most once per fill. The flag is set even when the loader returns Nothing, so
        ''' a missing result is not retried until FillEntityFromDataRow resets it.
        ''' </summary>
        Private Sub LoadBafs()
            If _Loaded_Bafs = False Then
                _Bafs = BafBellemexCollection.LoadFromCommande(Me.Id)
                _Loaded_Bafs = True
            End If
        End Sub
#End Region 'Navigation

#Region " ACCESSEURS "

        ''' <summary>
        ''' Reading this property is what triggers the database query; later reads return the same
        ''' collection instance.
        ''' </summary>
        Public ReadOnly Property BonsAFacturer As BafBellemexCollection
            Get
                LoadBafs()
                Return _Bafs
            End Get
        End Property

        ''' <summary>
        ''' Shared by LoadId and ReloadDataRow. An empty or Nothing id returns Nothing before any
        ''' database call is made.
        ''' </summary>
        Private Shared Function ReadData(ByVal oppId As String) As DataRow
            If String.IsNullOrEmpty(oppId) Then Return Nothing
            Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_OPPORTUNITY_Id", New Microsoft.Data.SqlClient.SqlParameter("@OppId", oppId))
        End Function

        ''' <summary>
        ''' Returns Nothing when the id is empty or no row comes back. Row position 1 is passed to
        ''' the base for the single row.
        ''' </summary>
        Public Shared Function LoadId(ByVal oppId As String) As CommandeBellemex
            Dim dRow As DataRow = ReadData(oppId)
            If dRow IsNot Nothing Then
                Return New CommandeBellemex(dRow, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Alternate lookup by the RDO key. It follows the same rules as LoadId: an empty key or no
        ''' matching row gives Nothing.
        ''' </summary>
        Public Shared Function LoadCleRdo(ByVal cleRdo As String) As CommandeBellemex
            If String.IsNullOrEmpty(cleRdo) Then Return Nothing
            Dim dRow As DataRow = InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_OPPORTUNITY_CleRdo", New Microsoft.Data.SqlClient.SqlParameter("@OppCleRdo", cleRdo))
            If dRow Is Nothing Then Return Nothing
            Return New CommandeBellemex(dRow, 1)
        End Function

#End Region  'Accesseurs
    End Class   'CommandeBellemex


    ''' <summary>
    ''' Typed collection of orders. It is built either from an existing sequence or from the orders
    ''' attached to one invoice code.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class CommandeBellemexCollection
        Inherits BaseDataEntityCollection(Of CommandeBellemex)

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' Private, so callers go through the NewInstance or LoadFacture factories.
        ''' </summary>
        Private Sub New()
            'Rien à faire de plus
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " IDENTITE METIER "

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region  'Identité métier


#Region " ACCESSEURS "

        ''' <summary>
        ''' Shadows hides any base factory of the same name, so callers get the typed collection.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As CommandeBellemexCollection
            Return New CommandeBellemexCollection()
        End Function

        ''' <summary>
        ''' Wraps an already materialized sequence, for example a query result, without touching the
        ''' database.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of CommandeBellemex)) As CommandeBellemexCollection
            Dim col As CommandeBellemexCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        ''' <summary>
        ''' Convenience overload with no progress handler; it passes Nothing through.
        ''' </summary>
        Public Shared Shadows Function LoadFacture(ByVal cdFacture As Integer) As CommandeBellemexCollection
            Return InternalLoadFacture(cdFacture, Nothing)
        End Function

        ''' <summary>
        ''' Same load, but the handler receives the data-processing events raised during the query
        ''' and fill.
        ''' </summary>
        Public Shared Shadows Function LoadFacture(ByVal cdFacture As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CommandeBellemexCollection
            Return InternalLoadFacture(cdFacture, handler)
        End Function
        ''' <summary>
        ''' An invoice code of 0 returns Nothing with no database work. Otherwise, events are
        ''' connected before the query so the handler sees the query and the fill, then disconnected
        ''' before the collection is returned. The result is Nothing when the data worker returns no
        ''' table.
        ''' </summary>
        Private Shared Function InternalLoadFacture(ByVal cdFacture As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As CommandeBellemexCollection
            If cdFacture = 0 Then Return Nothing
            Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim col As CommandeBellemexCollection = NewInstance()
            ConnectDataProcessingEvents(col, dw, handler)
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "octave.sp_getcol_OPPORTUNITY_CdFacture", New Microsoft.Data.SqlClient.SqlParameter("@CdFacture", cdFacture))
            If dt Is Nothing Then
                col = Nothing
            Else
                ' Each row of the table is turned into an order by the base Fill.
                col.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(col, dw, handler)
            Return col
        End Function

#End Region 'Accesseurs

    End Class   'CommandeBellemexCollection

End Namespace
