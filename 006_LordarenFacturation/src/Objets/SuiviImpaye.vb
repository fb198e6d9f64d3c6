' Groups unpaid invoices by livestock holding ("cheptel") and loads those groups from the
' `dbo.sp_SuiviImpaye` stored procedure. `LoadCL` and `LoadIpg` pass different filters to that
' procedure. Each returned row is built into a Facture through `FactImport`, and
' `SuiviImpayeCollection.AddFacture` files it under the SuiviImpaye whose GlobalId matches,
' creating a new one when none does. Each SuiviImpaye adds up the remaining amount of its
' invoices, keeps them in a dictionary, and loads once the latest payment date found across four
' organisation codes. Both classes serialize through the fast serializer, and loaded results are
' returned as a new collection ordered by IdentifiantTiers.
#Region " Imports "

Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports Lordaren.Core
Imports Lordaren.InterServices.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Core.UI
Imports Lordaren.InterServices.Objets
Imports GallaTor.Helpers
Imports System.Data.Common
Imports Microsoft.Data.SqlClient

#End Region


Namespace Objets

#Region " Class SuiviImpaye "

    ''' <summary>
    ''' One instance per holding. It is built only from Facture objects, never from a DataRow, and
    ''' every ITiersInformation member reads through `_Tiers`.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class SuiviImpaye
        Inherits DataEntity
        Implements ICopyable(Of SuiviImpaye)
        Implements ITiersInformation

#Region " Singleton "

#Region " New "

        ''' <summary>
        ''' Accepts only an invoice whose NumeroTiers is a cheptel and throws ArgumentException
        ''' otherwise. The first invoice seeds the tiers, the total and the invoice dictionary.
        ''' </summary>
        Public Sub New(ByVal fact As Facture)
            MyBase.New()
            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            If fact.NumeroTiers Is Nothing OrElse fact.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then _
                Throw New ArgumentException("Le tiers de la facture utilisée pour créer un SuiviImpaye doit être un cheptel.")

            '================================================================================================== On charge les ppts

            Me._Tiers = fact.Tiers()
            ' The total starts at this invoice's remaining amount. AddFacture adds the remaining
            ' amounts of the later invoices to it.
            Me._TotalImpayeTTC = fact.RestePayer

            Me._Factures.Add(fact)

            ' Loading the payment date here means every new group runs up to four scalar
            ' stored-procedure calls at construction, one per organisation code.
            Me.LoadDtDernierPaiement()

        End Sub
#End Region

#Region " New "

        ''' <summary>
        ''' Deserialization constructor; the owned fields are restored by
        ''' InternalDeserializeOwnedData.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#End Region

#Region " Serialization "

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The write order must match the read order in InternalDeserializeOwnedData exactly.
        ''' Writing the loaded flag with the date lets a deserialized copy skip the database query.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteObject(Me._Tiers)
            writer.WriteOptimized(Me._TotalImpayeTTC)
            writer.WriteObject(Me._Factures)
            writer.Write(Me._Loaded_DtDernierPaiement)
            writer.WriteOptimized(Me._DtDernierPaiement)
        End Sub

        ''' <summary>
        ''' Reads the same five values in the same order they were written. Any change to one method
        ''' must be mirrored in the other.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            Me._Tiers = CType(reader.ReadObject(), Tiers)
            Me._TotalImpayeTTC = reader.ReadOptimizedDecimal()
            Me._Factures = CType(reader.ReadObject(), FactureDictionary)
            Me._Loaded_DtDernierPaiement = reader.ReadBoolean()
            Me._DtDernierPaiement = reader.ReadOptimizedDateTime()
        End Sub

#End Region


#Region " Propriétés d'instance "
        Private _Tiers As Tiers
        Private _TotalImpayeTTC As Decimal
        ''' <summary>
        ''' Created at declaration so the constructor can add to it immediately. Deserialization
        ''' replaces it with the instance read from the stream.
        ''' </summary>
        Private _Factures As FactureDictionary = New FactureDictionary()
        ''' <summary>
        ''' Guards the lazy load. Once it is True, the stored date is returned as is, even when that
        ''' date is Date.MinValue.
        ''' </summary>
        Private _Loaded_DtDernierPaiement As Boolean
        Private _DtDernierPaiement As Date
#End Region

#Region " Implémentation ICopy(Of) "

        ''' <summary>
        ''' Shadows the base Copy so callers get a typed SuiviImpaye; the actual copying is done by
        ''' CopyCore.
        ''' </summary>
        Public Shadows Function Copy() As SuiviImpaye Implements ICopyable(Of SuiviImpaye).Copy
            Return CType(Me.CopyCore, SuiviImpaye)
        End Function

#End Region

#Region " Members ITiersWithNumberInformation "

#Region " IdentifiantTiers "

        ''' <summary>
        ''' This and the next three properties return an empty string when no tiers is set, so list
        ''' displays never get Nothing.
        ''' </summary>
        Public ReadOnly Property IdentifiantTiers() As String Implements GallaTor.UI.Core.ITiersInformation.IdentifiantTiers
            Get
                If Me._Tiers IsNot Nothing Then Return Me._Tiers.IdentifiantTiers()
                Return String.Empty
            End Get
        End Property

#End Region

#Region " DenominationCourteTiers "

        Public ReadOnly Property DenominationCourteTiers() As String Implements GallaTor.UI.Core.ITiersInformation.DenominationCourteTiers
            Get
                If Me._Tiers IsNot Nothing Then Return Me._Tiers.DenominationCourteTiers()
                Return String.Empty
            End Get
        End Property

#End Region

#Region " DenominationTiers "

        Public ReadOnly Property DenominationTiers() As String Implements GallaTor.UI.Core.ITiersInformation.DenominationTiers
            Get
                ' Returns the full name of the holding through DenominationTiers.
                If Me._Tiers IsNot Nothing Then Return Me._Tiers.DenominationTiers()
                Return String.Empty
            End Get
        End Property

#End Region

#Region " CommuneTiers "

        Public ReadOnly Property CommuneTiers() As String Implements GallaTor.UI.Core.ITiersInformation.CommuneTiers
            Get
                If Me._Tiers IsNot Nothing Then Return Me._Tiers.CommuneTiers()
                Return String.Empty
            End Get
        End Property

#End Region

#End Region

#Region " EntityText "

        ''' <summary>
        ''' Shows the holding number, or "N/A" when the tiers or its number is missing.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                If Me._Tiers IsNot Nothing AndAlso Me._Tiers.NumeroTiers IsNot Nothing Then Return Me._Tiers.NumeroTiers.Numero
                Return "N/A"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Suivi impayé"
            End Get
        End Property

#End Region

#Region " Override Fill "

        ''' <summary>
        ''' Entities of this type come only from invoices, so filling from a row is refused.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow,
                                                      ByVal rowPosition As Integer)

            Me.ThrowNoDataLoadSupportException()

        End Sub


#End Region

#Region " Override ReloadDataRow "

        ''' <summary>
        ''' Reload is not supported; ThrowNoReloadSupportException is called before any value is
        ''' returned.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Me.ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property


#End Region

#Region " Internal properties "

        ''' <summary>
        ''' Key used by SuiviImpayeCollection.AddFacture to find an invoice's group. It is empty
        ''' when the tiers or its number is missing.
        ''' </summary>
        Friend ReadOnly Property GlobalId() As String
            Get
                If Me._Tiers IsNot Nothing AndAlso Me._Tiers.NumeroTiers IsNot Nothing Then Return Me._Tiers.NumeroTiers.GlobalId
                Return String.Empty
            End Get
        End Property

#End Region

#Region " Propriétés publiques "

#Region " Cheptel "
        Public ReadOnly Property Cheptel As Tiers
            Get
                Return Me._Tiers
            End Get
        End Property
#End Region

#Region " NomAgentCL "

        Public ReadOnly Property NomAgentCL() As String
            Get
                If Me._Tiers IsNot Nothing Then Return Me._Tiers.NomAgentCL
                Return String.Empty
            End Get
        End Property

#End Region

#Region " Flag Passeport "

        ''' <summary>
        ''' False when the tiers or its InfoCheptel is missing, so a partly loaded tiers never
        ''' raises an error here.
        ''' </summary>
        Public ReadOnly Property FlagPasseport As Boolean
            Get
                If Me._Tiers Is Nothing Then Return False
                If Me._Tiers.InfoCheptel Is Nothing Then Return False
                Return Me._Tiers.InfoCheptel.EstFlaguePasseport
            End Get
        End Property

        ''' <summary>
        ''' The icon is a plain integer, so the attribute names the FlagPasseport boolean as the
        ''' sort key.
        ''' </summary>
        <SortType(SortType.Custom, "FlagPasseport")>
        Public ReadOnly Property IconeFlagPasseport() As Integer
            Get
                If Not Me.FlagPasseport Then Return BasicIcons.NoIcon
                Return LordarenIcons.FlagRouge
            End Get
        End Property

#End Region

#Region " Actifs "
        ''' <summary>
        ''' Same null-guard pattern as FlagPasseport; the four species flags below repeat it for
        ''' their own InfoCheptel values.
        ''' </summary>
        Public ReadOnly Property EstActifBovins As Boolean
            Get
                If Me._Tiers Is Nothing Then Return False
                If Me._Tiers.InfoCheptel Is Nothing Then Return False
                Return Me._Tiers.InfoCheptel.EstActifBovins
            End Get
        End Property

        ''' <summary>
        ''' Sorts on EstActifBovins, not on the icon number, like the other species icons below.
        ''' </summary>
        <SortType(SortType.Custom, "EstActifBovins")>
        Public ReadOnly Property IconeEstActifBovins() As Integer
            Get
                If Not Me.EstActifBovins Then Return BasicIcons.NoIcon
                Return LordarenIcons.Bovins
            End Get
        End Property


        Public ReadOnly Property EstActifOvins As Boolean
            Get
                If Me._Tiers Is Nothing Then Return False
                If Me._Tiers.InfoCheptel Is Nothing Then Return False
                Return Me._Tiers.InfoCheptel.EstActifOvins
            End Get
        End Property

        <SortType(SortType.Custom, "EstActifOvins")>
        Public ReadOnly Property IconeEstActifOvins() As Integer
            Get
                If Not Me.EstActifOvins Then Return BasicIcons.NoIcon
                Return LordarenIcons.Ovins
            End Get
        End Property

        Public ReadOnly Property EstActifCaprins As Boolean
            Get
                If Me._Tiers Is Nothing Then Return False
                If Me._Tiers.InfoCheptel Is Nothing Then Return False
                Return Me._Tiers.InfoCheptel.EstActifCaprins
            End Get
        End Property

        <SortType(SortType.Custom, "EstActifCaprins")>
        Public ReadOnly Property IconeEstActifCaprins() As Integer
            Get
                If Not Me.EstActifCaprins Then Return BasicIcons.NoIcon
                Return LordarenIcons.Caprins
            End Get
        End Property

        Public ReadOnly Property EstActifPorcins As Boolean
            Get
                If Me._Tiers Is Nothing Then Return False
                If Me._Tiers.InfoCheptel Is Nothing Then Return False
                Return Me._Tiers.InfoCheptel.EstActifPorcins
            End Get
        End Property

        <SortType(SortType.Custom, "EstActifPorcins")>
        Public ReadOnly Property IconeEstActifPorcins() As Integer
            Get
                If Not Me.EstActifPorcins Then Return BasicIcons.NoIcon
                Return LordarenIcons.Porcins
            End Get
        End Property
        Public ReadOnly Property EstActifVolailleLapin As Boolean
            Get
                If Me._Tiers Is Nothing Then Return False
                If Me._Tiers.InfoCheptel Is Nothing Then Return False
                Return Me._Tiers.InfoCheptel.EstActifVolailleLapin
            End Get
        End Property

        <SortType(SortType.Custom, "EstActifVolailleLapin")>
        Public ReadOnly Property IconeEstActifVolailleLapin() As Integer
            Get
                If Not Me.EstActifVolailleLapin Then Return BasicIcons.NoIcon
                Return LordarenIcons.Volailles
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Counts the invoices added so far, including the one passed to the constructor.
        ''' </summary>
        Public ReadOnly Property NombreFactures As Integer
            Get
                Return Me._Factures.Count
            End Get
        End Property

        ''' <summary>
        ''' A running sum of RestePayer taken when each invoice was added. It is not recomputed if
        ''' an invoice's remaining amount changes afterwards.
        ''' </summary>
        Public ReadOnly Property TotalImpayeTtc As Decimal
            Get
                Return Me._TotalImpayeTTC
            End Get
        End Property

        ''' <summary>
        ''' Built on each access from the dictionary values, ordered by DateTitre ascending.
        ''' </summary>
        Public ReadOnly Property Factures As FactureCollection
            Get
                Return FactureCollection.NewInstance(Me._Factures.Values.OrderBy(Function(f) f.DateTitre))
            End Get
        End Property

        ''' <summary>
        ''' The getter may trigger the database lookup the first time it runs on an instance that
        ''' has not loaded the date yet.
        ''' </summary>
        Public ReadOnly Property DateDernierPaiement As Date
            Get
                LoadDtDernierPaiement()
                Return Me._DtDernierPaiement
            End Get
        End Property

        ''' <summary>
        ''' Loads at most once per instance. Without a tiers number it stores Date.MinValue, which
        ''' callers receive as "no payment found".
        ''' </summary>
        Private Sub LoadDtDernierPaiement()
            If Not Me._Loaded_DtDernierPaiement Then
                If Me._Tiers Is Nothing OrElse Me._Tiers.NumeroTiers Is Nothing Then
                    Me._DtDernierPaiement = Date.MinValue
                Else
                    ' Passes the four organisation codes as a ParamArray; the latest date found
                    ' for any of them wins.
                    Me._DtDernierPaiement = LoadDateDernierPaiement(Me._Tiers.NumeroTiers, "EDE67", "CRAEL", "CARAE", "CAIAE")
                End If
                Me._Loaded_DtDernierPaiement = True
            End If
        End Sub


#End Region

#Region " Propriétés statiques "

        ''' <summary>
        ''' Public entry point; callers can pass any set of organisation codes for any tiers.
        ''' </summary>
        Public Shared Function LoadDateDernierPaiement(tiers As IdentifiantTiers, ParamArray liOrga() As String) As Date
            Return InternalLoadDateDernierPaiement(tiers, liOrga)
        End Function
        ''' <summary>
        ''' Runs one stored-procedure call per code and keeps the maximum. For example, if the first
        ''' code returns text that does not parse, the second gives date D1 and the third a later
        ''' date D2, the result is D2. When nothing parses, Date.MinValue is returned.
        ''' </summary>
        Private Shared Function InternalLoadDateDernierPaiement(tiers As IdentifiantTiers, ParamArray liOrga() As String) As Date
            If tiers Is Nothing Then Return Date.MinValue
            If liOrga Is Nothing Then Return Date.MinValue
            ' A new worker is created for each lookup, so no connection state is shared between
            ' calls.
            Dim dbw As DBWorker = InterServicesDataWorker.NewInstance()
            ' Starts at Date.MinValue, the default for Date, which is the result when no code
            ' yields a usable date.
            Dim dMax As Date
            For Each strO As String In liOrga
                Dim d As Date
                ' The scalar result is converted to text and parsed with the current culture. Any
                ' result that does not parse is skipped.
                If Date.TryParse(dbw.ExecuteScalar(CommandType.StoredProcedure, "dbo.sp_Give_MaxDatePaiement_TiersOrganisme", _
                                                    New SqlParameter("@TypeTiers", tiers.TypeTiers), _
                                                    New SqlParameter("@NumeroTiers", tiers.Numero), _
                                                    New SqlParameter("@CdOrganisme", strO)).ToString(), d) Then
                    ' Date.MinValue results are ignored so they never count as a real payment.
                    If d <> Date.MinValue Then
                        If dMax = Date.MinValue Then
                            dMax = d
                        Else
                            If dMax < d Then
                                dMax = d
                            End If
                        End If
                    End If
                End If
            Next
            Return dMax
        End Function


#End Region

#Region " Méthodes d'instance "

        ''' <summary>
        ''' Applies the same cheptel check as the constructor but does not compare the invoice's
        ''' tiers with this group's tiers. The collection is what routes invoices by GlobalId. The
        ''' payment date is not reloaded.
        ''' </summary>
        Public Sub AddFacture(fact As Facture)
            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            If fact.NumeroTiers Is Nothing OrElse fact.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then _
                Throw New ArgumentException("Le tiers de la facture utilisée pour créer un SuiviImpaye doit être un cheptel.")

            Me._TotalImpayeTTC += fact.RestePayer
            Me._Factures.Add(fact)

        End Sub


#End Region

    End Class

#End Region

#Region " Class SuiviImpayeCollection "

    ''' <summary>
    ''' Collection of holding groups. It is created only through NewInstance or the Load methods.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class SuiviImpayeCollection
        Inherits BaseDataEntityCollection(Of SuiviImpaye)


#Region " Singleton "

#Region " New "

        ''' <summary>
        ''' Private so that instances come from NewInstance.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#End Region

#Region " Serialization "

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region


#Region " Méthodes d'instance "

        ''' <summary>
        ''' Raises begin, progress and end events that share one block Guid. Positions run from 1 to
        ''' the row count. An empty table returns before any event is raised.
        ''' </summary>
        Private Sub LoadFromDbFactures(ByVal dTable As DataTable)
            If dTable Is Nothing Then Throw New ArgumentNullException("dTable")

            If dTable.Rows.Count = 0 Then Return

            Dim blockId As Guid = Guid.NewGuid()
            Dim maxValue As Integer = dTable.Rows.Count
            Me.OnBeginLoadData(New BeginLoadDataEventArgs(maxValue, blockId))
            Dim position As Integer = 1

            For Each dRow As DataRow In dTable.Rows

                ' FactImport only forwards to Facture's DataRow constructor, so each row becomes a
                ' Facture carrying its row position.
                Dim f As FactImport = New FactImport(dRow, position)
                Me.AddFacture(f)

                Me.OnDataLoading(New DataLoadingEventArgs(position, maxValue, blockId))
                position += 1
            Next

            Me.OnEndLoadData(New EndLoadDataEventArgs(blockId))

        End Sub

        ''' <summary>
        ''' Scans the groups in order and adds the invoice to the first one whose GlobalId matches.
        ''' For example, rows for holdings X, Y, X produce two groups, with X holding two invoices.
        ''' The scan is linear, so loading costs grow with groups times rows.
        ''' </summary>
        Public Sub AddFacture(fact As Facture)
            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            ' An invoice without NumeroTiers gets an empty key. It then reaches either
            ' SuiviImpaye.AddFacture or the constructor, and both throw ArgumentException.
            Dim gid As String = If(fact.NumeroTiers Is Nothing, String.Empty, fact.NumeroTiers.GlobalId)
            For Each s As SuiviImpaye In Me.Items
                If s.GlobalId = gid Then
                    s.AddFacture(fact)
                    Return
                End If
            Next

            ' Only a new group runs the payment-date lookup; invoices added to existing groups do
            ' not.
            Dim suivi As SuiviImpaye = New SuiviImpaye(fact)
            Me.Add(suivi)
        End Sub

#End Region


#Region " Méthodes statiques Initialize "

        Public Shared Function NewInstance() As SuiviImpayeCollection
            Return New SuiviImpayeCollection()
        End Function

        ''' <summary>
        ''' Builds a new collection from any sequence of groups. The Load methods use it to return
        ''' their sorted result.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of SuiviImpaye)) As SuiviImpayeCollection
            Dim sic As SuiviImpayeCollection = NewInstance()
            sic.InitializeCollection(queryResult)
            Return sic
        End Function

#End Region

#Region " Méthodes statiques Load "

        ''' <summary>
        ''' Both LoadCL overloads delegate to LoadImpayeCL; without a handler, no progress is
        ''' reported.
        ''' </summary>
        Public Shared Function LoadCL(nbMois As Decimal) As SuiviImpayeCollection
            Return LoadImpayeCL(nbMois, Nothing)
        End Function

        Public Shared Function LoadCL(nbMois As Decimal, handler As EventHandler(Of DataProcessingEventArgs)) As SuiviImpayeCollection
            Return LoadImpayeCL(nbMois, handler)
        End Function

        ''' <summary>
        ''' Both LoadIpg overloads delegate to LoadImpayeIpg with the given cutoff date.
        ''' </summary>
        Public Shared Function LoadIpg(dtMaxTitre As Date) As SuiviImpayeCollection
            Return LoadImpayeIpg(dtMaxTitre, Nothing)
        End Function

        Public Shared Function LoadIpg(dtMaxTitre As Date, handler As EventHandler(Of DataProcessingEventArgs)) As SuiviImpayeCollection
            Return LoadImpayeIpg(dtMaxTitre, handler)
        End Function

        ''' <summary>
        ''' The cutoff is now minus nbMois months. Convert.ToInt32 rounds half to even, so 2.5 gives
        ''' 2 months and 3.5 gives 4. The query keeps only the CL filter, with no prestation-group
        ''' filter.
        ''' </summary>
        Private Shared Function LoadImpayeCL(nbMois As Decimal, handler As EventHandler(Of DataProcessingEventArgs)) As SuiviImpayeCollection
            Dim minDateEmission As Date = Date.Now.AddMonths(Convert.ToInt32(nbMois) * -1)
            Dim dbw As DBWorker = InterServicesDataWorker.NewInstance()
            Dim sic As SuiviImpayeCollection = NewInstance()
            ' The handler is wired to the worker only while the table is fetched, then to the
            ' collection while rows are turned into groups.
            BaseDataEntityCollection(Of SuiviImpaye).ConnectDataProcessingEvents(sic, dbw, handler)
            Dim dt As DataTable = dbw.GetDataTable(handler, CommandType.StoredProcedure,
                            "dbo.sp_SuiviImpaye",
                            New SqlParameter("@DtMaxEmissionFact", minDateEmission),
                            New SqlParameter("@FiltrerGroupePrestation", False),
                            New SqlParameter("@GroupePrestation", DBNull.Value),
                            New SqlParameter("@FiltrerOnlyCL", True),
                            New SqlParameter("@GroupeComptabilite", "CAAL")
                            )
            BaseDataEntityCollection(Of SuiviImpaye).DisconnectDataProcessingEvents(sic, dbw, handler)

            BaseDataEntityCollection(Of SuiviImpaye).ConnectDataProcessingEvents(sic, handler)
            ' Nothing is returned, not an empty collection, when no table comes back.
            If dt Is Nothing Then Return Nothing
            sic.LoadFromDbFactures(dt)
            BaseDataEntityCollection(Of SuiviImpaye).DisconnectDataProcessingEvents(sic, handler)

            ' The working collection is discarded; callers get a new collection ordered by
            ' IdentifiantTiers.
            Return NewInstance(sic.OrderBy(Function(s) s.IdentifiantTiers))
        End Function

        ''' <summary>
        ''' Uses the given cutoff date as is and filters on the IPG prestation group instead of the
        ''' CL flag. The loading sequence is otherwise the same as LoadImpayeCL.
        ''' </summary>
        Private Shared Function LoadImpayeIpg(dtMaxTitre As Date, handler As EventHandler(Of DataProcessingEventArgs)) As SuiviImpayeCollection

            Dim dbw As DBWorker = InterServicesDataWorker.NewInstance()
            Dim sic As SuiviImpayeCollection = NewInstance()
            BaseDataEntityCollection(Of SuiviImpaye).ConnectDataProcessingEvents(sic, dbw, handler)
            Dim dt As DataTable = dbw.GetDataTable(handler, CommandType.StoredProcedure,
                            "dbo.sp_SuiviImpaye",
                            New SqlParameter("@DtMaxEmissionFact", dtMaxTitre),
                            New SqlParameter("@FiltrerGroupePrestation", True),
                            New SqlParameter("@GroupePrestation", "IPG"),
                            New SqlParameter("@FiltrerOnlyCL", False),
                            New SqlParameter("@GroupeComptabilite", "CAAL")
                            )
            BaseDataEntityCollection(Of SuiviImpaye).DisconnectDataProcessingEvents(sic, dbw, handler)

            BaseDataEntityCollection(Of SuiviImpaye).ConnectDataProcessingEvents(sic, handler)
            If dt Is Nothing Then Return Nothing
            sic.LoadFromDbFactures(dt)
            BaseDataEntityCollection(Of SuiviImpaye).DisconnectDataProcessingEvents(sic, handler)

            ' The result is reordered by IdentifiantTiers, as in the CL load.
            Return NewInstance(sic.OrderBy(Function(s) s.IdentifiantTiers))

        End Function
#End Region

#Region " Class tierce "
        ''' <summary>
        ''' Nested subclass used only in LoadFromDbFactures to turn DataTable rows into Facture
        ''' instances.
        ''' </summary>
        Private Class FactImport
            Inherits Facture

            Sub New(dRow As DataRow, rowPosition As Integer)
                MyBase.New(dRow, rowPosition)
            End Sub
        End Class

#End Region

    End Class

#End Region

End Namespace
