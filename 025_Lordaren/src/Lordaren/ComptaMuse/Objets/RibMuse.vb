' Represents one bank account record of a third party in an accounting: bank and branch codes,
' account number and key, IBAN, BIC and SEPA mandate, each exposed as a read-only property. Three
' entry points find a row, and each builds the entity only when a stored procedure of the muse
' schema returns a row; otherwise it returns Nothing. Load with an accounting uses the
' establishment code from the accounting options at the DT_MUSE_ARRET date. Load with a PieceVente
' uses the piece's own codes. LoadForInitSepa matches on IBAN and payment mode instead of the rib
' number. The FastSerializer methods write and read the fields in one fixed order, which both must
' keep.
Imports Microsoft.Data.SqlClient
Imports GallaTor
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports System.Security
Imports System.Runtime.Serialization

Namespace Lordaren.ComptaMuse.Objets

#Region "Entity Class"

    ''' <summary>
    ''' No property has a setter, and both constructors are private. Instances come only from the
    ''' shared loaders or from deserialization.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class RibMuse
        Inherits DataEntity

        Implements ICopyable(Of RibMuse)

#Region "Proprietes Membres"

        'Propriétés membres
        Private _CdComptabilite As String
        Private _COETAB As String
        Private _NATIER As String
        Private _COTIER As String
        ''' <summary>
        ''' Integer part of the key. ReadData, ReloadDataRow and IdentiteEntiteMetier all combine it
        ''' with the nature code and the third-party code.
        ''' </summary>
        Private _NUMRIB As Integer
        Private _STARIB As String
        Private _COUTIL As String
        Private _MOPAIE As String
        Private _DEPAIE As Integer
        Private _JOPAIE As Integer
        Private _COBANQ As String
        Private _COGUIC As String
        Private _LIBANQ As String
        Private _NUCOMP As String
        Private _CLERIB As String
        Private _INCOMP As String
        Private _COMMEN As String
        Private _ZOCOCH As String
        ''' <summary>
        ''' The date fields are stored as integers. They are converted with ToOracleDate only when
        ''' the matching Date property is read.
        ''' </summary>
        Private _DADEVA As Integer
        Private _DAFIVA As Integer
        Private _NUIBAN As String
        Private _NUMBIC As String
        Private _NUMAND As String
        Private _DADEUT As Integer
        Private _TYDEPR As String
        Private _COTYMA As String


#End Region

#Region "Constructeurs"


        ''' <summary>
        ''' Called only by the shared loaders, always with position 1. The row goes straight to the
        ''' DataEntity base constructor.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub


        ''' <summary>
        ''' Required by standard .NET serialization for a Serializable type. Restoring the state is
        ''' left to the base class.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Only forwards to the base implementation and adds nothing to info.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub


        ''' <summary>
        ''' Writes the base data first, then the fields in a fixed sequence.
        ''' InternalDeserializeOwnedData reads back the identical sequence. Any added, removed,
        ''' reordered or retyped field must change both methods at the same position, or every later
        ''' value is misread.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_COETAB)
            writer.WriteOptimized(_NATIER)
            writer.WriteOptimized(_COTIER)
            ' The integer fields use the Int32 overload. They must be matched by
            ' ReadOptimizedInt32 at the same positions in the reader.
            writer.WriteOptimized(_NUMRIB)
            writer.WriteOptimized(_STARIB)
            writer.WriteOptimized(_COUTIL)
            writer.WriteOptimized(_MOPAIE)
            writer.WriteOptimized(_DEPAIE)
            writer.WriteOptimized(_JOPAIE)
            writer.WriteOptimized(_COBANQ)
            writer.WriteOptimized(_COGUIC)
            writer.WriteOptimized(_LIBANQ)
            writer.WriteOptimized(_NUCOMP)
            writer.WriteOptimized(_CLERIB)
            writer.WriteOptimized(_INCOMP)
            writer.WriteOptimized(_COMMEN)
            writer.WriteOptimized(_ZOCOCH)
            writer.WriteOptimized(_DADEVA)
            writer.WriteOptimized(_DAFIVA)
            writer.WriteOptimized(_NUIBAN)
            writer.WriteOptimized(_NUMBIC)
            writer.WriteOptimized(_NUMAND)
            writer.WriteOptimized(_DADEUT)
            writer.WriteOptimized(_TYDEPR)
            writer.WriteOptimized(_COTYMA)

        End Sub


        ''' <summary>
        ''' Base data is read first, mirroring the writer.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _CdComptabilite = .ReadOptimizedString
                _COETAB = .ReadOptimizedString
                _NATIER = .ReadOptimizedString
                _COTIER = .ReadOptimizedString
                _NUMRIB = .ReadOptimizedInt32
                _STARIB = .ReadOptimizedString
                _COUTIL = .ReadOptimizedString
                _MOPAIE = .ReadOptimizedString
                _DEPAIE = .ReadOptimizedInt32
                _JOPAIE = .ReadOptimizedInt32
                _COBANQ = .ReadOptimizedString
                _COGUIC = .ReadOptimizedString
                _LIBANQ = .ReadOptimizedString
                _NUCOMP = .ReadOptimizedString
                _CLERIB = .ReadOptimizedString
                _INCOMP = .ReadOptimizedString
                _COMMEN = .ReadOptimizedString
                _ZOCOCH = .ReadOptimizedString
                _DADEVA = .ReadOptimizedInt32
                _DAFIVA = .ReadOptimizedInt32
                _NUIBAN = .ReadOptimizedString
                _NUMBIC = .ReadOptimizedString
                _NUMAND = .ReadOptimizedString
                _DADEUT = .ReadOptimizedInt32
                _TYDEPR = .ReadOptimizedString
                _COTYMA = .ReadOptimizedString
            End With
        End Sub

#End Region

#Region "Copy"


        ''' <summary>
        ''' Shadows the base Copy so callers get a RibMuse directly. The copying itself is done by
        ''' CopyCore.
        ''' </summary>
        Public Shadows Function Copy() As RibMuse Implements ICopyable(Of RibMuse).Copy
            Return CType(Me.CopyCore(), RibMuse)
        End Function

#End Region

#Region "Proprietes"


        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Joins the nature code, the third-party code and the rib number with " - ", using
                ' culture-invariant formatting. The number is rendered by ToNumberFixedString with
                ' a width of 4.
                Return "{0} - {1} - {2}".ToFormatInvariant(_NATIER, _COTIER, _NUMRIB.ToNumberFixedString(4))
            End Get
        End Property


        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Rib Muse"
            End Get
        End Property


        ''' <summary>
        ''' Text columns go through ToString, so a DBNull becomes an empty string. The integer
        ''' columns go through CInt, which throws InvalidCastException on DBNull, so those columns
        ''' must be non-null in every procedure result.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            'Remplissage des propriétés membres
            _CdComptabilite = dRow.Item("CdComptabilite").ToString
            _COETAB = dRow.Item("COETAB").ToString
            _NATIER = dRow.Item("NATIER").ToString
            _COTIER = dRow.Item("COTIER").ToString
            _NUMRIB = CInt(dRow.Item("NUMRIB"))
            _STARIB = dRow.Item("STARIB").ToString
            _COUTIL = dRow.Item("COUTIL").ToString
            _MOPAIE = dRow.Item("MOPAIE").ToString
            _DEPAIE = CInt(dRow.Item("DEPAIE"))
            _JOPAIE = CInt(dRow.Item("JOPAIE"))
            _COBANQ = dRow.Item("COBANQ").ToString
            _COGUIC = dRow.Item("COGUIC").ToString
            _LIBANQ = dRow.Item("LIBANQ").ToString
            _NUCOMP = dRow.Item("NUCOMP").ToString
            _CLERIB = dRow.Item("CLERIB").ToString
            _INCOMP = dRow.Item("INCOMP").ToString
            _COMMEN = dRow.Item("COMMEN").ToString
            _ZOCOCH = dRow.Item("ZOCOCH").ToString
            _DADEVA = CInt(dRow.Item("DADEVA"))
            _DAFIVA = CInt(dRow.Item("DAFIVA"))
            _NUIBAN = dRow.Item("NUIBAN").ToString
            _NUMBIC = dRow.Item("NUMBIC").ToString
            _NUMAND = dRow.Item("NUMAND").ToString
            _DADEUT = CInt(dRow.Item("DADEUT"))
            _TYDEPR = dRow.Item("TYDEPR").ToString
            _COTYMA = dRow.Item("COTYMA").ToString

        End Sub

        ''' <summary>
        ''' Re-reads the row using the five key values stored at the last fill. It does not consult
        ''' the accounting options again.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return RibMuse.ReadData(_CdComptabilite, _COETAB, _NATIER, _COTIER, _NUMRIB)
            End Get
        End Property


        'Propriétés primaires

        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return Me._CdComptabilite
            End Get
        End Property


        ''' <summary>
        ''' Looked up on every access and never cached. Returns Nothing when the stored accounting
        ''' code is unknown.
        ''' </summary>
        Public ReadOnly Property Comptabilite() As InterServices.Objets.Comptabilite
            Get
                If InterServices.Objets.Comptabilite.ComptabiliteExists(_CdComptabilite) Then
                    Return InterServices.Objets.Comptabilite.GetComptabilite(_CdComptabilite)
                Else
                    Return Nothing
                End If
            End Get
        End Property


        Public ReadOnly Property CodeEtablissement() As String
            Get
                Return Me._COETAB
            End Get
        End Property


        Public ReadOnly Property NatureTiers() As String
            Get
                Return Me._NATIER
            End Get
        End Property


        Public ReadOnly Property CodeTiers() As String
            Get
                Return Me._COTIER
            End Get
        End Property


        Public ReadOnly Property NumeroRib() As Integer
            Get
                Return Me._NUMRIB
            End Get
        End Property


        Public ReadOnly Property StatutRib() As String
            Get
                Return Me._STARIB
            End Get
        End Property


        Public ReadOnly Property CodeUtilisation() As String
            Get
                Return Me._COUTIL
            End Get
        End Property


        Public ReadOnly Property ModePaiement() As String
            Get
                Return Me._MOPAIE
            End Get
        End Property


        Public ReadOnly Property DelaiPaiement() As Integer
            Get
                Return Me._DEPAIE
            End Get
        End Property


        Public ReadOnly Property JourPaiement() As Integer
            Get
                Return Me._JOPAIE
            End Get
        End Property


        Public ReadOnly Property CodeBanque() As String
            Get
                Return Me._COBANQ
            End Get
        End Property


        Public ReadOnly Property CodeGuichet() As String
            Get
                Return Me._COGUIC
            End Get
        End Property


        Public ReadOnly Property LibelleBanque() As String
            Get
                Return Me._LIBANQ
            End Get
        End Property


        Public ReadOnly Property NumeroCompte() As String
            Get
                Return Me._NUCOMP
            End Get
        End Property


        Public ReadOnly Property CleRib() As String
            Get
                Return Me._CLERIB
            End Get
        End Property


        Public ReadOnly Property IntituleCompte() As String
            Get
                Return Me._INCOMP
            End Get
        End Property


        Public ReadOnly Property Commentaire() As String
            Get
                Return Me._COMMEN
            End Get
        End Property


        Public ReadOnly Property ZoneACocher() As String
            Get
                Return Me._ZOCOCH
            End Get
        End Property


        ''' <summary>
        ''' Converted from the stored integer with ToOracleDate on each read. DateFinValidite and
        ''' DateDebutUtilisation work the same way.
        ''' </summary>
        Public ReadOnly Property DateDebutValidite() As Date
            Get
                Return Me._DADEVA.ToOracleDate
            End Get
        End Property


        Public ReadOnly Property DateFinValidite() As Date
            Get
                Return Me._DAFIVA.ToOracleDate
            End Get
        End Property


        Public ReadOnly Property NumeroIban() As String
            Get
                Return Me._NUIBAN
            End Get
        End Property


        Public ReadOnly Property NumeroBic() As String
            Get
                Return Me._NUMBIC
            End Get
        End Property


        Public ReadOnly Property NumeroMandatSepa() As String
            Get
                Return Me._NUMAND
            End Get
        End Property


        Public ReadOnly Property DateDebutUtilisation() As Date
            Get
                Return Me._DADEUT.ToOracleDate
            End Get
        End Property


        Public ReadOnly Property TypePrelevement() As String
            Get
                Return Me._TYDEPR
            End Get
        End Property


        Public ReadOnly Property TypeMandatSepa() As String
            Get
                Return Me._COTYMA
            End Get
        End Property


#End Region

#Region "Shared"

        ''' <summary>
        ''' Reads one row by the full five-part key. Every caller treats a Nothing result as "no
        ''' such account".
        ''' </summary>
        Private Shared Function ReadData(ByVal codeCompta As String, ByVal codeEtablissement As String, ByVal natureTiers As String, ByVal codeTiers As String, ByVal numRib As Integer) As DataRow
            Dim worker As InterServices.Data.InterServicesDataWorker = _
                InterServices.Data.InterServicesDataWorker.NewInstance

            Dim params() As SqlParameter = New SqlParameter() { _
                New SqlParameter("@CdComptabilite", codeCompta), _
                New SqlParameter("@COETAB", codeEtablissement), _
                New SqlParameter("@NATIER", natureTiers), _
                New SqlParameter("@COTIER", codeTiers), _
                New SqlParameter("@NUMRIB", numRib)}

            Return worker.GetDataRow(CommandType.StoredProcedure, "muse.sp_get_MS_RIB_Pk", params)
        End Function

        ''' <summary>
        ''' The establishment code comes from the options valid at the DT_MUSE_ARRET date.
        ''' dtArret.Value throws InvalidOperationException when that parameter holds no date.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal compta As InterServices.Objets.Comptabilite, ByVal natureTiers As String, ByVal codeTiers As String, ByVal numRib As Integer) As RibMuse
            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            Dim dtArret As Date? = InterServices.Objets.RefParamDivers.GetDateParam("DT_MUSE_ARRET")

            Dim options As InterServices.Objets.OptionsComptabilite = compta.GetOptions(dtArret.Value)
            Dim dRow As DataRow = ReadData(compta.IdComptabilite, options.MuseCodeEtablissement, natureTiers, codeTiers, numRib)

            If dRow Is Nothing Then
                Return Nothing
            Else
                Return New RibMuse(dRow, 1)
            End If
        End Function


        ''' <summary>
        ''' Every key part, including the establishment code and the rib number (RibTiers), is taken
        ''' from the piece itself. This overload therefore needs no Comptabilite object and never
        ''' consults DT_MUSE_ARRET.
        ''' </summary>
        Public Overloads Shared Function Load(ByVal pve As PieceVente) As RibMuse
            If pve Is Nothing Then Throw New ArgumentNullException("pve")

            Dim dRow As DataRow = ReadData(pve.CodeComptabilite, pve.CodeEtablissement, pve.NatureTiers, pve.CodeTiers, pve.RibTiers)

            If dRow Is Nothing Then
                Return Nothing
            Else
                Return New RibMuse(dRow, 1)
            End If
        End Function

#End Region

#Region "Specifique Initialisation Fichier SEPA"

        ''' <summary>
        ''' pve.Comptabilite is passed through unchanged. If it is Nothing, InternalLoadForInitSepa
        ''' throws ArgumentNullException for compta.
        ''' </summary>
        Public Overloads Shared Function LoadForInitSepa(ByVal pve As PieceVente, ByVal numIban As String, ByVal modePaie As String) As RibMuse
            If pve Is Nothing Then Throw New ArgumentNullException("pve")

            Return InternalLoadForInitSepa(pve.Comptabilite, pve.NatureTiers, pve.CodeTiers, numIban, modePaie)
        End Function


        ''' <summary>
        ''' Same lookup for a Tiers. The nature is fixed to "M" and the code is ti.CodeBellemex.
        ''' </summary>
        Public Overloads Shared Function LoadForInitSepa(ByVal compta As InterServices.Objets.Comptabilite, _
                                                         ByVal ti As InterServices.Objets.Tiers, _
                                                         ByVal numIban As String, _
                                                         ByVal modePaie As String) As RibMuse
            ' compta is not checked here. The internal method rejects it when Nothing.
            If ti Is Nothing Then Throw New ArgumentNullException("ti")

            Return InternalLoadForInitSepa(compta, "M", ti.CodeBellemex, numIban, modePaie)
        End Function


        ''' <summary>
        ''' All five inputs must be non-Nothing, but empty strings pass the checks. The
        ''' establishment code comes from the options at DT_MUSE_ARRET, as in the key-based Load,
        ''' and the match uses IBAN and payment mode rather than the rib number.
        ''' </summary>
        Private Shared Function InternalLoadForInitSepa(ByVal compta As InterServices.Objets.Comptabilite, _
                                                        ByVal natureTiers As String, _
                                                        ByVal codeTiers As String, _
                                                        ByVal numIban As String, _
                                                        ByVal modePaie As String) As RibMuse
            If compta Is Nothing Then Throw New ArgumentNullException("compta")
            If natureTiers Is Nothing Then Throw New ArgumentNullException("natureTiers")
            If codeTiers Is Nothing Then Throw New ArgumentNullException("codeTiers")
            If numIban Is Nothing Then Throw New ArgumentNullException("numIban")
            If modePaie Is Nothing Then Throw New ArgumentNullException("modePaie")

            Dim dtArret As Date? = InterServices.Objets.RefParamDivers.GetDateParam("DT_MUSE_ARRET")

            Dim options As InterServices.Objets.OptionsComptabilite = compta.GetOptions(dtArret.Value)

            Dim worker As InterServices.Data.InterServicesDataWorker = _
                InterServices.Data.InterServicesDataWorker.NewInstance

            Dim params() As SqlParameter = New SqlParameter() { _
                New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                New SqlParameter("@COETAB", options.MuseCodeEtablissement), _
                New SqlParameter("@NATIER", natureTiers), _
                New SqlParameter("@COTIER", codeTiers), _
                New SqlParameter("@NUIBAN", numIban), _
                New SqlParameter("@MOPAIE", modePaie)}

            ' This uses a different stored procedure from ReadData. A Nothing result means no
            ' account matches the IBAN and payment mode, and it is returned to the caller as
            ' Nothing.
            Dim dRow As DataRow = worker.GetDataRow(CommandType.StoredProcedure, "muse.sp_get_MS_RIB_ForInitSEPA", params)
            If dRow Is Nothing Then
                Return Nothing
            Else
                Return New RibMuse(dRow, 1)
            End If
        End Function

#End Region

    End Class

#End Region


End Namespace
