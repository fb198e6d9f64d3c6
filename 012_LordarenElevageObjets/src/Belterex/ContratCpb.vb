Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Extensions.StringExtensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient

Namespace Belterex

    ''' <summary>
    ''' Contrat CPB
    ''' </summary>
    <Serializable> Public NotInheritable Class ContratCpb
        Inherits DataEntity
        Implements ICopyable(Of ContratCpb)

#Region "Declarations variables"
        ''' <summary>
        ''' Cheptel, start date, race code and contract type together identify the contract.
        ''' ReloadDataRow and ReadData use these four fields.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _DtDebutCPB As Date
        Private _CodeRace As String
        Private _TypeContrat As String
        Private _CodeCps As String
        Private _TypeProg As String
        Private _CodeFinContrat As String
        Private _DtFinCPB As Date

        ''' <summary>
        ''' The signature date is loaded lazily. This flag is separate from the date because Nothing
        ''' is a valid "no signature" result, and the flag stops the lookup from repeating.
        ''' </summary>
        Private _LoadedDtSignatureContrat As Boolean = False
        Private _DtSignatureContrat As Date
#End Region

#Region "Constructeurs"
        Private Sub New(dRow As DataRow, rowPosition As Int32)
            MyBase.New(dRow, rowPosition)
        End Sub
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Serialisation"
        ''' <summary>
        ''' Serialisation specialisee des donnees "privees" de l'entite
        ''' </summary>
        ''' <param name="info">Objet serialize</param>
        ''' <param name="context">Contexte oe la serialisation</param>
        ''' <remarks>
        ''' L'attribut suivant est necessaire, n'en deplaise au compilateur
        ''' </remarks>
        <SecurityCritical> _
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Serialisation optimisee des donnees de l'entite
        ''' </summary>
        ''' <param name="writer">Writer servant a la serialisation</param>
        ''' <param name="context">Contexte la serialisation</param>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            MyBase.InternalSerializeOwnedData(writer, context)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            ' The order of the writes must match the order of the reads in
            ' InternalDeserializeOwnedData.
            writer.WriteObject(_NumeroCheptel)
            writer.WriteOptimized(_DtDebutCPB)
            writer.WriteOptimized(_CodeRace)
            writer.WriteOptimized(_TypeContrat)
            writer.WriteOptimized(_CodeCps)
            writer.WriteOptimized(_TypeProg)
            writer.WriteOptimized(_CodeFinContrat)
            writer.WriteOptimized(_DtFinCPB)

            ' The lazy-load flag and cached date are serialized too, so a deserialized copy does
            ' not look the signature date up again.
            writer.Write(_LoadedDtSignatureContrat)
            writer.WriteOptimized((_DtSignatureContrat))
        End Sub

        ''' <summary>
        ''' Deserialisation optimisee des donnees de l'entite
        ''' </summary>
        ''' <param name="reader">Reader de lecture</param>
        ''' <param name="context">Contexte de la serialisation</param>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' The reads mirror the write order exactly, including the flag before the cached
                ' signature date.
                _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                _DtDebutCPB = .ReadOptimizedDateTime
                _CodeRace = .ReadOptimizedString
                _TypeContrat = .ReadOptimizedString
                _CodeCps = .ReadOptimizedString
                _TypeProg = .ReadOptimizedString
                _CodeFinContrat = .ReadOptimizedString
                _DtFinCPB = .ReadOptimizedDateTime

                _LoadedDtSignatureContrat = .ReadBoolean
                _DtSignatureContrat = .ReadOptimizedDateTime
            End With
        End Sub
#End Region

#Region "ICopyable"
        ''' <summary>
        ''' Copy Object
        ''' </summary>
        Public Shadows Function Copy() As ContratCpb Implements ICopyable(Of ContratCpb).Copy
            Return CType(CopyCore(), ContratCpb)
        End Function
#End Region

#Region "IDataEntityMetier"
        ''' <summary>
        ''' Retourne l'identité metier de l'entite. Si elle retourne "string.Empty"
        ''' elle n'est pas supportee par le type d'entité
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Combines herd identifier, race code and start date, as in "{cheptel}-{race}
                ' [{start date}]". The contract type is not part of it.
                Return "{0}-{1} [{2}]".ToFormatInvariant(_NumeroCheptel.ToString, _CodeRace, _DtDebutCPB.ToShortDateString)
            End Get
        End Property
        ''' <summary>
        ''' Retourne le type metier de l'entite
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Contrat C.P.B"
            End Get
        End Property
#End Region

#Region "Chargement en Rowframe"
        ''' <summary>
        ''' Remplit l'entete l'objet courant à partir d'un DataRow
        ''' </summary>
        ''' <param name="dRow">DataRow contenant les données</param>
        ''' <param name="rowPosition">Numéro de la ligne à traiter</param>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Int32)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")
            ' The country code comes from the row, unlike ContratConseilCL, which fixes it to
            ' "FR".
            _NumeroCheptel = New IdentifiantCheptel(dRow.Item("CpCheptel").ToString, dRow.Item("Cheptel").ToString)
            ' The start date is mandatory: CDate on a DBNull value throws InvalidCastException.
            _DtDebutCPB = CDate(dRow.Item("TDDebCon"))
            _CodeRace = dRow.Item("CodeRace").ToString
            _TypeContrat = dRow.Item("TypeContrat").ToString
            _CodeCps = If(Not dRow.IsNull("CodeCps"), dRow.Item("CodeCps").ToString, [String].Empty)
            ' Only TypeProg is trimmed. The other codes keep any padding from the database.
            _TypeProg = If(Not dRow.IsNull("TypeProg"), dRow.Item("TypeProg").ToString.Trim, [String].Empty)
            _CodeFinContrat = If(Not dRow.IsNull("CodeFinContrat"), dRow.Item("CodeFinContrat").ToString, [String].Empty)
            ' A null end date is kept as Nothing (Date.MinValue), which ContratClos reads as
            ' "contract still running".
            _DtFinCPB = If(Not dRow.IsNull("TDFinCon"), CDate(dRow.Item("TDFinCon")), Nothing)
            ' Resetting the cache on every fill makes a reloaded entity fetch its signature date
            ' again.
            _LoadedDtSignatureContrat = False
            _DtSignatureContrat = Nothing
        End Sub
        ''' <summary>
        ''' Retourne le dataRow lie à l'entité
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' ReadData takes the start date before the race code; keep that argument order
                ' when editing.
                Return ReadData(_NumeroCheptel, _DtDebutCPB, _CodeRace, _TypeContrat)
            End Get
        End Property
#End Region

#Region "Proprietes"
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property DateDebutContrat() As Date
            Get
                Return _DtDebutCPB
            End Get
        End Property

        Public ReadOnly Property CodeRace() As String
            Get
                Return _CodeRace
            End Get
        End Property

        Public ReadOnly Property TypeContrat() As String
            Get
                Return _TypeContrat
            End Get
        End Property

        Public ReadOnly Property CodeCps() As String
            Get
                Return _CodeCps
            End Get
        End Property

        Public ReadOnly Property TypeProg() As String
            Get
                Return _TypeProg
            End Get
        End Property

        Public ReadOnly Property CodeFinContrat() As String
            Get
                Return _CodeFinContrat
            End Get
        End Property

        Public ReadOnly Property DateFinContrat() As Date
            Get
                Return _DtFinCPB
            End Get
        End Property

        ''' <summary>Cheptel</summary>
        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' The herd is loaded again on every access with no caching.
                Return Cheptel.Load(_NumeroCheptel)
            End Get
        End Property

        ''' <summary>Contrat Cloturé</summary>
        Public ReadOnly Property ContratClos() As Boolean
            Get
                ' A stored end date equal to Date.MinValue would be read as an open contract.
                Return Not _DtFinCPB = Nothing
            End Get
        End Property

        ''' <summary>
        ''' Date de Signature du contrat CPB
        ''' </summary>
        ''' <value>Date de Signature du contrat CPB</value>
        Public ReadOnly Property DateSignatureContratCpb() As Date
            Get
                If Not _LoadedDtSignatureContrat Then
                    ' The date comes from InfoCheptel, not from the contract row. When no
                    ' InfoCheptel exists, Nothing is cached and no further lookup is tried.
                    Dim infoC As InfoCheptel = InfoCheptel.Load(NumeroCheptel)
                    _DtSignatureContrat = If(infoC Is Nothing, Nothing, infoC.DateSignatureContratCpb)
                    _LoadedDtSignatureContrat = True
                End If
                Return _DtSignatureContrat
            End Get
        End Property

#End Region

#Region "Methodes partagees"
        ''' <summary>
        ''' Lecture des donnees
        ''' </summary>
        ''' <param name="numeroCheptel">Numeor du cheptel</param>
        ''' <param name="codeRace">Code Race</param>
        ''' <param name="dtDebut">Date de début du contrat</param>
        ''' <param name="typeContrat">Type de contrat (ONAB, CPB, ...)</param>
        Private Shared Function ReadData(numeroCheptel As IdentifiantCheptel, dtDebut As Date, codeRace As String, typeContrat As String) As DataRow
            ' Returns no row rather than throwing, so ReloadDataRow on an entity without an
            ' identifier yields Nothing.
            If (numeroCheptel Is Nothing) Then
                Return Nothing
            End If
            Return BelterexDataWorker.NewInstance.GetDataRow( _
                CommandType.StoredProcedure, "belterex.sp_get_ECB", _
                New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                New SqlParameter("@Cheptel", numeroCheptel.Numero), _
                New SqlParameter("@dtDebut", dtDebut), _
                New SqlParameter("@CodeRace", codeRace), _
                New SqlParameter("@TypeContrat", typeContrat))

        End Function

        ''' <summary>
        ''' Chargement instance
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant du cheptel</param>
        ''' <param name="dtDebut">Date de début du contrat</param>
        ''' <param name="codeRace">Code race</param>
        ''' <param name="typeContrat">Type de contrat (CPB, ...)</param>
        ''' <returns>Instance de l'objet ou Nothing si introuvable</returns>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel, dtDebut As Date, codeRace As String, typeContrat As String) As ContratCpb
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            ' Both Load and ReloadDataRow use this query, so a row found here can be reloaded with
            ' the same keys.
            Dim dr As DataRow = ReadData(numeroCheptel, dtDebut, codeRace, typeContrat)
            If (dr Is Nothing) Then Return Nothing
            Return New ContratCpb(dr, 1)
        End Function
#End Region

    End Class
End Namespace
