' Represents one weighing contract row from the belterex database, keyed by country, unit and
' start date, and exposes its columns as read-only properties. Instances come only from the shared
' Load methods. These run a stored procedure for a herd number and a search date, then build the
' entity from the returned row through FillEntityFromDataRow. The fast-serializer overrides write
' and read the same fields in the same order, so the two lists must change together. The derived
' properties reach other entities on each call: the Cheptel, the UniteLaitiere and the protocol
' dictionary.
Namespace Belterex

<Serializable()> _
Public NotInheritable Class ContratPeseeCL
    Inherits GallaTor.Objets.Core.DataEntity
    Implements GallaTor.Objets.Core.ICopyable(Of ContratPeseeCL)

#Region " Variables testables (représentent la table) "

#Region " PRIMARY KEY "

    ''' <summary>
    ''' Together with _UL and _AdhCLDeb this forms the key noted in the column comments, yet only
    ''' _UL is returned as IdentiteEntiteMetier.
    ''' </summary>
    Private _CodPays As String '-- PK
    Private _UL As String '-- PK
    Private _AdhCLDeb As Date '-- PK

#End Region

    Private _NatureContrat As String '-- NOT NULL
    Private _CodRespMesur As String '-- NOT NULL
    ''' <summary>
    ''' This is a nullable column; FillEntityFromDataRow stores String.Empty for DBNull, so after
    ''' loading from a row it is never Nothing.
    ''' </summary>
    Private _CodRobTrai As String '-- NULL
    Private _FRPACL As String '-- NOT NULL
    Private _LibRobTrai As String '-- NOT NULL
    ''' <summary>
    ''' Holds Date.MinValue when the column is NULL, and ContratClos tests against exactly that
    ''' value.
    ''' </summary>
    Private _AdhCLFin As Date
    Private _CodPreRobTrai As Boolean '-- NOT NULL
    Private _SectCL As String
    ''' <summary>
    ''' Built with the fixed country "FR" from the Cheptel column; it is also the source of
    ''' _Departement and the key for the Cheptel and UniteLaitiere lookups.
    ''' </summary>
    Private _Cheptel As IdentifiantCheptel '-- NOT NULL
    ''' <summary>
    ''' Derived from _Cheptel at load rather than read from a column, and serialized as its Int32
    ''' value.
    ''' </summary>
    Private _Departement As GallaTor.Objets.References.Departement

#End Region


#Region " Constructeurs "

    ''' <summary>
    ''' Row-based constructor reached through Load, which passes rowPosition 1; the row itself is
    ''' handed to the base class.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    '''' <summary>
    '''' Private Ctor. for serialization
    '''' </summary>
    Private Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
    End Sub


    '''' <summary>
    '''' Override InternalSerializeOwnedData : entry point to serialize owned data
    '''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData( _
    ByVal writer As GallaTor.FastSerializer.SerializationWriter, _
    ByVal context As Object _
    )
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        Else
            ' Base data is written first, then this class's fields. InternalDeserializeOwnedData
            ' reads them back in exactly this order with matching optimized types, so adding,
            ' removing or reordering a field here must be mirrored there, or every later field is
            ' misread.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(Me._CodPays)
            writer.WriteOptimized(Me._UL)
            writer.WriteOptimized(Me._AdhCLDeb)
            writer.WriteOptimized(Me._NatureContrat)
            writer.WriteOptimized(Me._CodRespMesur)
            writer.WriteOptimized(Me._CodRobTrai)
            writer.WriteOptimized(Me._FRPACL)
            writer.WriteOptimized(Me._LibRobTrai)
            writer.WriteOptimized(Me._AdhCLFin)
            ' The Boolean goes through plain Write and is read with ReadBoolean, not through an
            ' optimized pair.
            writer.Write(Me._CodPreRobTrai)
            writer.WriteOptimized(Me._SectCL)
            ' The identifier is written as a general object and restored with ReadObject plus
            ' DirectCast.
            writer.WriteObject(Me._Cheptel)
            ' The enum is stored as its Int32 value and cast back on read, so renumbering the enum
            ' members would change what earlier streams decode to.
            writer.WriteOptimized(CInt(Me._Departement))
        End If
    End Sub

    '''' <summary>
    '''' Override InternalDeserializeOwnedData : entry point to deserialize owned data
    '''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData( _
    ByVal reader As GallaTor.FastSerializer.SerializationReader, _
    ByVal context As Object _
    )
        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        Else
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                Me._CodPays = .ReadOptimizedString()
                Me._UL = .ReadOptimizedString()
                Me._AdhCLDeb = .ReadOptimizedDateTime()
                Me._NatureContrat = .ReadOptimizedString()
                Me._CodRespMesur = .ReadOptimizedString()
                Me._CodRobTrai = .ReadOptimizedString()
                Me._FRPACL = .ReadOptimizedString()
                Me._LibRobTrai = .ReadOptimizedString()
                Me._AdhCLFin = .ReadOptimizedDateTime()
                Me._CodPreRobTrai = .ReadBoolean()
                Me._SectCL = .ReadOptimizedString()
                Me._Cheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                Me._Departement = CType(.ReadOptimizedInt32(), GallaTor.Objets.References.Departement)
            End With
        End If
    End Sub

#End Region

#Region " Public properties "

    Public Function Copy() As ContratPeseeCL Implements GallaTor.Objets.Core.ICopyable(Of ContratPeseeCL).Copy
        ' Relies on the base CopyCore and casts its result to this type.
        Return DirectCast(MyBase.CopyCore(), ContratPeseeCL)
    End Function

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' Only the unit number identifies the entity here; country and start date are not
            ' included.
            Return Me._UL
        End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Contrat Peséee CL"
        End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
        Else
            ' Columns read without an IsNull check are expected to be present and non-null,
            ' because CDate and CBool on DBNull raise InvalidCastException.
            Me._CodPays = dRow.Item("CodPays").ToString
            Me._UL = dRow.Item("UL").ToString
            Me._AdhCLDeb = CDate(dRow.Item("AdhCLDeb"))
            Me._NatureContrat = dRow.Item("NatureContrat").ToString
            Me._CodRespMesur = dRow.Item("CodRespMesur").ToString
            ' CodRobTrai, AdhCLFin and SectCL are the nullable columns. NULL becomes String.Empty
            ' or Date.MinValue, so the later properties need no null checks.
            Me._CodRobTrai = (If(dRow.IsNull("CodRobTrai"), String.Empty, dRow.Item("CodRobTrai").ToString))
            ' Trimmed at load; FrequencePassage trims again, which changes nothing for values
            ' loaded here.
            Me._FRPACL = dRow.Item("FRPACL").ToString.Trim
            Me._LibRobTrai = dRow.Item("LibRobTrai").ToString
            Me._AdhCLFin = (If(dRow.IsNull("AdhCLFin"), Date.MinValue, CDate(dRow.Item("AdhCLFin"))))
            Me._CodPreRobTrai = CBool(dRow.Item("CodPreRobTrai"))
            Me._SectCL = (If(dRow.IsNull("SectCL"), String.Empty, dRow.Item("SectCL").ToString))
            ' Every contract's herd identifier gets the country "FR", whatever CodPays holds.
            ' Departement is then computed from that identifier, so both depend on this line.
            Me._Cheptel = New IdentifiantCheptel("FR", dRow.Item("Cheptel").ToString)
            Me._Departement = Me._Cheptel.ToDepartement()
        End If
    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            ' Reload is delegated to the base helper named for refusing it; Return Nothing is
            ' reached only if that helper returns.
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property

#Region " tableau de bord "

#Region " attributs BD "

    Public ReadOnly Property PaysUL() As String
        Get
            Return Me._CodPays
        End Get
    End Property

    Public ReadOnly Property NumeroUL() As String
        Get
            Return Me._UL
        End Get
    End Property

    Public ReadOnly Property DateDebutContrat() As Date
        Get
            Return Me._AdhCLDeb
        End Get
    End Property

    Public ReadOnly Property NatureContrat() As String
        Get
            Return Me._NatureContrat
        End Get
    End Property

    Public ReadOnly Property ResponsableMesure() As String
        Get
            Return Me._CodRespMesur
        End Get
    End Property

    ''' <summary>
    ''' Renvoie la valeur du code TRAITE OBSERVE lorsque nécessaire, string.Empty sinon
    ''' </summary>
    Public ReadOnly Property CodeNombreTraiteObserve() As String
        Get
            Return Me._CodRobTrai
        End Get
    End Property

    Public ReadOnly Property FrequencePassage() As String
        Get
            Return Me._FRPACL.Trim()
        End Get
    End Property

    ''' <summary>
    ''' Renvoie parmi { Observé,Non observé,Robotique }
    ''' </summary>
    Public ReadOnly Property LibelleNombreTraiteObserve() As String
        Get
            Return Me._LibRobTrai
        End Get
    End Property

    Public ReadOnly Property DateFinContrat() As Date
        Get
            Return Me._AdhCLFin
        End Get
    End Property

    Public ReadOnly Property PresenceRobot() As Boolean
        Get
            Return Me._CodPreRobTrai
        End Get
    End Property

    Public ReadOnly Property Secteur() As String
        Get
            Return Me._SectCL
        End Get
    End Property

    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
        Get
            Return Me._Cheptel
        End Get
    End Property

    Public ReadOnly Property Departement() As GallaTor.Objets.References.Departement
        Get
            Return Me._Departement
        End Get
    End Property

#End Region

#End Region

#Region " Logique métier "

    ''' <summary>
    ''' Récupère éventuellement l'entrée de cheptel rattachée.
    ''' </summary>
    Public ReadOnly Property Cheptel() As Cheptel
        Get
            '-- pas de stratégie de cache ici, c'est inutile.
            Return Lordaren.Elevage.Objets.Belterex.Cheptel.Load(Me._Cheptel)
        End Get
    End Property

    ''' <summary>
    ''' Détermine et récupère le type de contrat associé.
    ''' </summary>
    Public ReadOnly Property TypeProtocolePeseeCL() As TypageProtocolePeseeCL
        Get
            Dim ecl As UniteLaitiere
            Dim codeClef As Boolean

            ' Each read of this property loads the UniteLaitiere for the herd; no result is kept
            ' between calls.
            ecl = UniteLaitiere.Load(Me._Cheptel)
            ' A missing unit counts as CodeClef False, so the lookup still runs; for example, no
            ' unit found gives GetTypeContratCL(_CodRespMesur, _CodRobTrai, _FRPACL, False).
            codeClef = (Not ecl Is Nothing AndAlso ecl.CodeClef)

            ' The protocol type is chosen from _CodRespMesur, _CodRobTrai (String.Empty when
            ' NULL), _FRPACL as trimmed at load, and codeClef.
            Return DictionarySpecialized.TypeProtocolePeseeCLDictionary.GetTypeContratCL( _
            Me._CodRespMesur, Me._CodRobTrai, Me._FRPACL, codeClef _
            )
        End Get
    End Property

    ''' <summary>
    ''' Détermine le libellé du type de contrat associé.
    ''' </summary>
    Public ReadOnly Property LibelleTypeProtocolePeseeCL() As String
        Get
            ' A new dictionary instance is built on every call, and TypeProtocolePeseeCL is
            ' evaluated twice below, each time loading the UniteLaitiere again.
            With New DictionarySpecialized.TypeProtocolePeseeCLDictionary()
                If .ContainsKey(Me.TypeProtocolePeseeCL) Then
                    Return .Item(Me.TypeProtocolePeseeCL)
                Else
                    ' When the type has no entry, this fixed marker text is returned instead of
                    ' throwing.
                    Return "## ERROR ##"
                End If
            End With
        End Get
    End Property

    Public ReadOnly Property ContratClos() As Boolean
        Get
            ' In VB, Nothing for a Date is Date.MinValue, the value stored for a NULL AdhCLFin. So
            ' a NULL end date gives False, and any stored end date gives True.
            Return Me._AdhCLFin <> Nothing
        End Get
    End Property

#End Region

#End Region

    Public Shared Function Load(ByVal chept As Cheptel, ByVal dtRech As Date) As ContratPeseeCL
        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            ' Delegates with the herd's NumeroCheptel; if that is Nothing, the other overload
            ' throws.
            Return ContratPeseeCL.Load(chept.NumeroCheptel, dtRech)
        End If
    End Function

    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtRech As Date) As ContratPeseeCL
        Dim dr As DataRow

        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else

            ' The stored procedure receives the search date and the herd's Numero, and GetDataRow
            ' yields a single row. Which contract matches that date is decided in the database.
            dr = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance().GetDataRow( _
            CommandType.StoredProcedure, _
            "belterex.sp_get_CL_CONTRAT_ChepDtRech", _
            New Microsoft.Data.SqlClient.SqlParameter("@DtRech", dtRech), _
            New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero) _
            )

            If (Not dr Is Nothing) Then
                ' rowPosition 1 marks the single fetched row. Nothing is returned when no contract
                ' matches, so callers must test for it.
                Return New ContratPeseeCL(dr, 1)
            Else
                Return Nothing
            End If
        End If
    End Function

End Class

End Namespace
