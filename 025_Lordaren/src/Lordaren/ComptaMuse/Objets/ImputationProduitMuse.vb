Imports Microsoft.Data.SqlClient

Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data

Namespace Lordaren.ComptaMuse.Objets

#Region " ImputationProduitMuse "

    ''' <summary>
    ''' Product accounting assignment row read from muse.sp_get_MS_PRI_Pk. Instances come only from
    ''' a DataRow or deserialization, and every field is a string.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ImputationProduitMuse : Inherits DataEntity _
        : Implements ICopyable(Of ImputationProduitMuse)

#Region " Fields "

        Private _CdComptabilite As String ' CdComptabilite
        Private _COETAB As String
        Private _COPROD As String
        Private _COCOMP As String
        Private _ORINTE As String
        Private _COINTE As String
        Private _SEINTE As String
        Private _OREXTE As String
        Private _COEXTE As String
        Private _SEEXTE As String
        Private _COGEIN As String
        Private _COGEEX As String

#End Region

#Region " Constructeurs privés "

        Private Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Field order here must stay identical to InternalDeserializeOwnedData, since the stream
        ''' carries no field names.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            ' Base data is written first, so InternalDeserializeOwnedData must also call the base
            ' before reading its own strings, as it does.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The first four strings are the key columns that ReloadDataRow passes to ReadData;
            ' the remaining eight are the assignment columns.
            writer.WriteOptimized(Me._CdComptabilite)
            writer.WriteOptimized(Me._COETAB)
            writer.WriteOptimized(Me._COPROD)
            writer.WriteOptimized(Me._COCOMP)
            writer.WriteOptimized(Me._ORINTE)
            writer.WriteOptimized(Me._COINTE)
            writer.WriteOptimized(Me._SEINTE)
            writer.WriteOptimized(Me._OREXTE)
            writer.WriteOptimized(Me._COEXTE)
            writer.WriteOptimized(Me._SEEXTE)
            writer.WriteOptimized(Me._COGEIN)
            writer.WriteOptimized(Me._COGEEX)
        End Sub

        ''' <summary>
        ''' Reads the twelve strings in the order they were written.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            ' The base data is read first to match the write at the top of
            ' InternalSerializeOwnedData.
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Each read pairs one-to-one with a write in InternalSerializeOwnedData. A new
                ' field must be added at the same position in both methods and also in
                ' FillEntityFromDataRow.
                Me._CdComptabilite = .ReadOptimizedString()
                Me._COETAB = .ReadOptimizedString()
                Me._COPROD = .ReadOptimizedString()
                Me._COCOMP = .ReadOptimizedString()
                Me._ORINTE = .ReadOptimizedString()
                Me._COINTE = .ReadOptimizedString()
                Me._SEINTE = .ReadOptimizedString()
                Me._OREXTE = .ReadOptimizedString()
                Me._COEXTE = .ReadOptimizedString()
                Me._SEEXTE = .ReadOptimizedString()
                Me._COGEIN = .ReadOptimizedString()
                Me._COGEEX = .ReadOptimizedString()
            End With
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' DirectCast throws InvalidCastException if CopyCore returns anything other than an
        ''' ImputationProduitMuse.
        ''' </summary>
        Public Function Copy() As ImputationProduitMuse Implements GallaTor.Objets.Core.ICopyable(Of ImputationProduitMuse).Copy
            Return DirectCast(MyBase.CopyCore(), ImputationProduitMuse)
        End Function

#End Region

#Region " Abstraction "

        ''' <summary>
        ''' Only the product code identifies the entity in messages, even though the key also
        ''' includes accounting, establishment and Muse accounting code.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me._COPROD
            End Get
        End Property

        ''' <summary>
        ''' A fixed label that is the same for every instance.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Imputation Produit Muse"
            End Get
        End Property

        ''' <summary>
        ''' Each column must exist in the row or the indexer throws. A DBNull value becomes an empty
        ''' string through ToString.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            ' The guard runs before any indexer access, so a null row fails here with the
            ' parameter name rather than inside the indexer.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' Each column name matches its field name. A column missing from the result set makes
            ' the DataRow indexer throw ArgumentException and leaves the fields set so far half
            ' filled.
            Me._CdComptabilite = dRow("CdComptabilite").ToString()
            Me._COETAB = dRow("COETAB").ToString()
            Me._COPROD = dRow("COPROD").ToString()
            Me._COCOMP = dRow("COCOMP").ToString()
            Me._ORINTE = dRow("ORINTE").ToString()
            Me._COINTE = dRow("COINTE").ToString()
            Me._SEINTE = dRow("SEINTE").ToString()
            Me._OREXTE = dRow("OREXTE").ToString()
            Me._COEXTE = dRow("COEXTE").ToString()
            Me._SEEXTE = dRow("SEEXTE").ToString()
            Me._COGEIN = dRow("COGEIN").ToString()
            Me._COGEEX = dRow("COGEEX").ToString()
        End Sub

        ''' <summary>
        ''' ReadData returns Nothing when the row no longer exists under this key, so a reload can
        ''' find nothing.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Reloads by the same four key columns the row was first read with.
                Return ImputationProduitMuse.ReadData(Me._CdComptabilite, Me._COETAB, Me._COPROD, Me._COCOMP)
            End Get
        End Property

#End Region

#Region " Properties "

        ''' <summary>
        ''' This is the raw stored code even when Comptabilite does not know it. The Comptabilite
        ''' property is Nothing in that case.
        ''' </summary>
        Public ReadOnly Property CodeComptabilite() As String
            Get
                Return Me._CdComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Nothing is cached, so both lookups run on every read of this property.
        ''' </summary>
        Public ReadOnly Property Comptabilite() As Comptabilite
            Get
                ' Returns Nothing for an unknown code instead of calling GetComptabilite with it.
                If Comptabilite.ComptabiliteExists(Me._CdComptabilite) = False Then Return Nothing
                Return Comptabilite.GetComptabilite(Me._CdComptabilite)
            End Get
        End Property

        ''' <summary>
        ''' This is the establishment key column. For instances from Load, it is the
        ''' MuseCodeEtablissement of the options at the DT_MUSE_ARRET date.
        ''' </summary>
        Public ReadOnly Property CodeEtablissement() As String
            Get
                Return Me._COETAB
            End Get
        End Property

        ''' <summary>
        ''' This is the same value that IdentiteEntiteMetier returns.
        ''' </summary>
        Public ReadOnly Property CodeProduit() As String
            Get
                Return Me._COPROD
            End Get
        End Property

        ''' <summary>
        ''' For instances from Load, the lookup key sent for this column was always "BU".
        ''' </summary>
        Public ReadOnly Property CodeComptabiliteMuse() As String
            Get
                Return Me._COCOMP
            End Get
        End Property

        ''' <summary>
        ''' This getter and the seven that follow expose the non-key columns as read, with no
        ''' trimming or validation.
        ''' </summary>
        Public ReadOnly Property OrigineInterne() As String
            Get
                Return Me._ORINTE
            End Get
        End Property

        Public ReadOnly Property CompteInterne() As String
            Get
                Return Me._COINTE
            End Get
        End Property

        Public ReadOnly Property ServiceInterne() As String
            Get
                Return Me._SEINTE
            End Get
        End Property

        Public ReadOnly Property OrigineExterne() As String
            Get
                Return Me._OREXTE
            End Get
        End Property

        Public ReadOnly Property CompteExterne() As String
            Get
                Return Me._COEXTE
            End Get
        End Property

        Public ReadOnly Property ServiceExterne() As String
            Get
                Return Me._SEEXTE
            End Get
        End Property

        Public ReadOnly Property CompteGeneralInterne() As String
            Get
                Return Me._COGEIN
            End Get
        End Property

        Public ReadOnly Property CompteGeneralExterne() As String
            Get
                Return Me._COGEEX
            End Get
        End Property

#End Region

#Region " Accès aux données "

        ''' <summary>
        ''' This is shared by Load and ReloadDataRow, which both pass the four key parts in the same
        ''' order as the procedure parameters.
        ''' </summary>
        Private Shared Function ReadData(codeCompta As String, _
                                         codeEtablissement As String, _
                                         codeProduit As String, _
                                         codeComptabiliteMuse As String) As DataRow
            ' A new worker is obtained for each lookup. No connection or worker is kept on the
            ' entity.
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            ' Returns the row matching the four-part key, or Nothing when none matches.
            Return worker.GetDataRow(CommandType.StoredProcedure, "muse.sp_get_MS_PRI_Pk", _
                                     New SqlParameter("@CdComptabilite", codeCompta), _
                                     New SqlParameter("@COETAB", codeEtablissement), _
                                     New SqlParameter("@COPROD", codeProduit), _
                                     New SqlParameter("@COCOMP", codeComptabiliteMuse))
        End Function

        ''' <summary>
        ''' codeProduit is not checked. The search always uses Muse accounting code "BU" and the
        ''' establishment configured for compta.
        ''' </summary>
        Public Shared Function Load(compta As Comptabilite, codeProduit As String) As ImputationProduitMuse
            ' Only compta is checked. A null codeProduit is passed on to SqlParameter as is.
            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            ' The establishment comes from the options in force at the DT_MUSE_ARRET date. That
            ' parameter must be set, or .Value throws InvalidOperationException.
            Dim dateArret As Date? = RefParamDivers.GetDateParam("DT_MUSE_ARRET")
            ' A Nothing options object would fail on the next line, when MuseCodeEtablissement is
            ' read.
            Dim options As OptionsComptabilite = compta.GetOptions(dateArret.Value)
            ' For example, compta "X" with establishment "E" and product "P" looks up the key (X,
            ' E, P, BU). The same product under any other Muse accounting code is never found
            ' here.
            Dim dRow As DataRow = ImputationProduitMuse.ReadData(compta.IdComptabilite, options.MuseCodeEtablissement, codeProduit, "BU")
            If dRow IsNot Nothing Then
                ' rowPosition is 1 because the lookup yields a single row.
                Return New ImputationProduitMuse(dRow, 1)
            End If
            ' Callers must test for Nothing, because a missing assignment is not an error here.
            Return Nothing
        End Function

#End Region

    End Class

#End Region

End Namespace
