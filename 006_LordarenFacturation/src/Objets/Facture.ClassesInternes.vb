Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core
Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Enumerations
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient

Namespace Objets

    Partial Public Class Facture
        Inherits BaseLordarenUpdatableDataEntity
        Implements ITiersInformation, ICopyable(Of Facture), IUpdatableAdresse, IFactureEntity, IElementBordereauAtm

#Region "METHODES"

#Region "AutresMethodes"
        ''' <summary>
        ''' Decides whether an invoice counts as overdue. With no organisme it is never overdue. For
        ''' EstEde bodies, a MUSE title takes priority over everything else. Every other body is
        ''' judged on the payment deadline alone.
        ''' </summary>
        Friend Shared Function EvaluerHorsLimite(ByVal org As Organisme, ByVal typFact As String,
                                                 ByVal dtLimitePaiement As Date, ByVal hasCommandeBellemex As Boolean,
                                                 ByVal hasTitreMuse As Boolean, ByVal dtTitreMuse As Date) As Boolean
            If org Is Nothing Then Return False
            If org.EstEde Then
                If hasTitreMuse Then
                    ' With a title, the invoice is overdue when CheckIfTitreRecent rejects the
                    ' title date for this invoice type. It is also overdue when a deadline is set
                    ' and the title is dated 30 days or more after it. Example: deadline 1 March
                    ' and title 31 March gives 30 days, so overdue; a title on 30 March gives 29
                    ' days, so not. A title dated before the deadline gives negative days and
                    ' never trips this rule.
                    Return (Not TitreMuse.CheckIfTitreRecent(typFact, dtTitreMuse)) _
                        OrElse (dtLimitePaiement <> Nothing AndAlso Not (dtTitreMuse - dtLimitePaiement).Days < 30)
                End If
                ' An EstEde invoice without a title can only become overdue when it carries an
                ' Bellemex order. Otherwise it is never overdue.
                If hasCommandeBellemex Then
                    ' A deadline equal to Nothing is Date.MinValue, meaning no deadline, and is
                    ' never overdue. Date.Now includes the time of day, so a deadline stored at
                    ' midnight counts as passed during its own day.
                    Return dtLimitePaiement <> Nothing And dtLimitePaiement < Date.Now
                Else
                    Return False
                End If
            Else
                ' Outside EstEde bodies, the title and the Bellemex order play no part. Only a set
                ' deadline earlier than now makes the invoice overdue.
                Return dtLimitePaiement <> Nothing And dtLimitePaiement < Date.Now
            End If
        End Function

        ''' <summary>
        ''' Returns the earliest edition time for PremiereEdition. Every other TypeDateFind value
        ''' gets the latest. An empty history gives Date.MinValue.
        ''' </summary>
        Private Shared Function GetDateEdition(ByVal eTypeDate As TypeDateFind, ByVal editViews As EditHistoViewFactCollection) As Date
            If eTypeDate = TypeDateFind.PremiereEdition Then
                Dim views = From ed As EditHistoViewFact In editViews Select ed Order By ed.DateHeureEdition
                ' Any is checked first because reading the first element of an empty history would
                ' fail.
                Return If(views.Any, views(0).DateHeureEdition, Date.MinValue)
            Else
                Dim views = From ed As EditHistoViewFact In editViews Select ed Order By ed.DateHeureEdition Descending
                Return If(views.Any, views(0).DateHeureEdition, Date.MinValue)
            End If
        End Function
#End Region

#Region "Lecture données"
        ''' <summary>
        ''' Reads one invoice row by id. The Load overloads treat Nothing as no such invoice.
        ''' </summary>
        Protected Shared Function ReadData(ByVal idFacture As Integer) As DataRow
            Return CType(InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_FACTURE_Id",
                                                                             New SqlParameter("@IdFacture", idFacture)), DataRow)
        End Function

        ''' <summary>
        ''' Ids of zero or below return Nothing without touching the database, as does an id with no
        ''' row.
        ''' </summary>
        Public Shared Function Load(ByVal idFacture As Integer) As Facture
            If idFacture <= 0 Then Return Nothing
            Dim dRow As DataRow = ReadData(idFacture)
            If dRow Is Nothing Then Return Nothing
            Return New Facture(dRow, 1)
        End Function

        ''' <summary>
        ''' A missing order throws, but an order with id zero or below returns Nothing. Callers must
        ''' handle both outcomes.
        ''' </summary>
        Public Shared Function Load(ByVal cde As Commande) As Facture
            If cde Is Nothing Then Throw New ArgumentNullException("cde")
            If cde.IdCommande <= 0 Then Return Nothing
            Dim dRow = CType(InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_FACTURE_Cde",
                                                                                 New SqlParameter("@CdCommande", cde.IdCommande)), DataRow)
            If dRow Is Nothing Then Return Nothing
            Return New Facture(dRow, 1)
        End Function

        ''' <summary>
        ''' Keyed on IdComplementCotisation. A missing contribution throws, and a complement id of
        ''' zero or below returns Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal cotis As Cotisation) As Facture
            If cotis Is Nothing Then Throw New ArgumentNullException("cotis")
            If cotis.IdComplementCotisation <= 0 Then Return Nothing
            Dim dRow = CType(InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_FACTURE_ComplCotisation",
                                                                                 New SqlParameter("@CdComplCotisation", cotis.IdComplementCotisation)), DataRow)
            If dRow Is Nothing Then Return Nothing
            Return New Facture(dRow, 1)
        End Function

        ''' <summary>
        ''' All three arguments are required, but empty strings are not checked and go to the
        ''' procedure as they are.
        ''' </summary>
        Public Shared Function Load(ByVal sNumFact As String, ByVal cdAnnee As String, ByVal orga As Organisme) As Facture
            If sNumFact Is Nothing Then Throw New ArgumentNullException("sNumFact")
            If cdAnnee Is Nothing Then Throw New ArgumentNullException("cdAnnee")
            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            Dim dRow = CType(InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_FACTURE_NumAnneeOrganisme",
                                                                                 New SqlParameter("@NumOrdre", sNumFact),
                                                                                 New SqlParameter("@Annee", cdAnnee),
                                                                                 New SqlParameter("@CdOrganisme", orga.IdOrganisme)), DataRow)
            If dRow Is Nothing Then Return Nothing
            Return New Facture(dRow, 1)
        End Function
#End Region

#End Region

#Region "GENERAL"

        ''' <summary>
        ''' Keyed on CodeCotisation. A missing contribution throws, and a code of zero or below
        ''' returns Nothing.
        ''' </summary>
        Public Shared Function LoadFromTrfAtm(ByVal cotis As BilanCvoCotisation) As Facture
            If cotis Is Nothing Then Throw New ArgumentNullException("cotis")
            If cotis.CodeCotisation <= 0 Then Return Nothing
            Dim dRow = CType(InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(
                    CommandType.StoredProcedure, "dbo.sp_get_FAC_FACTURE_ComplCotisationAtm",
                    New SqlParameter("@CdComplCotisTrfAtm", cotis.CodeCotisation)), DataRow)
            If dRow Is Nothing Then Return Nothing
            Return New Facture(dRow, 1)
        End Function

        ''' <summary>
        ''' An invoice without a title year, or with title number 0, has no title to collide with,
        ''' so this returns False without a query. Otherwise the year goes in two-digit notation
        ''' along with the number and the invoice id. A count above zero means True.
        ''' </summary>
        Public Shared Function TitreExists(ByVal fact As Facture) As Boolean
            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            If fact.AnneeTitre Is Nothing OrElse fact.NumeroTitre = 0 Then Return False
            Return CInt(InterServices.Data.InterServicesDataWorker.NewInstance.ExecuteScalar(
                    CommandType.StoredProcedure, "dbo.sp_getexists_FAC_FACTURE_NumTitre",
                    New SqlParameter("@CdAnneeTitre", fact.AnneeTitre.Notation2Chiffres),
                    New SqlParameter("@NumTitre", fact.NumeroTitre),
                    New SqlParameter("@IdFacture", fact.IdFacture))) > 0
        End Function

        ''' <summary>
        ''' No payment batch, or order 0 in the batch, returns False without a query. The presence
        ''' check uses the LotPaiements object, while the query sends CodeLotPaiements with the
        ''' order and the invoice id. A count above zero means True.
        ''' </summary>
        Public Shared Function OrdreDansLotPaiementsExists(ByVal fact As Facture) As Boolean
            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            If fact.LotPaiements Is Nothing OrElse fact.OrdreLotPaiements = 0 Then Return False
            Return CInt(InterServices.Data.InterServicesDataWorker.NewInstance.ExecuteScalar(
                    CommandType.StoredProcedure, "dbo.sp_getexists_FAC_FACTURE_OrdrePourLotPaiements",
                    New SqlParameter("@CdLotPaiements", fact.CodeLotPaiements),
                    New SqlParameter("@OrdreLotPaiements", fact.OrdreLotPaiements),
                    New SqlParameter("@IdFacture", fact.IdFacture))) > 0
        End Function

        ''' <summary>
        ''' This overload always saves immediately after a switch.
        ''' </summary>
        Friend Shared Function MettrePrelevementAuto(ByRef factEntity As IFactureEntity) As Boolean
            Return MettrePrelevementAuto(factEntity, True)
        End Function

        ''' <summary>
        ''' Switches an invoice between direct debit ("P") and standard billing ("F") from the count
        ''' of direct-debit memberships for its tiers, service category and value date. Receipts,
        ''' free invoices and Bellemex invoices are never switched. Returns False and changes nothing
        ''' when no switch applies.
        ''' </summary>
        Friend Shared Function MettrePrelevementAuto(ByRef factEntity As IFactureEntity, ByVal bSave As Boolean) As Boolean
            If factEntity.EstRecu Or factEntity.EstGratuit Or factEntity.EstBellemex Then Return False
            Dim nCountAdh As Integer = AdhesionPrelAuto.GetCount(factEntity.NumeroTiers, factEntity.Prestation.Categorie, factEntity.DateValeur, True)
            ' At least one membership moves a standard invoice to direct debit, and no membership
            ' moves a direct-debit invoice back. Any other combination falls to the Else branch
            ' and leaves the invoice untouched.
            If nCountAdh > 0 And factEntity.EstFacture Then
                factEntity.TypeFacture = "P"
            ElseIf nCountAdh = 0 And factEntity.EstPrelevement Then
                factEntity.TypeFacture = "F"
            Else
                Return False
            End If
            ' Totals are recalculated after the type change and before any save, so a saved
            ' invoice carries totals for its new type.
            factEntity.RecalculTotaux()
            ' With bSave False the change stays in memory only and the caller must save. True is
            ' still returned to report that the type changed.
            If bSave Then factEntity.SaveToDatabase()
            Return True
        End Function

#End Region

#Region "CLASSES INTERNES"

        ''' <summary>
        ''' Carries the save outcome back from the NeedSaveToBatabase handler. SaveResult starts
        ''' False, so with no handler, or one that never sets it, the save reads as failed.
        ''' </summary>
        <DebuggerStepThrough()>
        Private NotInheritable Class NeedSaveToDatabaseEventArgs
            Inherits EventArgs
            Public Sub New()
                Me.SaveResult = False
            End Sub

#Region "SaveResult"
            Private _SaveResult As Boolean
            ''' <summary>
            ''' Booléen indiquant le résultat des sauvegardes de l'objet appelant.
            ''' </summary>
            Public Property SaveResult() As Boolean
                Get
                    Return Me._SaveResult
                End Get
                Set(ByVal value As Boolean)
                    Me._SaveResult = value
                End Set
            End Property
#End Region

        End Class

        <Serializable()>
        Partial Private NotInheritable Class StatsFacture
            Inherits SerializablePropertyTrackingObject

            ''' <summary>
            ''' Handlers report their outcome through e.SaveResult, which the caller reads after
            ''' this returns.
            ''' </summary>
            Private Sub OnNeedToSaveDatabase(ByVal e As NeedSaveToDatabaseEventArgs)
                RaiseEvent NeedSaveToBatabase(Me, e)
            End Sub

            ''' <summary>
            ''' An empty invoice starts with status "ND", every amount and count at zero, no payment
            ''' date, and a status object that is not overdue.
            ''' </summary>
            Public Sub New()
                Me._DbStatut = "ND"
                Me._DbBrut = New Montant()
                Me._DbRemise = New Montant()
                Me._DbNet = New Montant()
                Me._DbAjustementSuiteTitre = 0
                Me._DbTotalPaye = 0
                Me._DbResteAPayer = 0
                Me._DbNbArticles = 0
                Me._DbNbPaiements = 0
                Me._DbDerniereDatePaiement = Date.MinValue
                Me._DbDiminution = New Montant()
                Me._DbTotal = New Montant()
                Me._Statut = "ND"
                Me._Brut = New Montant()
                Me._Remise = New Montant()
                Me._Net = New Montant()
                Me._MontantTotal = 0
                Me._TotalPaye = 0
                Me._ResteAPayer = 0
                Me._NbArticles = 0
                Me._NbPaiements = 0
                Me._DerniereDatePaiement = Date.MinValue
                Me._Diminution = New Montant()
                Me._Total = New Montant()
                Me._StatutFacture = New StatutFacture(Me._Statut, False)
                Me._Evaluate_EnCours = False
                Me._DetermineStatut_EnCours = False
                Me._IsDirty = False
                Me._SavingLock = Guid.Empty
            End Sub

            ''' <summary>
            ''' Loads both the database snapshot (Db fields) and the active values, which start
            ''' equal to it. Every column except AjustementSuiteTitre and DerniereDatePaiement must
            ''' be non-null, because CDec, CInt and CDate throw on DBNull.
            ''' </summary>
            Public Sub New(ByVal dRow As DataRow, ByVal bEstHorsLimite As Boolean)
                If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

                Me._DbBrut = New Montant()
                Me._DbRemise = New Montant()
                Me._DbNet = New Montant()
                Me._DbDiminution = New Montant()
                Me._DbTotal = New Montant()

                'Données en base
                Me._IdFacture = CInt(dRow("IdFacture"))
                Me._DbStatut = dRow("Statut").ToString()
                Me._DbBrut.HT = CDec(dRow("BrutHT"))
                Me._DbBrut.Tva = CDec(dRow("BrutTVA"))
                Me._DbBrut.Ttc = CDec(dRow("BrutTTC"))
                Me._DbRemise.HT = CDec(dRow("RemiseHT"))
                Me._DbRemise.Tva = CDec(dRow("RemiseTVA"))
                Me._DbRemise.Ttc = CDec(dRow("RemiseTTC"))
                Me._DbNet.HT = CDec(dRow("NetHT"))
                Me._DbNet.Tva = CDec(dRow("NetTVA"))
                Me._DbNet.Ttc = CDec(dRow("NetTTC"))
                ' A null adjustment loads as 0, and further down a null last payment date loads as
                ' Date.MinValue, which stands for no payment yet.
                Me._DbAjustementSuiteTitre = If(dRow.IsNull("AjustementSuiteTitre"), 0, CDec(dRow("AjustementSuiteTitre")))
                Me._DbTotalPaye = CDec(dRow("TotalPaye"))
                Me._DbResteAPayer = CDec(dRow("ResteAPayer"))
                Me._DbNbArticles = CInt(dRow("NbArticles"))
                Me._DbNbPaiements = CInt(dRow("NbPaiements"))
                Me._DbDerniereDatePaiement = If(dRow.IsNull("DerniereDatePaiement"), Date.MinValue, CDate(dRow("DerniereDatePaiement")))
                Me._DbDiminution.HT = CDec(dRow("DiminutionHT"))
                Me._DbDiminution.Tva = CDec(dRow("DiminutionTVA"))
                Me._DbDiminution.Ttc = CDec(dRow("DiminutionTTC"))
                Me._DbTotal.HT = CDec(dRow("TotalHT"))
                Me._DbTotal.Tva = CDec(dRow("TotalTVA"))
                Me._DbTotal.Ttc = CDec(dRow("TotalTTC"))

                'Propriétés actives
                Me._Statut = Me._DbStatut
                Me._Brut = Me._DbBrut
                Me._Remise = Me._DbRemise
                Me._Net = Me._DbNet
                ' The active total is rebuilt from its parts and not taken from the TotalTTC
                ' column. It is net TTC minus diminution TTC plus the title adjustment. Example:
                ' net 1200.00, diminution 200.00 and adjustment -15.50 give 984.50.
                Me._MontantTotal = Me._DbNet.Ttc - Me._DbDiminution.Ttc + Me._DbAjustementSuiteTitre
                Me._TotalPaye = Me._DbTotalPaye
                Me._ResteAPayer = Me._DbResteAPayer
                Me._NbArticles = Me._DbNbArticles
                Me._NbPaiements = Me._DbNbPaiements
                Me._DerniereDatePaiement = Me._DbDerniereDatePaiement
                Me._Diminution = Me._DbDiminution
                Me._Total = Me._DbTotal

                'Méta
                Me._Evaluate_EnCours = False
                Me._DetermineStatut_EnCours = False
                Me._IsDirty = False
                Me._SavingLock = Guid.Empty
                ' The status object is built last, from the loaded status code and the overdue
                ' flag computed by the caller.
                Me._StatutFacture = New StatutFacture(Me._Statut, bEstHorsLimite)

            End Sub

            ''' <summary>
            ''' Required by ISerializable. Field state comes back through
            ''' InternalDeserializeOwnedData.
            ''' </summary>
            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <System.Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            ''' <summary>
            ''' The write order here must match InternalDeserializeOwnedData field for field,
            ''' because the reader takes values positionally with no names. A field added, removed
            ''' or moved must change in both methods at the same position. Data written in the old
            ''' order will not read back correctly.
            ''' </summary>
            Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
                If writer Is Nothing Then Throw New ArgumentNullException("writer")
                MyBase.InternalSerializeOwnedData(writer, context)
                writer.WriteOptimized(Me._IdFacture)
                writer.WriteOptimized(Me._DbStatut)
                writer.WriteObject(Me._DbBrut)
                writer.WriteObject(Me._DbRemise)
                writer.WriteObject(Me._DbNet)
                writer.WriteOptimized(Me._DbAjustementSuiteTitre)
                writer.WriteOptimized(Me._DbTotalPaye)
                writer.WriteOptimized(Me._DbResteAPayer)
                writer.WriteOptimized(Me._DbNbArticles)
                writer.WriteOptimized(Me._DbNbPaiements)
                writer.WriteOptimized(Me._DbDerniereDatePaiement)

                writer.WriteObject(Me._DbDiminution)
                writer.WriteObject(Me._DbTotal)
                writer.WriteOptimized(Me._Statut)

                writer.WriteObject(Me._Brut)
                writer.WriteObject(Me._Remise)
                writer.WriteObject(Me._Net)

                writer.WriteOptimized(Me._MontantTotal)
                writer.WriteOptimized(Me._TotalPaye)
                writer.WriteOptimized(Me._ResteAPayer)
                writer.WriteOptimized(Me._NbArticles)
                writer.WriteOptimized(Me._NbPaiements)
                writer.WriteOptimized(Me._DerniereDatePaiement)

                writer.WriteObject(Me._Diminution)
                writer.WriteObject(Me._Total)
                writer.WriteObject(Me._StatutFacture)
                ' The in-progress flags, the dirty flag and the saving lock travel with the
                ' object. A copy taken during an evaluation or a save carries that state with it.
                writer.Write(Me._Evaluate_EnCours)
                writer.Write(Me._DetermineStatut_EnCours)
                writer.Write(Me._IsDirty)
                writer.Write(Me._SavingLock)
            End Sub

            ''' <summary>
            ''' Reads back in exactly the order InternalSerializeOwnedData writes, Db fields first,
            ''' then active fields, then meta state.
            ''' </summary>
            Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
                If reader Is Nothing Then Throw New ArgumentNullException("reader")
                MyBase.InternalDeserializeOwnedData(reader, context)
                With reader
                    Me._IdFacture = .ReadOptimizedInt32()
                    Me._DbStatut = .ReadOptimizedString()
                    Me._DbBrut = CType(.ReadObject(), Montant)
                    Me._DbRemise = CType(.ReadObject(), Montant)
                    Me._DbNet = CType(.ReadObject(), Montant)
                    Me._DbAjustementSuiteTitre = .ReadOptimizedDecimal()
                    Me._DbTotalPaye = .ReadOptimizedDecimal()
                    Me._DbResteAPayer = .ReadOptimizedDecimal()
                    Me._DbNbArticles = .ReadOptimizedInt32()
                    Me._DbNbPaiements = .ReadOptimizedInt32()
                    Me._DbDerniereDatePaiement = .ReadOptimizedDateTime()

                    Me._DbDiminution = CType(.ReadObject(), Montant)
                    Me._DbTotal = CType(.ReadObject(), Montant)
                    Me._Statut = .ReadOptimizedString()

                    Me._Brut = CType(.ReadObject(), Montant)
                    Me._Remise = CType(.ReadObject(), Montant)
                    Me._Net = CType(.ReadObject(), Montant)

                    Me._MontantTotal = .ReadOptimizedDecimal()
                    Me._TotalPaye = .ReadOptimizedDecimal()
                    Me._ResteAPayer = .ReadOptimizedDecimal()
                    Me._NbArticles = .ReadOptimizedInt32()
                    Me._NbPaiements = .ReadOptimizedInt32()
                    Me._DerniereDatePaiement = .ReadOptimizedDateTime()

                    Me._Diminution = CType(.ReadObject(), Montant)
                    Me._Total = CType(.ReadObject(), Montant)
                    Me._StatutFacture = CType(.ReadObject(), StatutFacture)
                    Me._Evaluate_EnCours = .ReadBoolean()
                    Me._DetermineStatut_EnCours = .ReadBoolean()
                    Me._IsDirty = .ReadBoolean()
                    Me._SavingLock = .ReadGuid()
                End With
            End Sub

#Region "InternalClasses/Properties"
            ''' <summary>
            ''' Evenement déclenche pour la sauvegarde de l'entite Facture.
            ''' </summary>
            Public Event NeedSaveToBatabase As EventHandler(Of Facture.NeedSaveToDatabaseEventArgs)

            ''' <summary>
            ''' Identificateur de la facture.
            ''' </summary>
            Private _IdFacture As Integer

            ''' <summary>
            ''' Enregistre le statut de la facture telle qu'elle est chargée depuis la base de données.
            ''' </summary>
            Private _DbStatut As String

            ''' <summary>
            ''' Enregistre le montant brut de la facture tel que chargé depuis la base de données.
            ''' </summary>
            Private _DbBrut As Montant

            ''' <summary>
            ''' Enregistre la remise sur la facture telle que chargée depuis la base de données.
            ''' </summary>
            Private _DbRemise As Montant

            ''' <summary>
            ''' Enregistre le montant net de la facture tel que chargé depuis la base de données.
            ''' </summary>
            Private _DbNet As Montant

            ''' <summary>
            ''' Enregistre l'ajustement du titre MUSE depuis la base de données.
            ''' </summary>
            Private _DbAjustementSuiteTitre As Decimal

            ''' <summary>
            ''' Enregistre le montant total payé tel que chargé depuis la base de données.
            ''' </summary>
            Private _DbTotalPaye As Decimal

            ''' <summary>
            ''' Enregistre le montant restant à payé tel que chargé depuis la base de données.
            ''' </summary>
            Private _DbResteAPayer As Decimal

            ''' <summary>
            ''' Enregistre le nombre d'articles contenu dans la facture tels que chargé depuis la base de données.
            ''' </summary>
            Private _DbNbArticles As Integer

            ''' <summary>
            ''' Enregistre le nombre de payement effectuer sur la facture telle que chargé depuis la base de données.
            ''' </summary>
            Private _DbNbPaiements As Integer

            ''' <summary>
            ''' Enregistre la derniere date de payement de la facture tel quel chargée depuis la base de données.
            ''' </summary>
            Private _DbDerniereDatePaiement As Date

            ''' <summary>
            ''' Enregistre le montant des diminutions à la facture tel qu'elles sont chargées depuis la base de données,
            ''' </summary>
            Private _DbDiminution As Montant

            ''' <summary>
            ''' Enregistre le montant total de la facture tel qu'elle est chargée depuis la base de données.
            ''' </summary>
            Private _DbTotal As Montant

            ''' <summary>
            ''' Represente le statut actuel de la facture.
            ''' </summary>
            Private _Statut As String

            ''' <summary>
            ''' Represente le montant brut actuel de la facture.
            ''' </summary>
            Private _Brut As Montant

            ''' <summary>
            ''' Represente la remise actuel sur la facture.
            ''' </summary>
            Private _Remise As Montant

            ''' <summary>
            ''' Represente le montant net actuel de la facture.
            ''' </summary>
            Private _Net As Montant

            ''' <summary>
            ''' Represente le montant total actuel de la facture.
            ''' </summary>
            Private _MontantTotal As Decimal

            ''' <summary>
            ''' Represente le montant total payé actuel sur la facture.
            ''' </summary>
            Private _TotalPaye As Decimal

            ''' <summary>
            ''' Represente le montant reste a payé actuel sur la facture.
            ''' </summary>
            Private _ResteAPayer As Decimal

            ''' <summary>
            ''' Represente le nombre d'article actuel de la facture.
            ''' </summary>
            Private _NbArticles As Integer

            ''' <summary>
            ''' Represente le nombre de payement effectuer actuelle sur la facture.
            ''' </summary>
            Private _NbPaiements As Integer

            ''' <summary>
            ''' Represente la derniere date de payement actuelle sur la facture.
            ''' </summary>
            Private _DerniereDatePaiement As Date

            ''' <summary>
            ''' Represente la diminution actuelle sur la facture.
            ''' </summary>
            Private _Diminution As Montant

            ''' <summary>
            ''' Represente le montant total actuel correspondant a la facture.
            ''' </summary>
            Private _Total As Montant

            ''' <summary>
            ''' Represente le statut actuel de la facture.
            ''' </summary>
            ''' <remarks>
            ''' REMARQUES :
            ''' <para>
            ''' il indique ou non si la facture est en état : A recu, Impayé, hors limite ...</para>
            ''' </remarks>
            Private _StatutFacture As StatutFacture

            ''' <summary>
            ''' Flag indiquant qu'est en cours d'evaluation
            ''' </summary>
            Private _Evaluate_EnCours As Boolean

            ''' <summary>
            ''' Flag indiquant que le statut de la facture est en execution.
            ''' </summary>
            Private _DetermineStatut_EnCours As Boolean

            ''' <summary>
            ''' Flag indiquant que si la facture a subit des modifications depuis le dernier chargement ou sauvegarde.
            ''' </summary>
            Private _IsDirty As Boolean

            ''' <summary>
            ''' Jeton de vérouillage indiquant si un processus de sauvegarde est en cours.
            ''' </summary>
            Private _SavingLock As Guid

#End Region

#Region "Proprietes"

            ''' <summary>
            ''' Represente le statut actuel de la facture.
            ''' </summary>
            ''' <value>
            ''' Le statut actuel.
            ''' </value>
            ''' <returns>
            ''' Le statut actuel de la facture.
            ''' </returns>
            Public ReadOnly Property Statut As String
                Get
                    Return Me._Statut
                End Get
            End Property

            ''' <summary>
            ''' Represente l'etat actuel de la facture.
            ''' </summary>
            Public ReadOnly Property Etat As EtatFacture
                Get
                    ' Without a status object, which happens before one is assigned, this and the
                    ' other status properties fall back to neutral values instead of throwing.
                    If Me._StatutFacture Is Nothing Then Return EtatFacture.NonDefini
                    Return Me._StatutFacture.Etat
                End Get
            End Property

            ''' <summary>
            ''' Represente le libelle court de la statut actuel.
            ''' </summary>
            Public ReadOnly Property LibelleStatutCourt As String
                Get
                    If Me._StatutFacture Is Nothing Then Return String.Empty
                    Return Me._StatutFacture.LibelleStatutCourt
                End Get
            End Property

            ''' <summary>
            ''' Represente le libelle long du statut actuel.
            ''' </summary>
            Public ReadOnly Property LibelleStatutLong As String
                Get
                    If Me._StatutFacture Is Nothing Then Return String.Empty
                    Return Me._StatutFacture.LibelleStatutLong
                End Get
            End Property

            ''' <summary>
            ''' Represente l'etat impayé actuel de la facture.
            ''' </summary>
            Public ReadOnly Property EstImpaye As Boolean
                Get
                    If Me._StatutFacture Is Nothing Then Return False
                    Return Me._StatutFacture.EstImpaye
                End Get
            End Property

            ''' <summary>
            ''' Represente le montant brut de la facture chargé depuis la base.
            ''' </summary>
            ''' <value>
            ''' Le montant brut de la facture chargé depuis la base
            ''' </value>
            ''' <returns>
            ''' Le montant brut de la facture chargé depuis la base
            ''' </returns>
            Public ReadOnly Property Brut As Montant
                Get
                    Return Me._Brut
                End Get
            End Property

            ''' <summary>
            ''' Represente la remise de la facture chargée depuis la base.
            ''' </summary>
            ''' <value>
            ''' La remise de la facture charge depuis la base.
            ''' </value>
            ''' <returns>
            ''' La remise de la facture chargée depuis la base.
            ''' </returns>
            Public ReadOnly Property Remise As Montant
                Get
                    Return Me._Remise
                End Get
            End Property

            ''' <summary>
            ''' Represente le montant net de la facture chargé depuis la base.
            ''' </summary>
            ''' <value>
            ''' Le montant net de la facture chargée depuis la base.
            ''' </value>
            ''' <returns>
            ''' Le montant net de la facture chargée depuis la base.
            ''' </returns>
            Public ReadOnly Property Net As Montant
                Get
                    Return Me._Net
                End Get
            End Property

            ''' <summary>
            ''' Represente le montant total actuel de la facture.
            ''' </summary>
            ''' <value>
            ''' Le montant total actuel.
            ''' </value>
            ''' <returns>
            ''' Le montant total actuel de la facture.
            ''' </returns>
            Public ReadOnly Property MontantTotal As Decimal
                Get
                    ' Rounding applies only on read, and the field keeps full precision.
                    ' Math.Round defaults to banker's rounding, so 10.125 reads as 10.12 and
                    ' 10.135 as 10.14.
                    Return Math.Round(Me._MontantTotal, 2)
                End Get
            End Property

            ''' <summary>
            ''' Represente les sommes total deja payé de la facture.
            ''' </summary>
            ''' <value>
            ''' Les sommes total deja payé.
            ''' </value>
            ''' <returns>
            ''' Les sommes total deja payé.
            ''' </returns>
            Public ReadOnly Property TotalPaye As Decimal
                Get
                    Return Math.Round(Me._TotalPaye, 2)
                End Get
            End Property

            ''' <summary>
            ''' Represente la somme restant a payé de la facture.
            ''' </summary>
            ''' <value>
            ''' La somme restant a payé.
            ''' </value>
            ''' <returns>
            ''' La somme restant a payé de la facture.
            ''' </returns>
            Public ReadOnly Property RestePayer As Decimal
                Get
                    Return Math.Round(Me._ResteAPayer, 2)
                End Get
            End Property

            ''' <summary>
            ''' Represente l'ajustement du titre sur la facture.
            ''' </summary>
            ''' <value>
            ''' L'ajustement du titre MUSE.
            ''' </value>
            ''' <returns>
            ''' L'ajustement du titre Muse sur la facture.
            ''' </returns>
            Public Property AjustementSuiteTitre As Decimal
                Get
                    ' Both get and set round to 2 decimals, so the stored adjustment never carries
                    ' more. Setting it writes the Db field and does not recompute MontantTotal,
                    ' which was fixed at load.
                    Return Math.Round(Me._DbAjustementSuiteTitre, 2)
                End Get
                Set(ByVal value As Decimal)
                    Me._DbAjustementSuiteTitre = Math.Round(value, 2)
                End Set
            End Property

            ''' <summary>
            ''' Represente le nombre d'articles de la facture.
            ''' </summary>
            ''' <value>
            ''' Le nombre d'article sur la facture.
            ''' </value>
            ''' <returns>
            ''' Le nombre d'article de la facture.
            ''' </returns>
            Public ReadOnly Property NombreArticles As Integer
                Get
                    Return Me._NbArticles
                End Get
            End Property

            ''' <summary>
            ''' Represente le nombre de payement de la facture.
            ''' </summary>
            ''' <value>
            ''' Le nombre de payement effectué sur la facture.
            ''' </value>
            ''' <returns>
            ''' Le nombre de payement de la facture.
            ''' </returns>
            Public ReadOnly Property NombrePaiements As Integer
                Get
                    Return Me._NbPaiements
                End Get
            End Property

            ''' <summary>
            ''' Represente la date du dernier payement effectué sur la facture.
            ''' </summary>
            ''' <value>
            ''' La date du dernier payement effectué sur a facture.
            ''' </value>
            ''' <returns>
            ''' La derniere date de payement de la facture.
            ''' </returns>
            Public ReadOnly Property DerniereDatePaiement As DateTime
                Get
                    Return Me._DerniereDatePaiement
                End Get
            End Property

            ''' <summary>
            ''' Represente les diminutions effectuées sur la facture.
            ''' </summary>
            ''' <value>
            ''' Les diminutions actuelles sur la facture.
            ''' </value>
            ''' <returns>
            ''' Les diminutions de la facture
            ''' </returns>
            Public ReadOnly Property Diminution As Montant
                Get
                    Return Me._Diminution
                End Get
            End Property

            ''' <summary>
            ''' Represente le montant total actuel de la facture.
            ''' </summary>
            ''' <value>
            ''' Le montant total actuel.
            ''' </value>
            ''' <returns>
            ''' Le montant total actuel de la facture.
            ''' </returns>
            Public ReadOnly Property Total As Montant
                Get
                    Return Me._Total
                End Get
            End Property

#End Region

            ''' <summary>
            ''' Valide la facture.
            ''' </summary>
            ''' <returns>
            ''' Un blooleean indicant si la facture a été validé ou non.
            ''' </returns>
            ''' <remarks>
            ''' REMARQUES :
            ''' <para>
            ''' Elle vérifie si la facture n'as pas été payé à un montant superieur de celui dû.</para>
            ''' </remarks>
            Public Function Validate(ByVal fact As Facture) As Boolean
                ' Rejects an overpayment. The paid figure is the rounded TotalPaye plus the title
                ' adjustment, compared with the rounded MontantTotal. Example: total 984.50 and
                ' paid 990.00 with no adjustment warns and returns False; a paid figure equal to
                ' the total passes. fact supplies only the id for the message, but it must not be
                ' Nothing because its id is read before any check.
                Dim sMsgIntro As String = "Facture - Saisie non valide [ID: {0}]".ToFormatInvariant(fact.IdFacture)
                Dim nMontantPaye As Decimal = Me.TotalPaye + Me._DbAjustementSuiteTitre
                If nMontantPaye > Me.MontantTotal Then
                    ' {0:C2} and {1:C2} format both amounts as currency in the current culture.
                    UserMessage.MessageWarning(sMsgIntro, "Le montant payé ({0:C2}) ne peut être supérieur au montant total de la facture ({1:C2}) !" _
                        , nMontantPaye, Me.MontantTotal)
                    Return False
                End If
                Return True
            End Function

        End Class

#End Region

    End Class

End Namespace
