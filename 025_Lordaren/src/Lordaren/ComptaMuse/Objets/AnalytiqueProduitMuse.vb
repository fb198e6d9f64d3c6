' Reads entities for rows of product analytic settings, each keyed by accounting code,
' establishment code, product code and analytic section, plus a collection type that holds every
' section of one product. Both Load paths turn an accounting into its establishment code: they
' read the DT_MUSE_ARRET date parameter and ask the accounting for its options at that date. They
' then call a SqlClient stored procedure through the shared InterServices worker. Rows become
' entities through FillEntityFromDataRow. The six string fields travel through the fast serializer
' in a fixed order that writing and reading must share.
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core

Namespace Lordaren.ComptaMuse.Objets


#Region "Aide au lignage"

' Main table: 'MS_VAP_Produit'

' Field._____________________________________ _ _ Represents ___________________________________________________________ _
' CdComptabilite                              MS_VAP_Produit.CdComptabilite
' COETAB                                      MS_VAP_Produit.COETAB
' COPROD                                      MS_VAP_Produit.COPROD
' SEANAL                                      MS_VAP_Produit.SEANAL
' PRANAL                                      MS_VAP_Produit.PRANAL
' DEANAL                                      MS_VAP_Produit.DEANAL
#End Region


    ''' <summary>
    ''' Both constructors are private, so instances come only from a DataRow or from
    ''' deserialization, and callers go through Load or the collection.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AnalytiqueProduitMuse
        Inherits DataEntity
        Implements ICopyable(Of AnalytiqueProduitMuse)


#Region " Constructeurs "

        Private Sub New(dRow As DataRow, rowPosition As Integer)

            MyBase.New(dRow, rowPosition)

        End Sub

        Private Sub New(info As SerializationInfo, context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#End Region

#Region " Serialization "

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#Region " SerializeOwnedData "

        ''' <summary>
        ''' Base data is written first, then the six fields in this exact order.
        ''' InternalDeserializeOwnedData reads them back in the same order, so adding or moving a
        ''' field means changing both methods together.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdComptabilite)
            writer.WriteOptimized(_COETAB)
            writer.WriteOptimized(_COPROD)
            writer.WriteOptimized(_SEANAL)
            writer.WriteOptimized(_PRANAL)
            writer.WriteOptimized(_DEANAL)

        End Sub

#End Region

#Region " DeserializeOwnedData "

        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' These reads mirror the write order of InternalSerializeOwnedData one for one;
                ' any mismatch would put values into the wrong fields.
                _CdComptabilite = .ReadOptimizedString()
                _COETAB = .ReadOptimizedString()
                _COPROD = .ReadOptimizedString()
                _SEANAL = .ReadOptimizedString()
                _PRANAL = .ReadOptimizedString()
                _DEANAL = .ReadOptimizedString()
            End With

        End Sub

#End Region

#End Region

#Region " Copy "

        ''' <summary>
        ''' Typed wrapper over the base CopyCore, cast back to AnalytiqueProduitMuse.
        ''' </summary>
        Public Function Copy() As AnalytiqueProduitMuse Implements ICopyable(Of AnalytiqueProduitMuse).Copy

            Return CType(CopyCore(), AnalytiqueProduitMuse)

        End Function

#End Region

#Region " Identity properties "

        ''' <summary>
        ''' Readable identity built only from the product code and the analytic section: product P1
        ''' with section S2 gives "P1 : S2". The accounting and establishment codes are left out, so
        ''' two rows that differ only by those show the same text.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return ToFormatInvariant("{0} : {1}",
                                         _COPROD, _SEANAL)
            End Get
        End Property

#End Region

#Region " Properties "

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Analytique Produit Muse"
            End Get
        End Property

#End Region

#Region " DataMapping "

        ''' <summary>
        ''' Every column is read with ToString, so a DBNull value becomes an empty string and not
        ''' Nothing. A missing column name makes DataRow.Item throw ArgumentException.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)

            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            _CdComptabilite = dRow.Item("CdComptabilite").ToString
            _COETAB = dRow.Item("COETAB").ToString
            _COPROD = dRow.Item("COPROD").ToString
            _SEANAL = dRow.Item("SEANAL").ToString
            _PRANAL = dRow.Item("PRANAL").ToString
            _DEANAL = dRow.Item("DEANAL").ToString

        End Sub

#Region " DataSource "

        ''' <summary>
        ''' Reloading queries again by the four key fields held now (accounting, establishment,
        ''' product, section); project and department are results, not part of the lookup.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
            Get
                Return ReadData(_CdComptabilite, _COETAB, _COPROD, _SEANAL)
            End Get
        End Property

#End Region

#Region " Fields "

        Public ReadOnly Property CodeComptabilite As String
            Get
                Return _CdComptabilite
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing for an accounting code that Comptabilite doesn't know, checking
        ''' existence first so GetComptabilite is only called with a known code.
        ''' </summary>
        Public ReadOnly Property Comptabilite As InterServices.Objets.Comptabilite
            Get
                If Not InterServices.Objets.Comptabilite.ComptabiliteExists(_CdComptabilite) Then Return Nothing
                Return InterServices.Objets.Comptabilite.GetComptabilite(_CdComptabilite)
            End Get
        End Property

        Public ReadOnly Property CodeEtablissement As String
            Get
                Return _COETAB
            End Get
        End Property

        Public ReadOnly Property CodeProduit As String
            Get
                Return _COPROD
            End Get
        End Property

        Public ReadOnly Property SectionAnalytique As String
            Get
                Return _SEANAL
            End Get
        End Property

        Public ReadOnly Property ProjetAnalytique As String
            Get
                Return _PRANAL
            End Get
        End Property

        Public ReadOnly Property DepartementAnalytique As String
            Get
                Return _DEANAL
            End Get
        End Property

        ''' <summary>
        ''' Raw column values exactly as read from the row or the deserializer; nothing here
        ''' validates or trims them.
        ''' </summary>
        Private _CdComptabilite As String
        Private _COETAB As String
        Private _COPROD As String
        Private _SEANAL As String
        Private _PRANAL As String
        Private _DEANAL As String

#End Region

#End Region

#Region " Chargement "

        ''' <summary>
        ''' Single-row lookup through the muse.sp_get_MS_VAP_Pk procedure with the four key fields
        ''' as parameters; Load treats a Nothing result from GetDataRow as a missing entity.
        ''' </summary>
        Private Shared Function ReadData(codeCompta As String,
                                         codeEtablissement As String,
                                         codeProduit As String,
                                         sectionAnalytique As String) As DataRow

            Return InterServices.Data.InterServicesDataWorker.
                        NewInstance().
                        GetDataRow(CommandType.StoredProcedure,
                                   "muse.sp_get_MS_VAP_Pk",
                                   {New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", codeCompta),
                                    New Microsoft.Data.SqlClient.SqlParameter("@COETAB", codeEtablissement),
                                    New Microsoft.Data.SqlClient.SqlParameter("@COPROD", codeProduit),
                                    New Microsoft.Data.SqlClient.SqlParameter("@SEANAL", sectionAnalytique)})

        End Function

        Public Shared Function Load(compta As InterServices.Objets.Comptabilite,
                                    identifiantTechnique As String,
                                    sectionAnalytique As String) As AnalytiqueProduitMuse

            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            ' On va récupérer la date d'arrêt de mûse afin de calculer la valeur du code établissement lui correspondant :
            Dim dateArretMuse As Date? = InterServices.Objets.RefParamDivers.GetDateParam("DT_MUSE_ARRET")
            ' DT_MUSE_ARRET must be set, since .Value on an empty Nullable(Of Date) throws
            ' InvalidOperationException. The options at that date supply MuseCodeEtablissement,
            ' which is sent as @COETAB.
            Dim options As InterServices.Objets.OptionsComptabilite = compta.GetOptions(dateArretMuse.Value)

            ' On charge l'objet au sein de sa collection associée :
            Dim dRow As DataRow = ReadData(compta.IdComptabilite,
                                           options.MuseCodeEtablissement,
                                           identifiantTechnique,
                                           sectionAnalytique)
            ' On retourne l'objet, tel que chargé dans sa collection associée :
            If dRow IsNot Nothing Then
                ' An entity is built only when a row came back; otherwise Load returns Nothing and
                ' doesn't throw.
                Return New AnalytiqueProduitMuse(dRow, 1)
            Else
                ' Notre entité n'existe pas :
                Return Nothing
            End If

        End Function

#End Region

    End Class


    ''' <summary>
    ''' Collection of analytic settings for one product. The constructor is private, so instances
    ''' come from NewInstance or Load.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AnalytiqueProduitMuseCollection
        Inherits BaseDataEntityCollection(Of AnalytiqueProduitMuse)


#Region " Constructeurs "

        Private Sub New()
        End Sub

        Private Sub New(info As SerializationInfo, context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#End Region

#Region " Serialization "

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region " Instanciation "

        Public Shared Function NewInstance() As AnalytiqueProduitMuseCollection

            Return New AnalytiqueProduitMuseCollection

        End Function

        ''' <summary>
        ''' Wraps entities already in memory, such as a query result, without going to the database.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of AnalytiqueProduitMuse)) As AnalytiqueProduitMuseCollection

            Dim col As AnalytiqueProduitMuseCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col

        End Function

#End Region

#Region " Chargement "

        ''' <summary>
        ''' Both public overloads share InternalLoad; this one passes no progress handler.
        ''' </summary>
        Public Shared Function Load(compta As Lordaren.InterServices.Objets.Comptabilite, identifiantTechnique As String) As AnalytiqueProduitMuseCollection

            Return InternalLoad(compta, identifiantTechnique, Nothing)

        End Function

        ''' <summary>
        ''' This overload forwards handler both to the event wiring and to GetDataTable.
        ''' </summary>
        Public Shared Function Load(compta As Lordaren.InterServices.Objets.Comptabilite,
                                    identifiantTechnique As String,
                                    handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As AnalytiqueProduitMuseCollection

            Return InternalLoad(compta, identifiantTechnique, handler)

        End Function

        ' Shared method called by the two publics overload to avoid code duplication :
        Private Shared Function InternalLoad(compta As InterServices.Objets.Comptabilite,
                                             identifiantTechnique As String,
                                             handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As AnalytiqueProduitMuseCollection

            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            ' On va récupérer la date d'arrêt de mûse afin de calculer la valeur du code établissement lui correspondant :
            Dim dateArretMuse As Date? = InterServices.Objets.RefParamDivers.GetDateParam("DT_MUSE_ARRET")
            ' As in the single-row Load, DT_MUSE_ARRET must be set for .Value to succeed, and the
            ' options give the establishment code. The collection is tied to the worker's
            ' processing events, together with handler, for the duration of the query and the
            ' fill. The procedure gets no section parameter, so one call returns every analytic
            ' section stored for that accounting, establishment and product.
            Dim options As InterServices.Objets.OptionsComptabilite = compta.GetOptions(dateArretMuse.Value)

            ' Préparation de la connexion :
            Dim dw As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance()
            ' Instanciation de la collection :
            Dim col As AnalytiqueProduitMuseCollection = AnalytiqueProduitMuseCollection.NewInstance()
            ' Connexion de la collection au worker :
            ConnectDataProcessingEvents(col, dw, handler)

            ' Execution de la commande SQL :
            Dim dt As DataTable = dw.GetDataTable(handler,
                                                  CommandType.StoredProcedure,
                                                  "muse.sp_getcol_MS_VAP_Produit",
                                                  {New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", compta.IdComptabilite),
                                                   New Microsoft.Data.SqlClient.SqlParameter("@COETAB", options.MuseCodeEtablissement),
                                                   New Microsoft.Data.SqlClient.SqlParameter("@COPROD", identifiantTechnique)})
            ' A Nothing table makes the method return Nothing instead of a collection; any other
            ' table, empty or not, is passed to Fill.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            ' Déconnexion de la collection depuis le worker :
            DisconnectDataProcessingEvents(col, dw, handler)

            ' Renvoi de la collection :
            Return col

        End Function

#End Region

    End Class

End Namespace
