Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports Microsoft.Data.SqlClient

Namespace Belterex
    ''' <summary>
    ''' Gestion du contrat Conseil CL
    ''' </summary>
    <Serializable>
    Public NotInheritable Class ContratConseilCL
        Inherits DataEntity
        Implements ICopyable(Of ContratConseilCL)

#Region "Declaration variables"
        ''' <summary>N° U.L.</summary>
        Private _UL As String
        ''' <summary>Identifiant Cheptel</summary>
        Private _Cheptel As IdentifiantCheptel
        ''' <summary>Code Type Adhésion</summary>
        Private _CodTypAdh As String
        ''' <summary>Libellé Type Adhésion</summary>
        Private _LibTypAdh As String
        ''' <summary>Date debut de contrat</summary>
        Private _DaDeb As Date
        ''' <summary>Date de fin de contrat</summary>
        Private _DaFin As Date
        ''' <summary>Departement</summary>
        Private _Departement As Departement
#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' Private, so instances come only from Load below or from the deserialization constructor.
        ''' </summary>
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
        <SecurityCritical>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
        ''' <summary>
        ''' Serialisation optimisee des donnees de l'entite
        ''' </summary>
        ''' <param name="writer">Writer servant a la serialisation</param>
        ''' <param name="context">Contexte la serialisation</param>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            ' The order of the writes here must match the order of the reads in
            ' InternalDeserializeOwnedData. A new field must be added at the same position in both
            ' methods.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_UL)
            writer.WriteObject(_Cheptel)
            writer.WriteOptimized(_CodTypAdh)
            writer.WriteOptimized(_LibTypAdh)
            ' An open contract keeps _DaFin as Nothing, which is Date.MinValue. That value is
            ' written as is, so ContratClos gives the same answer after deserialization.
            writer.WriteOptimized(_DaDeb)
            writer.WriteOptimized(_DaFin)
            ' The enum is stored as its Int32 value and cast back on read. Renumbering Departement
            ' members would change the meaning of data that is already serialized.
            writer.WriteOptimized(CType(_Departement, Int32))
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
                ' The reads follow the exact write order of InternalSerializeOwnedData; each one
                ' consumes the next value in the stream.
                _UL = .ReadOptimizedString
                _Cheptel = CType(.ReadObject, IdentifiantCheptel)
                _CodTypAdh = .ReadOptimizedString
                _LibTypAdh = .ReadOptimizedString
                _DaDeb = .ReadOptimizedDateTime
                _DaFin = .ReadOptimizedDateTime
                _Departement = CType(.ReadOptimizedInt32(), Departement)
            End With
        End Sub
#End Region

#Region "ICopyable"
        ''' <summary>
        ''' Copy Object
        ''' </summary>
        Public Shadows Function Copy() As ContratConseilCL Implements ICopyable(Of ContratConseilCL).Copy
            ' CopyCore returns the base type, so the cast is needed to expose a typed copy.
            Return CType(CopyCore(), ContratConseilCL)
        End Function
#End Region

#Region "IDataEntityMetier"
        ''' <summary>
        ''' Retourne l'identité metier de l'entite. Si elle retourne "string.Empty"
        ''' elle n'est pas supportee par le type d'entité
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The business identity is the U.L. number alone.
                Return _UL
            End Get
        End Property
        ''' <summary>
        ''' Retourne le type metier de l'entite
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Contrat Conseil CL"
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

            ' ToString on a DBNull value gives an empty string, so a null UL or CodTypAdh becomes
            ' "" instead of failing.
            _UL = dRow.Item("UL").ToString
            ' The country code is fixed to "FR" here. ContratCpb reads the country from the row
            ' instead.
            _Cheptel = New IdentifiantCheptel("FR", dRow.Item("Cheptel").ToString)
            ' The department is derived from the herd identifier, not read from the row. It is
            ' stored in a field so it is serialized with the entity.
            _Departement = _Cheptel.ToDepartement
            _CodTypAdh = dRow.Item("CodTypAdh").ToString
            _LibTypAdh =
                If(Not dRow.IsNull("LibTypAdh"), dRow.Item("LibTypAdh").ToString, [String].Empty)
            ' The start date is mandatory: CDate on a DBNull value throws InvalidCastException.
            _DaDeb = CDate(dRow.Item("DaDeb"))
            ' A null end date is kept as Nothing (Date.MinValue), which ContratClos reads as
            ' "contract still running".
            _DaFin = If(Not dRow.IsNull("DaFin"), CDate(dRow.Item("DaFin")), Nothing)

        End Sub
        ''' <summary>
        ''' Retourne le dataRow lie à l'entité
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reloading is not supported for this entity.
                ThrowNoReloadSupportException() : Return Nothing
            End Get
        End Property
#End Region

#Region "Proprietes"
        Public ReadOnly Property NumeroUL() As String
            Get
                Return _UL
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _Cheptel
            End Get
        End Property

        Public ReadOnly Property CodeTypeAdhesion() As String
            Get
                Return _CodTypAdh
            End Get
        End Property

        Public ReadOnly Property LibelleTypeAdhesion() As String
            Get
                Return _LibTypAdh
            End Get
        End Property

        Public ReadOnly Property DateDebutContrat() As Date
            Get
                Return _DaDeb
            End Get
        End Property

        ''' <summary>
        ''' For an open contract this returns Date.MinValue rather than a null. Test ContratClos
        ''' instead of comparing dates.
        ''' </summary>
        Public ReadOnly Property DateFinContrat() As Date
            Get
                Return _DaFin
            End Get
        End Property

        Public ReadOnly Property Departement() As GallaTor.Objets.References.Departement
            Get
                Return _Departement
            End Get
        End Property

        ''' <summary>
        ''' Cheptel
        ''' </summary>
        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' The herd is loaded again on every access with no caching. Keep the result if you
                ' need it more than once.
                Return Cheptel.Load(_Cheptel)
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type du conseil CL
        ''' </summary>
        ''' <value>
        ''' Retourne la clef primaire du TYPE DE CONSEIL CL
        ''' ou Champs non renseigné si le typé ne peut être défini
        ''' </value>
        Public ReadOnly Property TypeConseilCL() As TypageConseilCL
            Get
                ' The type is looked up from the membership type code on every call.
                Return TypeConseilCLDictionary.GetTypeContratCL(_CodTypAdh)
            End Get
        End Property
        ''' <summary>
        ''' Retourne le libellé du type du conseil CL
        ''' </summary>
        ''' <value>
        ''' Retourne le libellé du TYPE DE CONSEIL CL
        ''' ou Champs non renseigné si le typé ne peut être défini
        ''' </value>
        Public ReadOnly Property LibelleTypeConseilCL() As String
            Get
                ' A new dictionary is built on each call.
                Dim dico As New TypeConseilCLDictionary
                ' An unknown type gives the text "## ERROR ##" instead of an exception, and that
                ' text can reach a display.
                If Not dico.ContainsKey(Me.TypeConseilCL) Then Return "## ERROR ##"
                Return dico.Item(Me.TypeConseilCL)
            End Get
        End Property
        ''' <summary>
        ''' Retourne le type du conseil CL
        ''' </summary>
        ''' <value>
        ''' Retourne la clef primaire du TYPE DE CONSEIL CL
        ''' ou Champs non renseigné si le typé ne peut être défini
        ''' </value>
        Public ReadOnly Property TypeConseilCLSimplifie() As TypageConseilCL
            Get
                ' The simplified type is derived from the full type, not from the stored code
                ' directly.
                Return TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(Me.TypeConseilCL)
            End Get
        End Property
        ''' <summary>
        ''' Retourne le libellé du type du conseil CL
        ''' </summary>
        ''' <value>
        ''' Retourne le libellé du TYPE DE CONSEIL CL
        ''' ou Champs non renseigné si le typé ne peut être défini
        ''' </value>
        Public ReadOnly Property LibelleTypeConseilCLSimplifie() As String
            Get
                Dim dico As New TypeConseilCLDictionary
                ' Same fallback as LibelleTypeConseilCL: an unknown simplified type gives "##
                ' ERROR ##".
                If Not dico.ContainsKey(Me.TypeConseilCLSimplifie) Then Return "## ERROR ##"
                Return dico.Item(Me.TypeConseilCLSimplifie)
            End Get
        End Property

        ''' <summary>
        ''' True when an end date was read. A stored end date equal to Date.MinValue would be
        ''' indistinguishable from a running contract.
        ''' </summary>
        Public ReadOnly Property ContratClos() As Boolean
            Get
                'Pas de date de fin : contrat en cours
                Return Not _DaFin = Nothing
            End Get
        End Property


#End Region

#Region "Methodes partagees"
        ''' <summary>
        ''' Chargement instance
        ''' </summary>
        ''' <param name="chept">Cheptel</param>
        ''' <param name="dtRech">Date recherchée</param>
        ''' <returns>Instance de l'objet ou Nothing si introuvable</returns>
        Public Shared Function Load(chept As Cheptel, dtRech As Date) As ContratConseilCL
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return Load(chept.NumeroCheptel, dtRech)
        End Function
        ''' <summary>
        ''' Chargement instance
        ''' </summary>
        ''' <param name="numeroCheptel">Identifiant du cheptel</param>
        ''' <param name="dtRech">Date recherchée</param>
        ''' <returns>Instance de l'objet ou Nothing si introuvable</returns>
        Public Shared Function Load(numeroCheptel As IdentifiantCheptel, dtRech As Date) As ContratConseilCL
            ' The procedure returns the contract in force for this herd at dtRech. Nothing is
            ' returned when no row matches.
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Dim dr As DataRow = BelterexDataWorker.NewInstance.GetDataRow( _
              CommandType.StoredProcedure, "belterex.sp_get_CL_HIS_ADHCL_ChepDtRech", _
              New SqlParameter("@DtRech", dtRech), _
              New SqlParameter("@Cheptel", numeroCheptel.Numero))
            If (dr Is Nothing) Then Return Nothing
            ' Only the single row returned by the procedure is used.
            Return New ContratConseilCL(dr, 1)
        End Function
#End Region

    End Class
End Namespace
