' Represents one geographic place record as a read-only entity, built from a single database row
' and serializable in both the standard and the fast binary form. The shared loaders run one
' stored procedure by id, by number or by identification code, and wrap the single row returned.
' FillEntityFromDataRow copies the columns into private fields, which the read-only properties
' expose. The legal address is the only data fetched after construction: it is loaded on first
' read and cached with a flag, and both travel through fast serialization. Audit properties look
' up the creating and modifying actors again on every read.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Data.Sql
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Bellemex.Objets

    ''' <summary>
    ''' Classe représentant les lieux geographiques
    ''' </summary>
    ''' <remarks>Créé le 02/11/2021.</remarks>
    <Serializable()> _
    Public NotInheritable Class LieuGeographique
        Inherits DataEntity
        Implements IBellemexUpdateInfo
        '
        Private _LgEntId As String
        Private _LgEtaId As String
        Private _LgNumId As String
        Private _LgCodeIdentification As String
        Private _LgCleRDO As String
        Private _LgCodeInterne As String
        ''' <summary>
        ''' Holds Date.MinValue when the opening date column is null, and the cessation date below
        ''' does the same, so callers must treat Date.MinValue as "no date".
        ''' </summary>
        Private _LgDateCreat As Date
        Private _LgDateCess As Date
        Private _LgMotCess As String
        Private _MotCessLibelle As String
        Private _LgNote As String
        Private _LgNotesVal As String
        Private _LgTypAct As String
        Private _TypActLibelle As String
        ''' <summary>
        ''' Kept with the case stored in the database, and never upper-cased when filled.
        ''' </summary>
        Private _LgStatut As String
        Private _StatutLibelle As String
        Private _Actif As Boolean
        Private _LgCrDt As Date
        Private _LgCreId As String
        Private _LgUpD As Date
        Private _LgModId As String
        '
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            ' Within this class, only the three shared loaders create instances from a row, and
            ' each passes row position 1.
            MyBase.New(dRow, rowPosition)
        End Sub

#Region " Code nécessaire à la sérialisation/dé-sérialisation de la classe "

        ''' <summary>
        ''' Deserialization constructor for standard serialization; all restoring is left to the
        ''' base class.
        ''' </summary>
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Adds nothing beyond what the base class writes; the fields of this class are written
        ''' only by InternalSerializeOwnedData.
        ''' </summary>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the fields in a fixed order with no version marker, so
        ''' InternalDeserializeOwnedData must read them back in exactly the same order and with
        ''' matching types. A field added, removed or moved in one method must be changed at the
        ''' same position in the other, or every later value is read into the wrong field.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' Serialize the fields of the base classes first.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' (No version required for this entity)

            writer.WriteOptimized(_LgEntId)
            writer.WriteOptimized(_LgEtaId)
            writer.WriteOptimized(_LgNumId)
            writer.WriteOptimized(_LgCodeIdentification)
            writer.WriteOptimized(_LgCleRDO)
            writer.WriteOptimized(_LgCodeInterne)
            writer.WriteOptimized(_LgDateCreat)
            writer.WriteOptimized(_LgDateCess)
            writer.WriteOptimized(_LgMotCess)
            writer.WriteOptimized(_MotCessLibelle)
            writer.WriteOptimized(_LgNote)
            writer.WriteOptimized(_LgNotesVal)
            writer.WriteOptimized(_LgTypAct)
            writer.WriteOptimized(_TypActLibelle)
            writer.WriteOptimized(_LgStatut)
            writer.WriteOptimized(_StatutLibelle)
            ' Written with plain Write rather than WriteOptimized, matched by ReadBoolean on the
            ' read side.
            writer.Write(_Actif)
            writer.WriteOptimized(_LgCrDt)
            writer.WriteOptimized(_LgCreId)
            writer.WriteOptimized(_LgUpD)
            writer.WriteOptimized(_LgModId)
            ' The cached address is written together with its loaded flag. A copy deserialized
            ' with the flag False queries the database again on its first AdresseJuridique read,
            ' while a copy with the flag True keeps the cached value, even Nothing.
            writer.WriteObject(_AdrJuridique)
            writer.Write(_Loaded_AdrJuridique)

        End Sub

        ''' <summary>
        ''' Mirror of InternalSerializeOwnedData: base fields are read first, then this class's
        ''' fields in the same order in which they were written.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            ' Deserialize the fields of the base classes first.
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' (No version required for this entity)

                _LgEntId = .ReadOptimizedString()
                _LgEtaId = .ReadOptimizedString()
                _LgNumId = .ReadOptimizedString()
                _LgCodeIdentification = .ReadOptimizedString()
                _LgCleRDO = .ReadOptimizedString()
                _LgCodeInterne = .ReadOptimizedString()
                _LgDateCreat = .ReadOptimizedDateTime()
                _LgDateCess = .ReadOptimizedDateTime()
                _LgMotCess = .ReadOptimizedString()
                _MotCessLibelle = .ReadOptimizedString()
                _LgNote = .ReadOptimizedString()
                _LgNotesVal = .ReadOptimizedString()
                _LgTypAct = .ReadOptimizedString()
                _TypActLibelle = .ReadOptimizedString()
                _LgStatut = .ReadOptimizedString()
                _StatutLibelle = .ReadOptimizedString()
                _Actif = .ReadBoolean()
                _LgCrDt = .ReadOptimizedDateTime()
                _LgCreId = .ReadOptimizedString()
                _LgUpD = .ReadOptimizedDateTime()
                _LgModId = .ReadOptimizedString()
                ' DirectCast throws if the stored object is not an AdresseBellemex; a stored
                ' Nothing stays Nothing.
                _AdrJuridique = DirectCast(.ReadObject(), AdresseBellemex)
                ' Restores the lazy-load flag, so a copy does not reload an address that the
                ' original had already fetched.
                _Loaded_AdrJuridique = .ReadBoolean()

            End With
        End Sub

#End Region

        ''' <summary>
        ''' Cette propriété retourne le type de l'entité métier.
        ''' </summary>
        ''' <remarks>Ajouté le 09/01/2024.</remarks>
        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                ' Constant label, the same for every instance.
                Return "Lieu Géographique BELLEMEX"
            End Get
        End Property

        ''' <summary>
        ''' Cette propriété retourne l'identité de l'entité métier.
        ''' </summary>
        ''' <remarks>Ajouté le 09/01/2024.</remarks>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The business identity is the database primary key as a string, the same value as
                ' Id.
                Return Id
            End Get
        End Property

#Region " Objet en base de données "

        ''' <summary>
        ''' Nullable text columns become a trimmed string or String.Empty, and nullable dates become
        ''' Date.MinValue. The columns from LgStatut onward have no null check: DBNull.ToString
        ''' yields an empty string, but CBool and CDate throw InvalidCastException on DBNull, so
        ''' Actif, LgCrDt and LgUpD must be non-null in every row.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            ' Check parameters
            '
            If dRow Is Nothing Then Throw New NullReferenceException("dRow")

            ' Set the DataRow index.
            '
            Me.SetObjectDatabasePrimaryKeyValue(dRow("LgId").ToString.Trim)       ' NE PAS METTRE EN MAJUSCULE

            ' Entity fields
            '
            _LgEntId = If(dRow.IsNull("LgEntId"), String.Empty, dRow("LgEntId").ToString.Trim)
            _LgEtaId = If(dRow.IsNull("LgEtaId"), String.Empty, dRow("LgEtaId").ToString.Trim)
            _LgNumId = If(dRow.IsNull("LgNumId"), String.Empty, dRow("LgNumId").ToString.Trim)
            _LgCodeIdentification = If(dRow.IsNull("LgCodeIdentification"), String.Empty, dRow("LgCodeIdentification").ToString.Trim)
            _LgCleRDO = If(dRow.IsNull("LgCleRDO"), String.Empty, dRow("LgCleRDO").ToString.Trim)
            _LgCodeInterne = If(dRow.IsNull("LgCodeInterne"), String.Empty, dRow("LgCodeInterne").ToString.Trim)
            ' Example: a null LgDateCreat gives DateOuverture = Date.MinValue and not an
            ' exception.
            _LgDateCreat = If(dRow.IsNull("LgDateCreat"), Date.MinValue, CDate(dRow("LgDateCreat")))
            _LgDateCess = If(dRow.IsNull("LgDateCess"), Date.MinValue, CDate(dRow("LgDateCess")))
            _LgMotCess = If(dRow.IsNull("LgMotCess"), String.Empty, dRow("LgMotCess").ToString.Trim)
            _MotCessLibelle = If(dRow.IsNull("MotCessLibelle"), String.Empty, dRow("MotCessLibelle").ToString.Trim)
            _LgNote = If(dRow.IsNull("LgNote"), String.Empty, dRow("LgNote").ToString.Trim)
            _LgNotesVal = If(dRow.IsNull("LgNotesVal"), String.Empty, dRow("LgNotesVal").ToString.Trim)
            _LgTypAct = If(dRow.IsNull("LgTypAct"), String.Empty, dRow("LgTypAct").ToString.Trim)
            _TypActLibelle = If(dRow.IsNull("TypActLibelle"), String.Empty, dRow("TypActLibelle").ToString.Trim)
            _LgStatut = dRow("LgStatut").ToString.Trim       ' NE JAMAIS METTRE EN MAJUSCULE
            _StatutLibelle = dRow("StatutLibelle").ToString.Trim       ' NE JAMAIS METTRE EN MAJUSCULE
            ' Precondition: Actif must convert to Boolean, and LgCrDt and LgUpD must convert to
            ' Date.
            _Actif = CBool(dRow("Actif"))
            _LgCrDt = CDate(dRow("LgCrDt"))
            _LgCreId = dRow("LgCreId").ToString.Trim     ' Ne pas mettre en Upper Case (pour que IS_MEMBER fonctionne)
            _LgUpD = CDate(dRow("LgUpD"))
            _LgModId = dRow("LgModId").ToString.Trim     ' Ne pas mettre en Upper Case (pour que IS_MEMBER fonctionne)

            ' Clearing the cached address and its flag means that, after any refill from a row,
            ' the next AdresseJuridique read queries again instead of returning an address from
            ' earlier data.
            _AdrJuridique = Nothing
            _Loaded_AdrJuridique = False

        End Sub

        ''' <summary>
        ''' Re-reads the row for the current Id with the same query as LoadId. It returns Nothing
        ''' when Id is empty, and also when the procedure returns no row.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(Me.Id)
            End Get
        End Property

#End Region

#Region " Propriétés et champs provenant d'bellemex lieu gé (table LIEUGEOGRAPHIQUE) "

        Public ReadOnly Property DateCreation() As Date Implements IBellemexUpdateInfo.DateCreation
            Get
                Return _LgCrDt
            End Get
        End Property
        Public ReadOnly Property CodeUserCreation() As String Implements IBellemexUpdateInfo.CodeUserCreation
            Get
                Return _LgCreId
            End Get
        End Property
        ''' <summary>
        ''' No caching: each read calls Acteur.GetActeur with the stored creator code.
        ''' </summary>
        Public ReadOnly Property ActeurCreation() As Acteur Implements IBellemexUpdateInfo.ActeurCreation
            Get
                Return Acteur.GetActeur(_LgCreId)
            End Get
        End Property
        ''' <summary>
        ''' Resolves the actor on every read and returns String.Empty when no actor matches the
        ''' code, so callers never receive Nothing.
        ''' </summary>
        Public ReadOnly Property UserCreation() As String Implements IBellemexUpdateInfo.UserCreation
            Get
                Dim act = Acteur.GetActeur(_LgCreId)
                If act IsNot Nothing Then
                    Return act.NomPrenom
                Else
                    Return String.Empty
                End If
            End Get
        End Property
        ''' <summary>
        ''' Modification timestamp, read from LgUpD, which must be non-null in the row.
        ''' </summary>
        Public ReadOnly Property DateModification() As Date Implements IBellemexUpdateInfo.DateModification
            Get
                Return _LgUpD
            End Get
        End Property
        Public ReadOnly Property CodeUserModification() As String Implements IBellemexUpdateInfo.CodeUserModification
            Get
                Return _LgModId
            End Get
        End Property
        Public ReadOnly Property ActeurModification() As Acteur Implements IBellemexUpdateInfo.ActeurModification
            Get
                Return Acteur.GetActeur(_LgModId)
            End Get
        End Property
        ''' <summary>
        ''' Same lookup as UserCreation, but using the modifier code.
        ''' </summary>
        Public ReadOnly Property UserModification() As String Implements IBellemexUpdateInfo.UserModification
            Get
                Dim act = Acteur.GetActeur(_LgModId)
                If act IsNot Nothing Then
                    Return act.NomPrenom
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' The primary key set from the LgId column in FillEntityFromDataRow, trimmed but not
        ''' upper-cased.
        ''' </summary>
        Public ReadOnly Property Id() As String
            Get
                Return DatabasePrimaryKeyValue.ToString
            End Get
        End Property
        Public ReadOnly Property EntrepriseId() As String
            Get
                Return _LgEntId
            End Get
        End Property
        Public ReadOnly Property EtablissementId() As String
            Get
                Return _LgEtaId
            End Get
        End Property
        Public ReadOnly Property Numero() As String
            Get
                Return _LgNumId
            End Get
        End Property
        ''' <summary>
        ''' Parses Numero and returns Nothing unless it is exactly the two letters FR followed by
        ''' eight digits. Example: "FR12345678" returns IdentifiantTiers("12345678", Cheptel), while
        ''' "FR1234567A", "fr12345678" and "FR123" all return Nothing. StartsWith is case-sensitive
        ''' here.
        ''' </summary>
        Public ReadOnly Property NumeroCheptel() As IdentifiantTiers
            Get
                If String.IsNullOrEmpty(Numero) Then Return Nothing ' Le numero de cheptel n'est pas renseigné.
                If Not Numero.StartsWith("FR") Then Return Nothing ' Le numero de cheptel ne comporte pas le code pays 'FR'
                If Numero.Length <> 10 Then Return Nothing 'Le numero de cheptel ne comporte pas 10 caractères
                ' Indices 2 through 9 cover the eight characters after the two-letter prefix. The
                ' length check above guarantees that they exist.
                For i = 2 To 9 : If Not Char.IsDigit(Numero.Chars(i)) Then Return Nothing ' Les 8 caractères du numero de cheptel ne sont pas des digit
                Next
                ' Le numéro de cheptel est au bon format.
                Return New IdentifiantTiers(Numero.Substring(2, 8), TypeTiersEnum.Cheptel)
            End Get
        End Property
        Public ReadOnly Property CodeIdentification() As String
            Get
                Return _LgCodeIdentification
            End Get
        End Property
        Public ReadOnly Property CleRdo() As String
            Get
                Return _LgCleRDO
            End Get
        End Property
        Public ReadOnly Property CodeInterne() As String
            Get
                Return _LgCodeInterne
            End Get
        End Property
        ''' <summary>
        ''' Date.MinValue when the source column was null.
        ''' </summary>
        Public ReadOnly Property DateOuverture() As Date
            Get
                Return _LgDateCreat
            End Get
        End Property
        Public ReadOnly Property DateCessation() As Date
            Get
                Return _LgDateCess
            End Get
        End Property
        Public ReadOnly Property CodeMotifCessation() As String
            Get
                Return _LgMotCess
            End Get
        End Property
        Public ReadOnly Property MotifCessation() As String
            Get
                Return _MotCessLibelle
            End Get
        End Property
        Public ReadOnly Property Note() As String
            Get
                Return _LgNote
            End Get
        End Property
        Public ReadOnly Property NotesValidation() As String
            Get
                Return _LgNotesVal
            End Get
        End Property
        Public ReadOnly Property CodeTypeActivite() As String
            Get
                Return _LgTypAct
            End Get
        End Property
        Public ReadOnly Property TypeActivite() As String
            Get
                Return _TypActLibelle
            End Get
        End Property

        ''' <summary>
        ''' Raw status code in its stored case. StatutFicheLibelle gives its label.
        ''' </summary>
        Public ReadOnly Property StatutFiche() As String
            Get
                Return _LgStatut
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

        ''' <summary>
        ''' Passes the current entity, so the address query is made for this place.
        ''' </summary>
        Private Function LoadAdresse(typeAdresse As BellemexAdresseType) As AdresseBellemex
            Return AdresseBellemex.Load(Me, typeAdresse)
        End Function

        Private _AdrJuridique As AdresseBellemex
        Private _Loaded_AdrJuridique As Boolean
        ''' <summary>
        ''' The flag is separate from the value, so a Nothing result is cached too and not queried
        ''' again on each read. Only FillEntityFromDataRow and deserialization reset the cache.
        ''' </summary>
        Public ReadOnly Property AdresseJuridique() As AdresseBellemex
            Get
                If Not _Loaded_AdrJuridique Then
                    _AdrJuridique = LoadAdresse(BellemexAdresseType.Juridique)
                    _Loaded_AdrJuridique = True
                End If
                Return _AdrJuridique
            End Get
        End Property

        ''' <summary>
        ''' Built from Id on each read. Nothing here is cached.
        ''' </summary>
        Public ReadOnly Property LienHttpBellemex As Uri
            Get
                Return BellemexUriBuilder.BuildLieuGeographiqueUri(Me.Id)
            End Get
        End Property

#End Region


#Region " Data access methods "

        ''' <summary>
        ''' A null or empty id returns Nothing without reaching the database. Otherwise it returns
        ''' the single row from the stored procedure, or Nothing when none matches.
        ''' </summary>
        Private Shared Function ReadData(lgId As String) As DataRow
            If String.IsNullOrEmpty(lgId) Then Return Nothing

            Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_LIEUGEOGRAPHIQUE_Id", _
                    New SqlParameter("@LgId", lgId))
        End Function

        ''' <summary>
        ''' Charge une instance de lieu géographique depuis son code identifiant.
        ''' </summary>
        Public Overloads Shared Function LoadId(lgId As String) As LieuGeographique
            ' Nothing for an empty id and Nothing when no row is found, so callers only need to
            ' check for Nothing.
            Dim dRow = LieuGeographique.ReadData(lgId)
            If dRow IsNot Nothing Then
                Return New LieuGeographique(dRow, 1)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Charge une instance de lieu géographique depuis son numéro de tiers.
        ''' </summary>
        Public Overloads Shared Function LoadNumTiers(numTiers As IdentifiantTiers) As LieuGeographique
            ' Only identifiers of type Cheptel are looked up. The "FR" prefix is added to
            ' DBQueryNumber, which reverses what NumeroCheptel strips, so a place whose Numero is
            ' "FR12345678" is found again from its own NumeroCheptel.
            If numTiers Is Nothing Then Return Nothing
            If numTiers.TypeTiers <> TypeTiersEnum.Cheptel Then Return Nothing
            '
            Dim dRow As DataRow = InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_LIEUGEOGRAPHIQUE_NumId", _
                New SqlParameter("@LgNumId", "FR" & numTiers.DBQueryNumber))
            Return If(dRow Is Nothing, Nothing, New LieuGeographique(dRow, rowPosition:=1))
        End Function

        ''' <summary>
        ''' Charge une instance de lieu géographique depuis son code identifiant RVO.
        ''' </summary>
        Public Overloads Shared Function LoadCodeIdentification(codeIdentification As String) As LieuGeographique
            ' Null or empty codes return Nothing without a query. Otherwise the code is passed
            ' unchanged (not trimmed or upper-cased) to the stored procedure.
            If String.IsNullOrEmpty(codeIdentification) Then Return Nothing
            Dim dRow As DataRow = InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_LIEUGEOGRAPHIQUE_CodeIdentification", _
                New SqlParameter("@LgCodeIdentification", codeIdentification))
            Return If(dRow Is Nothing, Nothing, New LieuGeographique(dRow, 1))
        End Function

#End Region

    End Class

End Namespace
