Option Explicit On
Option Infer Off
Option Strict On

Imports Lordaren.InterServices.Data
Imports Lordaren.Core.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions

Namespace Objets

   Partial Public Class Cotisation
      Inherits BaseLordarenUpdatableDataEntity
      Implements GallaTor.UI.Core.ITiersInformation
      Implements GallaTor.Objets.Core.ICopyable(Of Cotisation)
      Implements IFactureEntity
      Implements IElementTransfertDetteAtm
      Implements IScinderCvo

#Region "Properties"

      ''' <summary>
      ''' Delegates to the summary returned by BilanCvo, like the other C.V.O amount properties
      ''' below. The values are never stored on this object, so they follow whatever summary
      ''' BilanCvo currently holds.
      ''' </summary>
      Public ReadOnly Property CvoForfaitOC As MontantCvo
         Get
            Return BilanCvo.CvoForfaitOC
         End Get
      End Property

      ''' <summary>
      ''' C.V.O D'Equin.
      ''' </summary>
      Public ReadOnly Property CvoEquin As MontantCvo
         Get
            Return BilanCvo.CvoEquin
         End Get
      End Property

      ''' <summary>
      ''' Montant de la C.V.O Volailles.
      ''' </summary>
      Public ReadOnly Property CvoVolaille As MontantCvo
         Get
            Return BilanCvo.CvoVolaille
         End Get
      End Property

      ''' <summary>
      ''' C.V.O Totale calculée
      ''' </summary>
      Public ReadOnly Property CvoTotal As MontantCvo
         Get
            Return BilanCvo.CvoTotal
         End Get
      End Property

      ''' <summary>
      ''' Nombres d'espèces
      ''' </summary>
      Public ReadOnly Property CvoNombreEspeces As Integer
         Get
            Return BilanCvo.CvoNombreEspeces
         End Get
      End Property

      ''' <summary>
      ''' The brackets only escape the identifier. The dictionary comes straight from the same
      ''' BilanCvo summary as the amounts above.
      ''' </summary>
      Public ReadOnly Property [EspeceDictionary] As EspeceCvoDictionary
         Get
            Return BilanCvo.EspeceDictionary
         End Get
      End Property

      ''' <summary>
      ''' A code of 0 means no transfer fee has been split off.
      ''' </summary>
      Public ReadOnly Property HasCvoRetiree As Boolean
         Get
            ' CodeCotisationTransfertAtm is the only input, so a fee counts as split even when the
            ' linked transfer fee itself cannot be read. DateCvoRetiree and both LibelleInfo
            ' properties start from this test.
            Return (CodeCotisationTransfertAtm <> 0)
         End Get
      End Property

      ''' <summary>
      ''' Returns Date.MinValue both when nothing was split off and when the linked transfer fee is
      ''' not available.
      ''' </summary>
      Public ReadOnly Property DateCvoRetiree As Date
         Get
            ' The flag is checked first, so CotisationTransfertAtm is not read at all for a fee
            ' that was never split.
            If Not HasCvoRetiree Then
               Return Date.MinValue
            End If
            If CotisationTransfertAtm Is Nothing Then
               Return Date.MinValue
            Else
               ' The split date is the creation date of the linked transfer fee. This fee holds no
               ' date of its own for the split.
               Return CotisationTransfertAtm.DateCreation
            End If
         End Get
      End Property

      ''' <summary>
      ''' Yields one of three texts: empty when nothing was split, a text with no date, or a text
      ''' with the date taken from DateCvoRetiree.
      ''' </summary>
      Public ReadOnly Property LibelleInfoCvoRetiree As String
         Get
            If Not HasCvoRetiree Then
               Return String.Empty
            End If
            ' When the linked fee is not available, the text still reports the split but carries
            ' no date.
            If CotisationTransfertAtm Is Nothing Then
               Return "C.V.O retirée"
            Else
               ' The formatting is invariant, but ToShortDateString already turned the date into
               ' text using the current culture. The date layout therefore still follows the
               ' current culture.
               Return "C.V.O retirée le {0}".ToFormatInvariant(Me.DateCvoRetiree.ToShortDateString)
            End If
         End Get
      End Property

      ''' <summary>
      ''' The amounts shown belong to the transfer fee's own summary, not to this fee. Once split,
      ''' the levy lives on that other fee.
      ''' </summary>
      Public ReadOnly Property LibelleInfoMontantCvoRetiree As String
         Get
            If Not HasCvoRetiree Then
               Return String.Empty
            End If
            ' Starts as Nothing, so a missing transfer fee and a transfer fee without a summary
            ' both end in the marker text below.
            Dim bilan As BaseBilanCvo = Nothing
            If CotisationTransfertAtm IsNot Nothing Then
               bilan = CotisationTransfertAtm.BilanCvo
            End If
            ' A split that has no readable summary shows a marker text instead of amounts.
            If bilan Is Nothing Then
               Return "## ERROR ##"
            End If
            ' The three amounts are read separately from CvoTotal and are not added up here. A
            ' summary holding HT 100.00, Tva 20.00 and Ttc 120.00 prints those three figures as
            ' they stand.
            Return "Montant C.V.O : {0:N2} € HT + {1:N2} € TVA = {2:N2} € TTC".ToFormat(bilan.CvoTotal.HT, bilan.CvoTotal.Tva, bilan.CvoTotal.Ttc)
         End Get
      End Property

      ''' <summary>
      ''' A code of 0 means the debt has not been transferred.
      ''' </summary>
      Public ReadOnly Property HasDetteCvoTransfereAtm As Boolean Implements IElementTransfertDetteAtm.HasDetteCvoTransfereAtm
         Get
            ' Reads CodeBordereauTransDetteAtm, which is distinct from the split code that
            ' HasCvoRetiree tests. A fee can therefore report a split, a debt transfer, both, or
            ' neither.
            Return (Me.CodeBordereauTransDetteAtm <> 0)
         End Get
      End Property

      ''' <summary>
      ''' Returns one of three texts: empty when there is no transfer, a text with the slip's
      ''' creation date, or the same text without a date when the slip cannot be read.
      ''' </summary>
      Public ReadOnly Property LibelleInfoTransfertDetteAtm As String Implements IElementTransfertDetteAtm.LibelleInfoTransfertDetteAtm
         Get
            If Not Me.HasDetteCvoTransfereAtm Then
               Return String.Empty
            End If
            ' The date shown is the creation date of the linked slip, formatted with
            ' ToShortDateString in the current culture.
            If Me.BordereauTransDetteAtm IsNot Nothing Then
               Return "C.V.O : Dette tranférée à l'A.T.M le {0}".ToFormatInvariant(Me.BordereauTransDetteAtm.DateCreation.ToShortDateString)
            Else
               Return "C.V.O : Dette tranférée à l'A.T.M"
            End If
         End Get
      End Property

      ''' <summary>
      ''' Nothing is refused here, because passing Nothing to MajTransfertDetteATM removes the
      ''' transfer, as OterTransfertDetteCvoAtm does.
      ''' </summary>
      Public Function TransfererDetteCvoAtm(ByVal bord As BordereauTransDetteAtm) As Boolean Implements IElementTransfertDetteAtm.TransfererDetteCvoAtm
         ' Passing Nothing throws here. Removing a transfer goes only through
         ' OterTransfertDetteCvoAtm, which hands Nothing to MajTransfertDetteATM itself.
         If bord Is Nothing Then
            Throw New ArgumentNullException("bord")
         End If
         ' The Boolean result is whatever MajTransfertDetteATM returns for the given slip.
         Return Me.MajTransfertDetteATM(bord)
      End Function

      Public Function OterTransfertDetteCvoAtm() As Boolean Implements IElementTransfertDetteAtm.OterTransfertDetteCvoAtm
         ' Uses the same MajTransfertDetteATM path as TransfererDetteCvoAtm, with Nothing in place
         ' of a slip.
         Return Me.MajTransfertDetteATM(Nothing)
      End Function

      ''' <summary>
      ''' Returns the year built in FillEntityFromDataRow, where the two-digit CdAnnee column is
      ''' given the "20" prefix.
      ''' </summary>
      Public ReadOnly Property Campagne As GallaTor.Objets.References.Annee
         Get
            Return Me._Annee
         End Get
      End Property

      ''' <summary>
      ''' MotifRefusScinderCvo is evaluated again on every read, so the answer tracks the fee's
      ''' current payment and transfer state.
      ''' </summary>
      Public ReadOnly Property CanScinderCvo As Boolean Implements IScinderCvo.CanScinderCvo
         Get
            ' True only when MotifRefusScinderCvo gives no reason.
            Return String.IsNullOrEmpty(Me.MotifRefusScinderCvo)
         End Get
      End Property

      Public ReadOnly Property MotifRefusScinderCvo As String Implements IScinderCvo.MotifRefusScinderCvo
         Get
            ' Checks run in this order and the first reason that matches is returned. An empty
            ' string means the levy may be split. Unvalidated fees are refused only for years up
            ' to 2022.
            If Me.CodeOrganisme = "ATMRU" Then
               ' This is an exact, case-sensitive comparison against the CdOrganisme text read
               ' from the row. It is the first test, so such a fee is refused even when it has no
               ' levy.
               Return "Cette cotisation à rattachée à 'ATM Rumninants'."
            ElseIf Not Me.HasCvo Then
               ' Only reached when the organism test passed, so a fee from "ATMRU" never gets this
               ' message.
               Return "Cette cotisation n'a pas de CIE."
            ElseIf Me.HasDetteCvoTransfereAtm Then
               Return "La CIE de cette cotisation a déjà été transférée à l'ATM."
            ElseIf (Not Me.CotisationValidee And Me.Annee <= 2022) Then
               ' Uses And rather than AndAlso, so both conditions are evaluated. Only a fee that
               ' is both unvalidated and from a year up to 2022 is refused here. Unvalidated fees
               ' from later years go on to the payment checks.
               Return "Cette cotisation n'étant pas validée, il n'est pas possible d'en retirer la CIE."
            ElseIf Me.FactureRestePayer = 0 Then
               ' The fully paid test comes before the partial test. With a total of 120.00 and
               ' nothing left to pay, the message is this one, not the partial one.
               Return "Cette cotisation étant totalement payée, il n'est pas possible d'en retirer la CIE."
            Else
               ' Any payment makes the remainder differ from the total. With a total of 120.00 and
               ' 80.00 still due, the fee counts as partly paid and is refused.
               If Me.TotalTtc <> Me.FactureRestePayer Then
                  Return "Cette cotisation étant partiellement payée (reste {0:C2}), il n'est pas possible de retirer la CIE.".ToFormat(Me.FactureRestePayer)
               End If
            End If
            ' An empty string is returned only when no branch above produced a reason. That means
            ' an unpaid fee with a levy, no debt transfer and a remainder equal to TotalTtc.
            Return String.Empty
         End Get
      End Property

      Public ReadOnly Property LibelleInfoMontantHorsCvo As String Implements IScinderCvo.LibelleInfoMontantHorsCvo
         Get
            ' With a total of 150.00 TTC and a levy of 30.00 TTC, this shows 120.00. It is empty
            ' when the fee has no levy.
            Dim montantHorsCvoTtc As Decimal = Me.TotalTtc - Me.CvoTotal.Ttc
            ' The difference has already been computed at this point, so CvoTotal is read even for
            ' a fee with no levy. That value is simply not shown.
            If Not Me.HasCvo Then
               Return String.Empty
            Else
               Return "Montant cotisation hors C.V.O : {0:N2} € TTC".ToFormatInvariant(montantHorsCvoTtc)
            End If
         End Get
      End Property

      ''' <summary>
      ''' Splits the levy into a separate transfer fee, saves this fee and updates the invoice
      ''' observations in one transaction. Returns False without opening a transaction when the
      ''' split is refused or there is no fee type.
      ''' </summary>
      Public Function ScinderCvo() As Boolean Implements IScinderCvo.ScinderCvo
         ' Uses the same ordered checks as MotifRefusScinderCvo. A refused split returns before
         ' any worker or transaction exists.
         If Not CanScinderCvo Then
            Return False
         End If

         ' Also checked before the transaction opens, so a fee without a type never reaches
         ' BeginTransaction.
         If Me.TypeCotisation Is Nothing Then
            Return False
         End If

         ' A fresh worker instance opens the transaction. The Observations update below runs on
         ' this same worker and passes no transaction id of its own.
         Dim idw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
         Dim idTransaction As Guid = idw.BeginTransaction
         ' Read before the split and save, because saving regenerates the invoice. The value is
         ' written back to Observations once the save has succeeded.
         Dim referenceFacture As String = Me.Facture.BellemexCleRdoFirstArticle

         ' The fee type for the transfer is created on first use. Its dictionary is then reset so
         ' the cached types are read again and include it.
         If Not Me.TypeCotisation.HasTransfertAtm Then
            If Not Me.TypeCotisation.CreateTypeCotisationPourTransfertAtm Then
               ' Jumps straight to the rollback, so ResetDictionary is skipped when the type could
               ' not be created.
               GoTo ERROR_EXIT
            End If
            TypeCotisation.ResetDictionary()
         End If

         ' When this returns False, control leaves the If block and falls through onto the
         ' ERROR_EXIT label. The same fall-through happens when SaveToDatabase returns False.
         If CreateCotisationPourTransfertAtm() Then

            ' The reload rereads this fee's row after the transfer fee has been created, and the
            ' totals are recalculated from it. Both happen between the changing and changed
            ' notifications for CanScinderCvo.
            MyBase.OnPropertyChanging("CanScinderCvo")
            ' Recharger la cotisation initiale.
            MyBase.Reload()
            ' The totals are recalculated from the reloaded row, so they reflect the fee after the
            ' transfer fee was created. The save below writes those totals.
            RecalculTotaux()
            MyBase.OnPropertyChanged("CanScinderCvo")

            ' Maj.
            If MyBase.SaveToDatabase() Then
               ' Mettre à jour la référence de la facture.
               If Not idw.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET Observations=@Observations WHERE IdFacture=@IdFacture;",
                                          New Microsoft.Data.SqlClient.SqlParameter("@Observations", If(referenceFacture, String.Empty)),
                                          New Microsoft.Data.SqlClient.SqlParameter("@IdFacture", Me.Facture.IdFacture)).Success Then
                  ' Reached when the Observations update does not report success. The value sent
                  ' was referenceFacture, or an empty string when that reference was Nothing.
                  GoTo ERROR_EXIT
               End If
               ' The commit happens only after the transfer fee creation, the save and the
               ' Observations update have all succeeded.
               idw.CommitTransaction(idTransaction)
               Return True
            End If
         End If

' Reached when creating the fee type fails, when creating the transfer fee fails, or when the save
' fails. Every step taken since BeginTransaction is rolled back.
ERROR_EXIT:
         ' Every failure path arrives here, and the method returns False after the rollback.
         idw.RollbackTransaction(idTransaction)
         Return False
      End Function

      Public Function Copy() As Cotisation Implements GallaTor.Objets.Core.ICopyable(Of Cotisation).Copy
         ' CopyCore is expected to return a Cotisation. DirectCast throws InvalidCastException if
         ' it returns any other type.
         Return DirectCast(MyBase.CopyCore, Cotisation)
      End Function

#End Region

#Region "Base de données"

      ''' <summary>
      ''' A reload reads the row again by IdComplementCotisation.
      ''' </summary>
      Protected Overrides ReadOnly Property ReloadDataRow As DataRow
         Get
            ' The current IdComplementCotisation is read each time a reload is requested.
            ' ScinderCvo relies on this through MyBase.Reload.
            Return ReadData(IdComplementCotisation)
         End Get
      End Property

      ''' <summary>
      ''' Each update gets a new worker instance.
      ''' </summary>
      Protected Overrides ReadOnly Property UpdateDataWorker As GallaTor.Data.DBWorker
         Get
            ' Nothing is cached, so two updates never share a worker through this property.
            Return InterServicesDataWorker.NewInstance
         End Get
      End Property

      Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
         ' The check comes before any field is set, so a Nothing row leaves the object unchanged.
         If dRow Is Nothing Then
            Throw New ArgumentNullException("dRow")
         End If

         ' The primary key is set first, before any other column is read.
         MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdComplCotisation")))

         ' The integer is converted to the enum without checking that a matching member exists. An
         ' unknown code is kept as it stands.
         Dim typeTiers As Lordaren.InterServices.Objets.TypeTiersEnum = CType(CInt(dRow.Item("TypeTiers")), Lordaren.InterServices.Objets.TypeTiersEnum)
         ' The holder number is used only for members whose NumDetenteur is not null, and it is
         ' trimmed. All other tiers are identified by number and type alone.
         Me._NumeroTiers = If(typeTiers = InterServices.Objets.TypeTiersEnum.Cheptel And Not dRow.IsNull("NumDetenteur"),
            New Lordaren.InterServices.Objets.IdentifiantTiers(dRow.Item("NumeroTiers").ToString, typeTiers, dRow.Item("NumDetenteur").ToString.Trim),
            New Lordaren.InterServices.Objets.IdentifiantTiers(dRow.Item("NumeroTiers").ToString, typeTiers))

         ' CdAnnee holds two digits and gets the prefix "20", so "23" gives year 2023.
         Me._Annee = New GallaTor.Objets.References.Annee("20" & dRow.Item("CdAnnee").ToString)

         ' DBNull.ToString gives an empty string, so a null organism code becomes empty text
         ' rather than Nothing. TypeFacture, CdOrganismePrest and EspeceRegroupement are read the
         ' same way.
         Me.CodeOrganisme = dRow.Item("CdOrganisme").ToString
         Me._CdTypeCotisation = CInt(dRow.Item("CdTypeCotisation"))

         Me._TypeFacture = dRow.Item("TypeFacture").ToString
         ' A new dictionary instance is taken on every fill. The code in _TypeFacture is kept
         ' alongside the object looked up from it, and only the code is sent back on save.
         Dim dico As DictionarySpecialized.TypeFactureDictionary = DictionarySpecialized.TypeFactureDictionary.NewInstance
         ' The invoice type is looked up by its code in the type dictionary.
         Me._RefTypeFacture = dico(Me._TypeFacture)
         ' DtCreation and DtValeur use a plain CDate, so both columns must be non-null for the
         ' fill to succeed.
         Me._DtCreation = CDate(dRow.Item("DtCreation"))
         ' Nullable columns fall back to an empty string, zero or Date.MinValue. Columns read with
         ' a plain CBool, CDate or CInt must not be null, since converting DBNull throws.
         Me._Commentaire = If(Not dRow.IsNull("Commentaire"), dRow.Item("Commentaire").ToString, String.Empty)
         Me._Categorie = If(Not dRow.IsNull("Categorie"), dRow.Item("Categorie").ToString, String.Empty)
         Me._AdhNotifElectronique = CBool(dRow.Item("AdhNotifElectronique"))
         Me._SecteurCL = If(Not dRow.IsNull("SectCL"), dRow.Item("SectCL").ToString, String.Empty)
         Me._DtEditLivreBovin = If(Not dRow.IsNull("DtEditLivreBovin"), CDate(dRow.Item("DtEditLivreBovin")), Date.MinValue)
         Me._NbBovins = If(Not dRow.IsNull("NbBovins"), CDec(dRow.Item("NbBovins")), Decimal.Zero)
         ' The fallback is typed as CByte(0) so both branches of If share the Byte type. Without
         ' that cast, Option Strict would reject the Integer literal.
         Me._NbPagesLivreBovin = If(Not dRow.IsNull("NbPagesLivreBovin"), CByte(dRow.Item("NbPagesLivreBovin")), CByte(0))
         Me._NbMvtPapier = If(Not dRow.IsNull("NbMvtPapier"), CInt(dRow.Item("NbMvtPapier")), 0)
         Me._NbMvtElectronique = If(Not dRow.IsNull("NbMvtElectronique"), CInt(dRow.Item("NbMvtElectronique")), 0)
         Me._NbMvtIgnore = If(Not dRow.IsNull("NbMvtIgnore"), CInt(dRow.Item("NbMvtIgnore")), 0)
         Me._AvecRemise = CBool(dRow.Item("AvecRemise"))
         Me._QuantiteRemise = If(Not dRow.IsNull("QuantiteRemise"), CDec(dRow.Item("QuantiteRemise")), Decimal.Zero)
         Me._AvecRemiseNotifElectronique = CBool(dRow.Item("AvecRemiseNotifElectronique"))
         Me._AvecPartASDA = CBool(dRow.Item("AvecPartASDA"))
         Me._AvecPartGDS = CBool(dRow.Item("AvecPartGDS"))
         Me._AvecPartFDSEA = CBool(dRow.Item("AvecPartFDSEA"))
         Me._AvecPartEDE = CBool(dRow.Item("AvecPartEDE"))
         Me._AvecPartCaisseSolidarite = CBool(dRow.Item("AvecPartCaisseSolidarite"))
         Me._AvecRemboursementN98 = CBool(dRow.Item("AvecRemboursementN98"))
         Me._NbTotalN98 = If(Not dRow.IsNull("NbTotalN98"), CDec(dRow.Item("NbTotalN98")), Decimal.Zero)
         Me._NbRemboursementN98 = If(Not dRow.IsNull("NbRemboursementN98"), CDec(dRow.Item("NbRemboursementN98")), Decimal.Zero)
         Me._UbeVache = If(Not dRow.IsNull("UbeVache"), CDec(dRow.Item("UbeVache")), Decimal.Zero)
         Me._UbeAutreBovins = If(Not dRow.IsNull("UbeAutreBovins"), CDec(dRow.Item("UbeAutreBovins")), Decimal.Zero)
         Me._AvecForfaitBovins = CBool(dRow.Item("AvecForfaitBovins"))
         Me._AvecNbBovins = CBool(dRow.Item("AvecNbBovins"))
         Me._AvecForfaitOC = CBool(dRow.Item("AvecForfaitOC"))
         ' Stays Nothing when the census year is null.
         Me._AnneeRecensementOC = If(Not dRow.IsNull("AnneeRecensementOC"), New GallaTor.Objets.References.Annee(dRow.Item("AnneeRecensementOC").ToString), Nothing)
         Me._OvinsLaitReproducteurs = If(Not dRow.IsNull("OvinsLaitReproducteurs"), CDec(dRow.Item("OvinsLaitReproducteurs")), Decimal.Zero)
         Me._OvinsViandeReproducteurs = If(Not dRow.IsNull("OvinsViandeReproducteurs"), CDec(dRow.Item("OvinsViandeReproducteurs")), Decimal.Zero)
         Me._CaprinsLaitReproducteurs = If(Not dRow.IsNull("CaprinsLaitReproducteurs"), CDec(dRow.Item("CaprinsLaitReproducteurs")), Decimal.Zero)
         Me._CaprinsViandeReproducteurs = If(Not dRow.IsNull("CaprinsViandeReproducteurs"), CDec(dRow.Item("CaprinsViandeReproducteurs")), Decimal.Zero)
         Me._OvinsEngraissesAnneePassee = If(Not dRow.IsNull("OvinsEngraissesAnneePassee"), CDec(dRow.Item("OvinsEngraissesAnneePassee")), Decimal.Zero)
         Me._CaprinsEngraissesAnneePassee = If(Not dRow.IsNull("CaprinsEngraissesAnneePassee"), CDec(dRow.Item("CaprinsEngraissesAnneePassee")), Decimal.Zero)
         Me._DtValeur = CDate(dRow.Item("DtValeur"))
         ' ModeNbBovins is trimmed on read, so values padded in the database come back without
         ' trailing spaces.
         Me._ModeNbBovins = If(Not dRow.IsNull("ModeNbBovins"), dRow.Item("ModeNbBovins").ToString.Trim, String.Empty)

         Me._AvecAboNotifElec = CBool(dRow.Item("AvecAboNotifElec"))
         Me._EstAboEstElevageBovin = CBool(dRow.Item("EstAboEstElevageBovin"))
         Me._EstAboEstElevageOvin = CBool(dRow.Item("EstAboEstElevageOvin"))
         Me._EstAboSiteNeutreBovin = CBool(dRow.Item("EstAboSiteNeutreBovin"))
         Me._EstAboSiteNeutreOvin = CBool(dRow.Item("EstAboSiteNeutreOvin"))
         Me._EstAboFTP = CBool(dRow.Item("EstAboFTP"))
         Me._AvecAboCPB = CBool(dRow.Item("AvecAboCPB"))
         Me._AvecDocCircOC = CBool(dRow.Item("AvecDocCircOC"))
         Me._NbDocCircOC = If(Not dRow.IsNull("NbDocCircOC"), CInt(dRow.Item("NbDocCircOC")), 0)
         ' A null column becomes 0. On save, a 0 is sent back as DBNull, so a null survives a load
         ' and save round trip.
         Me._CdTransfertDetteAtm = If(Not dRow.IsNull("CdTransfertDetteAtm"), CInt(dRow.Item("CdTransfertDetteAtm")), 0)

         Me._AvecForfaitElevageBovin = CBool(dRow.Item("AvecForfaitElevageBovin"))
         Me._AvecForfaitElevageBovinGDS = CBool(dRow.Item("AvecForfaitElevageBovinGDS"))
         Me._AvecForfaitElevageVolaille = CBool(dRow.Item("AvecForfaitElevageVolaille"))
         Me._AvecCvoVolaille = CBool(dRow.Item("AvecCvoVolaille"))

         Me._AvecPartCaisseSolidarite2 = CBool(dRow.Item("AvecPartCaisseSolidarite2"))
         Me._AvecFactBouclesN10 = CBool(dRow.Item("AvecFactBouclesN10"))
         Me._NbBouclesN10HDX = If(Not dRow.IsNull("NbBouclesN10HDX"), CShort(dRow.Item("NbBouclesN10HDX")), CShort(0))
         Me._NbBouclesN10FDX = If(Not dRow.IsNull("NbBouclesN10FDX"), CShort(dRow.Item("NbBouclesN10FDX")), CShort(0))
         Me._AvecFactBouclesR2Elec = CBool(dRow.Item("AvecFactBouclesR2Elec"))
         Me._NbBouclesR2HDX = If(Not dRow.IsNull("NbBouclesR2HDX"), CShort(dRow.Item("NbBouclesR2HDX")), CShort(0))
         Me._NbBouclesR2FDX = If(Not dRow.IsNull("NbBouclesR2FDX"), CShort(dRow.Item("NbBouclesR2FDX")), CShort(0))
         ' Same round trip as CdTransfertDetteAtm: null is read as 0 and 0 is written back as
         ' DBNull.
         Me._CdComplCotisTrfAtm = If(Not dRow.IsNull("CdComplCotisTrfAtm"), CInt(dRow.Item("CdComplCotisTrfAtm")), 0)
         Me._CdOrganismePrest = dRow.Item("CdOrganismePrest").ToString

         Me._AvecPartGdsAsdaRech = CBool(dRow.Item("AvecPartGdsAsdaRech"))
         Me._AvecPartFMSE = CBool(dRow.Item("AvecPartFMSE"))

         Me._AvecPartCaisseCoupDur = CBool(dRow.Item("AvecPartCaisseCoupDur"))
         Me._AvecForfaitElevageOcGds = CBool(dRow.Item("AvecForfaitElevageOcGds"))
         Me._AvecPartGdsOC = CBool(dRow.Item("AvecPartGdsOC"))
         Me._AvecPartFmseOC = CBool(dRow.Item("AvecPartFmseOC"))

         Me._OvinsLaitNesAnneePassee = If(Not dRow.IsNull("OvinsLaitNesAnneePassee"), CDec(dRow.Item("OvinsLaitNesAnneePassee")), Decimal.Zero)
         Me._OvinsViandeNesAnneePassee = If(Not dRow.IsNull("OvinsViandeNesAnneePassee"), CDec(dRow.Item("OvinsViandeNesAnneePassee")), Decimal.Zero)
         Me._CaprinsLaitNesAnneePassee = If(Not dRow.IsNull("CaprinsLaitNesAnneePassee"), CDec(dRow.Item("CaprinsLaitNesAnneePassee")), Decimal.Zero)
         Me._CaprinsViandeNesAnneePassee = If(Not dRow.IsNull("CaprinsViandeNesAnneePassee"), CDec(dRow.Item("CaprinsViandeNesAnneePassee")), Decimal.Zero)

         Me._AvecPartAsdaVerte = CBool(dRow.Item("AvecPartAsdaVerte"))
         Me._AvecPartAsdaJaune = CBool(dRow.Item("AvecPartAsdaJaune"))
         Me._AvecPartAsdaVerteJaune = CBool(dRow.Item("AvecPartAsdaVerteJaune"))
         Me._AvecCaisseCoupDurVolaille = CBool(dRow.Item("AvecCaisseCoupDurVolaille"))
         Me._NbCaisseCoupDurVolaille = If(Not dRow.IsNull("NbCaisseCoupDurVolaille"), CDec(dRow.Item("NbCaisseCoupDurVolaille")), Decimal.Zero)
         Me._AvecFactMouvements = CBool(dRow.Item("AvecFactMouvements"))
         Me._DtMinAboNotifBovin = If(Not dRow.IsNull("DtMinAboNotifBovin"), CDate(dRow.Item("DtMinAboNotifBovin")), Date.MinValue)

         ' 2021
         Me._AvecFactBouclesNaisBov = CBool(dRow.Item("AvecFactBouclesNaisBov"))
         Me._AvecFactBouclesR2 = CBool(dRow.Item("AvecFactBouclesR2"))
         Me._AvecFactBouclesN98 = CBool(dRow.Item("AvecFactBouclesN98"))
         ' The SmallInt counts fall back to CShort(0) so both branches share the Short type under
         ' Option Strict.
         Me._NbBouclesN98 = If(Not dRow.IsNull("NbBouclesN98"), CShort(dRow.Item("NbBouclesN98")), CShort(0))
         Me._AvecFactBouclesR2Conv = CBool(dRow.Item("AvecFactBouclesR2Conv"))
         Me._NbBouclesR2Conv = If(Not dRow.IsNull("NbBouclesR2Conv"), CShort(dRow.Item("NbBouclesR2Conv")), CShort(0))
         Me._AvecFactVeauxCpb = CBool(dRow.Item("AvecFactVeauxCPB"))
         Me._NbVeauxCpb = If(Not dRow.IsNull("NbVeauxCPB"), CShort(dRow.Item("NbVeauxCPB")), CShort(0))
         ' 2022
         Me._AvecCieEquarrissage = CBool(dRow.Item("AvecCieEquarrissage"))
         Me._AvecForfaitCie = CBool(dRow.Item("AvecForfaitCie"))
         ' Read with ToString and no null check. A null column gives an empty string, which the
         ' save then sends as a Char(1) parameter.
         Me._EspeceRegroupement = dRow.Item("EspeceRegroupement").ToString

         ' The flags for linked objects are cleared so each one is read again after a load or
         ' reload.
         Me._Loaded_BordereauTransDetteATM = False
         ' Clearing these flags makes the linked slip, transfer fee, poultry lines, tiers, invoice
         ' and amounts be read again. Without this, a Reload, such as the one in ScinderCvo, would
         ' keep stale linked objects.
         Me._Loaded_CotisationTrfATM = False
         Me._Loaded_DetailVolailles = False
         Me._Loaded_Tiers = False
         Me._Loaded_Facture = False
         Me._Loaded_MontantsCvoHT = False
         ' Resetting this flag means the next DependanceUpdateBeforeModifying takes the
         ' RegenererFacture path, not InternalRegenererFacture, unless the flag is set again after
         ' loading.
         Me._ModeSpecial = False
         ' Called last, once every field has been filled from the row.
         Me.MajArticleFromCotisation()
      End Sub

      ''' <summary>Sauvegarder en base cette entité métier</summary>
      Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
         ' On insert the key goes in as DBNull and the procedure fills it. For any other mode it
         ' carries the current IdComplementCotisation, so the procedure can locate the row.
         Dim pIdComplCotisation As New Microsoft.Data.SqlClient.SqlParameter("@IdComplCotisation", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdComplementCotisation))}
         ' Each field goes in as a parameter, and the save mirrors the fill: CdAnnee uses
         ' Notation2Chiffres, and a missing census year or empty holder number goes as DBNull. The
         ' decimal sizes bound the values, for example precision 6 and scale 2 hold at most
         ' 9999.99, and precision 3 and scale 0 hold at most 999.
         Dim qr As GallaTor.Data.QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_COMPL_COTISATION",
            New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
            pIdComplCotisation,
            New Microsoft.Data.SqlClient.SqlParameter("@TypeTiers", SqlDbType.Int) With {.Value = FillParameter(CInt(Me._NumeroTiers.TypeTiers))},
            New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", SqlDbType.Char, 2) With {.Value = FillParameter(Me._Annee.Notation2Chiffres)},
            New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodeOrganisme)},
            New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", SqlDbType.Int) With {.Value = FillParameter(Me._CdTypeCotisation)},
            New Microsoft.Data.SqlClient.SqlParameter("@TypeFacture", SqlDbType.Char, 1) With {.Value = FillParameter(Me._TypeFacture)},
            New Microsoft.Data.SqlClient.SqlParameter("@Commentaire", SqlDbType.VarChar, 255) With {.Value = FillParameter(Me._Commentaire)},
            New Microsoft.Data.SqlClient.SqlParameter("@Categorie", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._Categorie)},
            New Microsoft.Data.SqlClient.SqlParameter("@AdhNotifElectronique", SqlDbType.Bit) With {.Value = FillParameter(Me._AdhNotifElectronique)},
            New Microsoft.Data.SqlClient.SqlParameter("@SectCL", SqlDbType.VarChar, 3) With {.Value = FillParameter(Me._SecteurCL)},
            New Microsoft.Data.SqlClient.SqlParameter("@DtEditLivreBovin", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtEditLivreBovin)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbBovins", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(Me._NbBovins)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbPagesLivreBovin", SqlDbType.TinyInt) With {.Value = FillParameter(Me._NbPagesLivreBovin)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbMvtPapier", SqlDbType.Int) With {.Value = FillParameter(Me._NbMvtPapier)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbMvtElectronique", SqlDbType.Int) With {.Value = FillParameter(Me._NbMvtElectronique)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbMvtIgnore", SqlDbType.Int) With {.Value = FillParameter(Me._NbMvtIgnore)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecRemise", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecRemise)},
            New Microsoft.Data.SqlClient.SqlParameter("@QuantiteRemise", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Me._QuantiteRemise)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecRemiseNotifElectronique", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecRemiseNotifElectronique)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartASDA", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartASDA)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartGDS", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartGDS)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartFDSEA", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartFDSEA)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartEDE", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartEDE)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartCaisseSolidarite", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartCaisseSolidarite)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecRemboursementN98", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecRemboursementN98)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbTotalN98", SqlDbType.Decimal) With {.Precision = 3, .Scale = 0, .Value = FillParameter(Me._NbTotalN98)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbRemboursementN98", SqlDbType.Decimal) With {.Precision = 3, .Scale = 0, .Value = FillParameter(Me._NbRemboursementN98)},
            New Microsoft.Data.SqlClient.SqlParameter("@UbeVache", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(Me._UbeVache)},
            New Microsoft.Data.SqlClient.SqlParameter("@UbeAutreBovins", SqlDbType.Decimal) With {.Precision = 6, .Scale = 2, .Value = FillParameter(Me._UbeAutreBovins)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecForfaitBovins", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitBovins)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecNbBovins", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecNbBovins)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecForfaitOC", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitOC)},
            New Microsoft.Data.SqlClient.SqlParameter("@AnneeRecensementOC", SqlDbType.VarChar, 4) With {.Value = If(Me._AnneeRecensementOC Is Nothing, DBNull.Value, CObj(Me._AnneeRecensementOC.Notation4Chiffres))},
            New Microsoft.Data.SqlClient.SqlParameter("@OvinsLaitReproducteurs", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._OvinsLaitReproducteurs)},
            New Microsoft.Data.SqlClient.SqlParameter("@OvinsViandeReproducteurs", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._OvinsViandeReproducteurs)},
            New Microsoft.Data.SqlClient.SqlParameter("@CaprinsLaitReproducteurs", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._CaprinsLaitReproducteurs)},
            New Microsoft.Data.SqlClient.SqlParameter("@CaprinsViandeReproducteurs", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._CaprinsViandeReproducteurs)},
            New Microsoft.Data.SqlClient.SqlParameter("@OvinsEngraissesAnneePassee", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._OvinsEngraissesAnneePassee)},
            New Microsoft.Data.SqlClient.SqlParameter("@CaprinsEngraissesAnneePassee", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._CaprinsEngraissesAnneePassee)},
            New Microsoft.Data.SqlClient.SqlParameter("@DtValeur", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtValeur)},
            New Microsoft.Data.SqlClient.SqlParameter("@NumDetenteur", SqlDbType.VarChar, 12) With {.Value = If(String.IsNullOrEmpty(Me._NumeroTiers.NumeroDetenteur), DBNull.Value, CObj(Me._NumeroTiers.NumeroDetenteur))},
            New Microsoft.Data.SqlClient.SqlParameter("@ModeNbBovins", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._ModeNbBovins)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecAboNotifElec", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecAboNotifElec)},
            New Microsoft.Data.SqlClient.SqlParameter("@EstAboEstElevageBovin", SqlDbType.Bit) With {.Value = FillParameter(Me._EstAboEstElevageBovin)},
            New Microsoft.Data.SqlClient.SqlParameter("@EstAboEstElevageOvin", SqlDbType.Bit) With {.Value = FillParameter(Me._EstAboEstElevageOvin)},
            New Microsoft.Data.SqlClient.SqlParameter("@EstAboSiteNeutreBovin", SqlDbType.Bit) With {.Value = FillParameter(Me._EstAboSiteNeutreBovin)},
            New Microsoft.Data.SqlClient.SqlParameter("@EstAboSiteNeutreOvin", SqlDbType.Bit) With {.Value = FillParameter(Me._EstAboSiteNeutreOvin)},
            New Microsoft.Data.SqlClient.SqlParameter("@EstAboFTP", SqlDbType.Bit) With {.Value = FillParameter(Me._EstAboFTP)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecAboCPB", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecAboCPB)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecDocCircOC", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecDocCircOC)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbDocCircOC", SqlDbType.Int) With {.Value = FillParameter(Me._NbDocCircOC)},
            New Microsoft.Data.SqlClient.SqlParameter("@CdTransfertDetteAtm", SqlDbType.Int) With {.Value = If(Me._CdTransfertDetteAtm = 0, DBNull.Value, CObj(Me._CdTransfertDetteAtm))},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecForfaitElevageBovin", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitElevageBovin)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecForfaitElevageBovinGDS", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitElevageBovinGDS)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecForfaitElevageVolaille", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitElevageVolaille)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecCvoVolaille", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecCvoVolaille)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartCaisseSolidarite2", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartCaisseSolidarite2)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactBouclesN10", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesN10)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbBouclesN10HDX", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NbBouclesN10HDX)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbBouclesN10FDX", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NbBouclesN10FDX)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactBouclesR2Elec", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesR2Elec)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbBouclesR2HDX", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NbBouclesR2HDX)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbBouclesR2FDX", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NbBouclesR2FDX)},
            New Microsoft.Data.SqlClient.SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16) With {.Value = FillParameter(Me._NumeroTiers.Numero)},
            New Microsoft.Data.SqlClient.SqlParameter("@CdComplCotisTrfAtm", SqlDbType.Int) With {.Value = If(Me._CdComplCotisTrfAtm = 0, DBNull.Value, CObj(Me._CdComplCotisTrfAtm))},
            New Microsoft.Data.SqlClient.SqlParameter("@CdOrganismePrest", SqlDbType.Char, 5) With {.Value = FillParameter(Me._CdOrganismePrest)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartGdsAsdaRech", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartGdsAsdaRech)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartFMSE", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartFMSE)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartCaisseCoupDur", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartCaisseCoupDur)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecForfaitElevageOcGds", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitElevageOcGds)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartGdsOC", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartGdsOC)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartFmseOC", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartFmseOC)},
            New Microsoft.Data.SqlClient.SqlParameter("@OvinsLaitNesAnneePassee", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._OvinsLaitNesAnneePassee)},
            New Microsoft.Data.SqlClient.SqlParameter("@OvinsViandeNesAnneePassee", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._OvinsViandeNesAnneePassee)},
            New Microsoft.Data.SqlClient.SqlParameter("@CaprinsLaitNesAnneePassee", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._CaprinsLaitNesAnneePassee)},
            New Microsoft.Data.SqlClient.SqlParameter("@CaprinsViandeNesAnneePassee", SqlDbType.Decimal) With {.Precision = 5, .Scale = 0, .Value = FillParameter(Me._CaprinsViandeNesAnneePassee)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartAsdaVerte", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartAsdaVerte)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartAsdaJaune", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartAsdaJaune)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecPartAsdaVerteJaune", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecPartAsdaVerteJaune)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecCaisseCoupDurVolaille", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecCaisseCoupDurVolaille)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbCaisseCoupDurVolaille", SqlDbType.Decimal) With {.Precision = 9, .Scale = 3, .Value = FillParameter(Me._NbCaisseCoupDurVolaille)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactMouvements", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactMouvements)},
            New Microsoft.Data.SqlClient.SqlParameter("@DtMinAboNotifBovin", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtMinAboNotifBovin)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactBouclesNaisBov", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesNaisBov)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactBouclesR2", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesR2)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactBouclesN98", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesN98)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbBouclesN98", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NbBouclesN98)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactBouclesR2Conv", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactBouclesR2Conv)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbBouclesR2Conv", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NbBouclesR2Conv)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecFactVeauxCPB", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecFactVeauxCpb)},
            New Microsoft.Data.SqlClient.SqlParameter("@NbVeauxCPB", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NbVeauxCpb)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecCieEquarrissage", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecCieEquarrissage)},
            New Microsoft.Data.SqlClient.SqlParameter("@AvecForfaitCie", SqlDbType.Bit) With {.Value = FillParameter(Me._AvecForfaitCie)},
            New Microsoft.Data.SqlClient.SqlParameter("@EspeceRegroupement", SqlDbType.Char, 1) With {.Value = FillParameter(Me._EspeceRegroupement)})
         ' The key is copied back only when the procedure reports success. A failed insert
         ' therefore leaves the entity without a key.
         Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
         ' Sur une insertion, la procédure rend la clé créée.
         If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdComplCotisation.Value))
         ' Only this row's outcome is returned. The invoice, summary and poultry lines are handled
         ' in the DependanceUpdate methods.
         Return success
      End Function

      ''' <summary>
      ''' Order after an insert: regenerate and save the invoice, build the levy summary from this
      ''' fee, then save the poultry lines. The summary is saved only when there is a levy.
      ''' </summary>
      Protected Overrides Function DependanceUpdateAfterAdding() As Boolean

         ' Any failure below returns False before MyBase.DependanceUpdateAfterAdding runs, so the
         ' base step is reached only when every step here succeeded.
         If Not RegenererFacture() Then
            Return False
         End If

         ' Mise à jour du bilan C.V.O.
         If Me.Facture Is Nothing Then
            ' A Nothing invoice counts as a failure here, whereas the modify and delete paths
            ' simply skip a missing invoice.
            Return False
         End If

         If Not Me.Facture.SaveToDatabase() Then
            Return False
         End If

         ' A new summary is built from this fee after the invoice is saved, replacing whatever
         ' _BilanCvo held before. It is not saved when it has no levy.
         Me._BilanCvo = New BilanCvoCotisation(Me)
         If Me._BilanCvo.HasCvo Then
            If Not Me._BilanCvo.SaveToDatabase Then
               Return False
            End If
         End If

         ' Mise à jour du détail des volailles.
         Dim detVol As DetailCotisationVolaille
         ' Each line is saved on its own. The modify path instead saves the whole DetailVolailles
         ' collection in one call.
         For Each detVol In Me.DetailVolailles
            ' Lines marked as deleted are skipped.
            If detVol.DataState <> DataState.Deleted Then
               ' The fee's key exists only after the insert, so each line is linked to it here
               ' before being saved.
               detVol.CodeCotisation = Me.IdComplementCotisation
               ' The first line that fails to save stops the loop. Lines saved before it are not
               ' undone here.
               If Not detVol.SaveToDatabase Then
                  Return False
               End If
            End If
         Next

         ' The base step runs only after the invoice, the summary and every remaining line have
         ' been saved.
         Return MyBase.DependanceUpdateAfterAdding()
      End Function

      Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
         ' Same regeneration and same lock exception as in OnValidating.
         If Not If(_ModeSpecial, Me.InternalRegenererFacture(False, True), Me.RegenererFacture) And Not _LockRegenererFacture Then
            Return False
         End If

         ' A missing invoice is skipped rather than treated as an error, unlike in
         ' DependanceUpdateAfterAdding.
         If Me.Facture IsNot Nothing Then
            If Not Me.Facture.SaveToDatabase Then
               Return False
            End If
         End If

         ' A summary that still has a levy goes straight to SaveToDatabase. A summary with none is
         ' first marked by Delete, so that the same save call removes it.
         If BilanCvo IsNot Nothing Then
            ' A summary left with no levy is deleted before the save call.
            If Not Me.BilanCvo.HasCvo Then
               If Not Me.BilanCvo.Delete Then
                  Return False
               End If
            End If
            If Not Me.BilanCvo.SaveToDatabase Then
               Return False
            End If
         End If

         ' Mise à jour du détail des volailles.
         If _Loaded_DetailVolailles AndAlso (DetailVolailles IsNot Nothing) AndAlso DetailVolailles.IsDirty AndAlso Not DetailVolailles.SaveToDatabase() Then
            ' AndAlso keeps the poultry lines untouched unless they were loaded, exist and are
            ' dirty. This branch is reached only when their save then fails.
            Return False
         Else
            ' Reached when the poultry lines needed no save or were saved successfully.
            Return MyBase.DependanceUpdateBeforeModifying()
         End If

      End Function

      ''' <summary>
      ''' Before a delete, the invoice is saved first. The summary is saved only when it is both
      ''' marked as deleted and dirty, and the poultry lines only when they are dirty.
      ''' </summary>
      Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
         ' The invoice is saved first, before the summary or the poultry lines are looked at.
         If Me.Facture IsNot Nothing Then
            If Not Me.Facture.SaveToDatabase Then
               Return False
            End If
         End If

         ' suppression du bilan C.V.O.
         If (BilanCvo IsNot Nothing AndAlso BilanCvo.IsDirty) AndAlso (BilanCvo.DataState = DataState.Deleted AndAlso Not BilanCvo.SaveToDatabase) Then
            ' AndAlso means the summary's save is attempted only when it exists, is dirty and is
            ' marked as deleted. False is returned only when that save fails.
            Return False
         End If

         ' Maj des volailles.
         If ((DetailVolailles IsNot Nothing) AndAlso DetailVolailles.IsDirty) AndAlso (Not DetailVolailles.SaveToDatabase) Then
            ' Unlike the modify path, this does not check _Loaded_DetailVolailles. Reading
            ' DetailVolailles here may load the lines before IsDirty is tested.
            Return False
         End If

         ' The base delete step runs only after the invoice, summary and poultry line steps have
         ' all succeeded or been skipped.
         Return MyBase.DependanceUpdateBeforeDeleting
      End Function

#End Region

   End Class 'Cotisation

End Namespace
