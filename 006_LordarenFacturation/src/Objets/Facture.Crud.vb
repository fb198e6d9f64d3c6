' Defines how an invoice (Facture) shows its address, reports its CVO totals and ATM reversal, and
' is read from and written to the database through the dbo.Action_FAC_FACTURE stored procedures.
' Address members forward to the private _MyAdresse object, and CVO totals forward to BilanCvo.
' FillEntityFromDataRow loads a row into the fields. InternalSaveEntityToDatabase writes them
' back, and the DependanceUpdate hooks save the articles, diminutions, paiements and CVO bilan
' around the main row write. OnValidating and Delete apply the business rules that can refuse a
' save or a deletion. Link codes are stored as 0 in memory when there is no link and as NULL in
' the database.
Option Strict On
Option Explicit On

Imports GallaTor.Objets.Core
Imports System.Xml.Serialization
Imports Lordaren.Core.Exceptions
Imports Microsoft.Data.SqlClient
Imports GallaTor.Extensions
Imports GallaTor.IO
Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Enums
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports System.Diagnostics.CodeAnalysis
Imports Lordaren.Facturation.Editions.Pdf
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Dictionaries
Imports GallaTor.Data
Imports GallaTor.Objets.Collections
Imports Lordaren.Facturation.Collections
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Data
Imports GallaTor.Objets
Imports GallaTor.Objets.Core.Serialization
Imports GallaTor.SqlServer.EnumsTypeColonne
Imports System.ComponentModel
Imports GallaTor.Objets.Core.Collections
Imports Lordaren.InterServices
Imports Lordaren.Facturation.Enums.Facture
Imports Facture = Lordaren.Facturation.Objets.Facture

Namespace Objets

#Region "Partie Pringles"
#Region "Implémentation de ITiersInformation"
Partial Public Class Facture
    Inherits BaseLordarenUpdatableDataEntity
    Implements ITiersInformation

    ''' <summary>
    ''' Only this address member can be written here. Notifications fire only when the value really
    ''' differs, so setting the same name twice raises no extra change events.
    ''' </summary>
    <Browsable(False), DisplayName("Nom du contact de facturation")>
    Public Property NomContact As String
        Get
            Return _MyAdresse.NomContact
        End Get
        Set(value As String)
            ' The shared Object.Equals accepts Nothing on either side, so a change from Nothing to
            ' an empty string counts as a change and raises both events.
            If Not Equals(_MyAdresse.NomContact, value) Then
                OnPropertyChanging(NameOf(NomContact))
                _MyAdresse.SetNomContact(value)
                OnPropertyChanged(NameOf(NomContact))
            End If
        End Set
    End Property

    ''' <summary>
    ''' This and the fax variant pass through the formatting already done by _MyAdresse, so the
    ''' invoice never formats phone numbers itself.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property TelephonesFormatted As String Implements IAdresse.TelephonesFormatted
        Get
            Return _MyAdresse.TelephonesFormatted
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property TelephonesFaxFormatted As String Implements IAdresse.TelephonesFaxFormatted
        Get
            Return _MyAdresse.TelephonesFaxFormatted
        End Get
    End Property

    ''' <summary>
    ''' The comparison is delegated entirely, so two invoices compare exactly as their held address
    ''' objects would.
    ''' </summary>
    Public Function CompareAdresse(otherAdresse As IAdresse) As Boolean Implements IAdresse.CompareAdresse
        Return _MyAdresse.CompareAdresse(otherAdresse)
    End Function

    ''' <summary>
    ''' The IAdresse members below are private explicit implementations, reachable only through the
    ''' interface. Each reads _MyAdresse directly, so the interface view always matches the data
    ''' that InternalSaveEntityToDatabase writes.
    ''' </summary>
    Private ReadOnly Property IAdresse_Destinataire1 As String Implements IAdresse.Destinataire1
        Get
            Return _MyAdresse.Destinataire1
        End Get
    End Property

    Private ReadOnly Property IAdresse_Destinataire2 As String Implements IAdresse.Destinataire2
        Get
            Return _MyAdresse.Destinataire2
        End Get
    End Property

    Private ReadOnly Property IAdresse_ComplementAdresse As String Implements IAdresse.ComplementAdresse
        Get
            Return _MyAdresse.ComplementAdresse
        End Get
    End Property

    Private ReadOnly Property IAdresse_AdresseVoie As String Implements IAdresse.AdresseVoie
        Get
            Return _MyAdresse.AdresseVoie
        End Get
    End Property

    Private ReadOnly Property IAdresse_DistributionSpeciale As String Implements IAdresse.DistributionSpeciale
        Get
            Return _MyAdresse.DistributionSpeciale
        End Get
    End Property

    Private ReadOnly Property IAdresse_CodePostal As String Implements IAdresse.CodePostal
        Get
            Return _MyAdresse.CodePostal
        End Get
    End Property

    Private ReadOnly Property IAdresse_Commune As String Implements IAdresse.Commune
        Get
            Return _MyAdresse.Commune
        End Get
    End Property

    Private ReadOnly Property IAdresse_Pays As String Implements IAdresse.Pays
        Get
            Return _MyAdresse.Pays
        End Get
    End Property

    Private ReadOnly Property IAdresse_Telephone1 As String Implements IAdresse.Telephone1
        Get
            Return _MyAdresse.Telephone1
        End Get
    End Property

    Private ReadOnly Property IAdresse_Telephone2 As String Implements IAdresse.Telephone2
        Get
            Return _MyAdresse.Telephone2
        End Get
    End Property

    Private ReadOnly Property IAdresse_Fax As String Implements IAdresse.Fax
        Get
            Return _MyAdresse.Fax
        End Get
    End Property

    Private ReadOnly Property IAdresse_Mail As String Implements IAdresse.Mail
        Get
            Return _MyAdresse.Mail
        End Get
    End Property

    Private ReadOnly Property IAdresse_NomContact As String Implements IAdresse.NomContact
        Get
            Return _MyAdresse.NomContact
        End Get
    End Property
End Class
#End Region

#Region " Implémentation de IElementBordereauATM"


Partial Public Class Facture
    Implements IElementBordereauAtm


#Region "Implémentation de l'interface Implements IElementBordereauAtm"
    ''' <summary>
    ''' A constant: every invoice is reported under the Facture kind in CVO listings, whatever its
    ''' content.
    ''' </summary>
    Public ReadOnly Property TypePiece As TypeBilanCvo Implements IEntityCvo.TypePiece
        Get
            Return TypeBilanCvo.Facture
        End Get
    End Property

    ''' <summary>
    ''' This fixed label goes with the constant TypePiece above and does not depend on the invoice's
    ''' state.
    ''' </summary>
    Public ReadOnly Property LibelleTypePiece As String Implements IEntityCvo.LibelleTypePiece
        Get
            Return "Facture"
        End Get
    End Property

    ''' <summary>
    ''' The titre date takes over from the creation date once a titre exists. For example, an
    ''' invoice created on one day whose titre is recorded later reports the titre's date.
    ''' </summary>
    Public ReadOnly Property DatePiece As Date Implements IEntityCvo.DatePiece
        Get
            Return If(HasTitre, DateTitre, DateCreation)
        End Get
    End Property

    ''' <summary>
    ''' The same switch as DatePiece: the titre number label when HasTitre is true, otherwise the
    ''' order-number label.
    ''' </summary>
    Public ReadOnly Property LibellePiece As String Implements IEntityCvo.LibellePiece
        Get
            Return If(HasTitre, LibelleNumeroTitreComplet, LibelleNumeroOrdreComplet)
        End Get
    End Property

    ''' <summary>
    ''' Each CVO getter reads BilanCvo at call time. After DependanceUpdateAfterAdding builds a new
    ''' BilanCvoFacture, these values come from that new object straight away.
    ''' </summary>
    Public ReadOnly Property HasCvo As Boolean Implements ITotauxCvo.HasCvo
        Get
            Return BilanCvo.HasCvo
        End Get
    End Property

    Public ReadOnly Property CvoBovin As MontantCvo Implements ITotauxCvo.CvoBovin
        Get
            Return BilanCvo.CvoBovin
        End Get
    End Property

    Public ReadOnly Property CvoForfaitBovin As MontantCvo Implements ITotauxCvo.CvoForfaitBovin
        Get
            Return BilanCvo.CvoForfaitBovin
        End Get
    End Property

    Public ReadOnly Property CvoOvin As MontantCvo Implements ITotauxCvo.CvoOvin
        Get
            Return BilanCvo.CvoOvin
        End Get
    End Property

    Public ReadOnly Property CvoCaprin As MontantCvo Implements ITotauxCvo.CvoCaprin
        Get
            Return BilanCvo.CvoCaprin
        End Get
    End Property

    Public ReadOnly Property CvoOvinCaprin As MontantCvo Implements ITotauxCvo.CvoOvinCaprin
        Get
            Return BilanCvo.CvoOvinCaprin
        End Get
    End Property

    Public ReadOnly Property CvoForfaitOC As MontantCvo Implements ITotauxCvo.CvoForfaitOC
        Get
            Return BilanCvo.CvoForfaitOC
        End Get
    End Property

    Public ReadOnly Property CvoEquin As MontantCvo Implements ITotauxCvo.CvoEquin
        Get
            Return BilanCvo.CvoEquin
        End Get
    End Property

    Public ReadOnly Property CvoVolaille As MontantCvo Implements ITotauxCvo.CvoVolaille
        Get
            Return BilanCvo.CvoVolaille
        End Get
    End Property

    Public ReadOnly Property CvoTotal As MontantCvo Implements ITotauxCvo.CvoTotal
        Get
            Return BilanCvo.CvoTotal
        End Get
    End Property

    ''' <summary>
    ''' The species count comes straight from the bilan. No count is kept on the invoice itself.
    ''' </summary>
    Public ReadOnly Property CvoNombreEspeces As Integer Implements ITotauxCvo.CvoNombreEspeces
        Get
            Return BilanCvo.CvoNombreEspeces
        End Get
    End Property

    Public ReadOnly Property EspeceDictionary As EspeceCvoDictionary Implements ITotauxCvo.EspeceDictionary
        Get
            Return BilanCvo.EspeceDictionary
        End Get
    End Property

#End Region


#Region "Reversement atm"

    ''' <summary>
    ''' Reversal is derived only from the bordereau code. A NULL column loads as 0, which means not
    ''' reversed, and any positive code means reversed. OnValidating uses this to forbid an unpaid
    ''' balance.
    ''' </summary>
    Public ReadOnly Property EstReverseAtm As Boolean Implements IReversementCvo.EstReverseAtm
        Get
            Return (_CdBordereauATM > 0)
        End Get
    End Property
#End Region

End Class
#End Region
#End Region

Partial Public Class Facture
    Implements ICopyable(Of Facture), IFactureEntity, IUpdatableAdresse

    ''' <summary>
    ''' Nothing is refused here so that clearing the reversal can only happen through
    ''' OterReversementAtm. Both paths end in MajReversementATM, where Nothing means removal.
    ''' </summary>
    Public Function ReverserAtm(bord As BordereauAtm) As Boolean Implements IReversementCvo.ReverserAtm

        If bord Is Nothing Then
            Throw New ArgumentNullException(NameOf(bord))
        End If

        Return MajReversementATM(bord)
    End Function

    Public Function OterReversementAtm() As Boolean Implements IReversementCvo.OterReversementAtm
        ' Passing Nothing to the shared update routine is what removes the link to the bordereau.
        Return MajReversementATM(Nothing)
    End Function

    ''' <inheritdoc/>
    Public ReadOnly Property Campagne As Annee Implements IReversementCvo.Campagne
        Get
            ' The campaign is simply the invoice's year.
            Return Annee
        End Get
    End Property

#Region "IUpdatableAdresse"

    ''' <summary>
    ''' Changing notifications go out for every address-derived property, the whole address is then
    ''' replaced in one call, and Changed notifications follow for the same names. Bound views
    ''' therefore refresh the composite and formatted values as well. If you add a property derived
    ''' from the address, add it to both lists.
    ''' </summary>
    Public Sub SetCompleteAdresse(adr As IAdresse) Implements IUpdatableAdresse.SetCompleteAdresse
        OnPropertyChanging(NameOf(IAdresse.Destinataire1),
                           NameOf(IAdresse.Destinataire2),
                           NameOf(ComplementAdresse),
                           NameOf(AdresseVoie),
                           NameOf(IAdresse.DistributionSpeciale),
                           NameOf(CodePostal),
                           NameOf(Commune),
                           NameOf(CodePostalCommune),
                           NameOf(IAdresse.Pays),
                           NameOf(AdresseCompleteFormatted),
                           NameOf(AdresseCompleteAvecPaysFormatted),
                           NameOf(AdresseCompleteTelFaxFormatted),
                           NameOf(AdresseCompleteAvecPaysTelFaxFormatted),
                           NameOf(Telephone1),
                           NameOf(Telephone1Formatted),
                           NameOf(Telephone2),
                           NameOf(Telephone2Formatted),
                           NameOf(Fax),
                           NameOf(FaxFormatted),
                           NameOf(Mail),
                           NameOf(NomContact))

        ' The copy itself is delegated to the held address object, so the invoice has no per-field
        ' logic here.
        _MyAdresse.SetCompleteAdresse(adr)

        OnPropertyChanged(NameOf(IAdresse.Destinataire1),
                           NameOf(IAdresse.Destinataire2),
                           NameOf(ComplementAdresse),
                           NameOf(AdresseVoie),
                           NameOf(IAdresse.DistributionSpeciale),
                           NameOf(CodePostal),
                           NameOf(Commune),
                           NameOf(CodePostalCommune),
                           NameOf(IAdresse.Pays),
                           NameOf(AdresseCompleteFormatted),
                           NameOf(AdresseCompleteAvecPaysFormatted),
                           NameOf(AdresseCompleteTelFaxFormatted),
                           NameOf(AdresseCompleteAvecPaysTelFaxFormatted),
                           NameOf(Telephone1),
                           NameOf(Telephone1Formatted),
                           NameOf(Telephone2),
                           NameOf(Telephone2Formatted),
                           NameOf(Fax),
                           NameOf(FaxFormatted),
                           NameOf(Mail),
                           NameOf(NomContact))

    End Sub
#End Region

    ''' <summary>
    ''' The base class reloads by reading the row again for the current IdFacture. Reload in
    ''' OnValidating relies on this to restore the stored values.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow As DataRow
        Get
            Return ReadData(IdFacture)
        End Get
    End Property

#Region "Gestion du CRUD"

    ''' <summary>
    ''' A new worker instance is returned on each access rather than a shared one.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
        Get
            Return InterServicesDataWorker.NewInstance()
        End Get
    End Property

    ''' <summary>
    ''' Mise à jour de la base de données uniquement sur les informations statistiques.
    ''' </summary>
    Private Function SaveOnlyStatistiqueToDatabase() As Boolean

        ' Création des paramètres spécifiques à cet update
        Dim prmIdFacture As New SqlParameter("@IdFacture", SqlDbType.Int)
        ' The statistics-only update sends just the computed totals and counts, plus Statut, to
        ' dbo.Action_FAC_FACTURE_MajStatistiques. It leaves the identifying and address columns
        ' alone.
        Dim prmStatut As New SqlParameter("@Statut", SqlDbType.VarChar, 2)
        ' Unlike the full save, these decimal parameters carry no explicit precision or scale, so
        ' SqlClient infers them from each assigned value.
        Dim prmBrutHT As New SqlParameter("@BrutHT", SqlDbType.Decimal)
        Dim prmBrutTVA As New SqlParameter("@BrutTVA", SqlDbType.Decimal)
        Dim prmBrutTTC As New SqlParameter("@BrutTTC", SqlDbType.Decimal)
        Dim prmRemiseHT As New SqlParameter("@RemiseHT", SqlDbType.Decimal)
        Dim prmRemiseTVA As New SqlParameter("@RemiseTVA", SqlDbType.Decimal)
        Dim prmRemiseTTC As New SqlParameter("@RemiseTTC", SqlDbType.Decimal)
        Dim prmNetHT As New SqlParameter("@NetHT", SqlDbType.Decimal)
        Dim prmNetTVA As New SqlParameter("@NetTVA", SqlDbType.Decimal)
        Dim prmNetTTC As New SqlParameter("@NetTTC", SqlDbType.Decimal)
        Dim prmTotalPaye As New SqlParameter("@TotalPaye", SqlDbType.Decimal)
        Dim prmResteAPayer As New SqlParameter("@ResteAPayer", SqlDbType.Decimal)
        Dim prmNbArticles As New SqlParameter("@NbArticles", SqlDbType.Int)
        Dim prmNbPaiements As New SqlParameter("@NbPaiements", SqlDbType.Int)
        Dim prmDerniereDatePaiement As New SqlParameter("@DerniereDatePaiement", SqlDbType.DateTime)
        Dim prmDiminHT As New SqlParameter("@DiminutionHT", SqlDbType.Decimal)
        Dim prmDiminTVA As New SqlParameter("@DiminutionTVA", SqlDbType.Decimal)
        Dim prmDiminTTC As New SqlParameter("@DiminutionTTC", SqlDbType.Decimal)
        Dim prmTotalHT As New SqlParameter("@TotalHT", SqlDbType.Decimal)
        Dim prmTotalTVA As New SqlParameter("@TotalTVA", SqlDbType.Decimal)
        Dim prmTotalTTC As New SqlParameter("@TotalTTC", SqlDbType.Decimal)

        ' Affectation des différents paramètres
        prmIdFacture.Value = FillParameter(IdFacture)
        ' In this method only IdFacture, Statut and DerniereDatePaiement go through FillParameter.
        ' The amounts and counts are assigned as they are.
        prmStatut.Value = FillParameter(Statut)
        ' Each amount group (Brut, Remise, Net, Diminution, Total) sends its HT, TVA and TTC parts
        ' as three separate parameters, in the same order as in the full save.
        prmBrutHT.Value = Brut.HT
        prmBrutTVA.Value = Brut.Tva
        prmBrutTTC.Value = Brut.Ttc
        prmRemiseHT.Value = Remise.HT
        prmRemiseTVA.Value = Remise.Tva
        prmRemiseTTC.Value = Remise.Ttc
        prmNetHT.Value = Net.HT
        prmNetTVA.Value = Net.Tva
        prmNetTTC.Value = Net.Ttc
        ' TotalPaye and RestePayer are sent together so that the stored paid and remaining amounts
        ' come from the same in-memory state.
        prmTotalPaye.Value = TotalPaye
        prmResteAPayer.Value = RestePayer
        prmNbArticles.Value = NombreArticles
        prmNbPaiements.Value = NombrePaiements
        ' The last payment date uses the same helper as the full save, so both paths store it the
        ' same way.
        prmDerniereDatePaiement.Value = FillParameter(DerniereDatePaiement)
        prmDiminHT.Value = Diminution.HT
        prmDiminTVA.Value = Diminution.Tva
        prmDiminTTC.Value = Diminution.Ttc
        prmTotalHT.Value = Total.HT
        prmTotalTVA.Value = Total.Tva
        prmTotalTTC.Value = Total.Ttc

        ' Execution de la requete
        Dim afProcResult = ExecuteNonQuery(CommandType.StoredProcedure,
                                           "dbo.Action_FAC_FACTURE_MajStatistiques",
                                           prmIdFacture, prmStatut,
                                           prmBrutHT, prmBrutTVA, prmBrutTTC,
                                           prmRemiseHT, prmRemiseTVA, prmRemiseTTC,
                                           prmNetHT, prmNetTVA, prmNetTTC,
                                           prmTotalPaye, prmResteAPayer,
                                           prmNbArticles, prmNbPaiements, prmDerniereDatePaiement,
                                           prmDiminHT, prmDiminTVA, prmDiminTTC,
                                           prmTotalHT, prmTotalTVA, prmTotalTTC)

        ' Traitement du résultat
        If afProcResult.Success Then
            ' On recharge les données statistiques
            _stats = New StatsFacture(ReadData(Me.IdFacture), EstHorsLimite)
            ' After success, the statistics object is rebuilt from a fresh read of the row, so
            ' in-memory figures show what was actually stored. EstHorsLimite is passed again so
            ' that flag carries over into the new object.
            Return True
        Else
            ' On failure _stats is not replaced and keeps the figures it held before the call.
            Return False
        End If

    End Function

    ''' <summary>
    ''' Mise à jour de la facture (et des classes qui en dérivent) par dbo.Action_FAC_FACTURE. Les codes
    ''' liés à 0 partent à NULL, comme ils sont lus ; les statistiques sont celles de la facture.
    ''' </summary>
    Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean
        ' The key parameter is InputOutput. An insert sends DBNull so the procedure creates the
        ' key and writes it back, while an update sends the current IdFacture. The reference is
        ' kept so the value can be read after the call.
        Dim prmIdFacture As New SqlParameter("@IdFacture", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdFacture))}
        ' Amount parameters are Decimal(8,2), which allows at most 999999.99; a larger total
        ' cannot be stored with this precision. TauxRemise is Decimal(5,3), up to 99.999, and
        ' AjustementSuiteTitre is Decimal(9,3). An empty detenteur number is sent as DBNull,
        ' matching the NULL check used when loading. String sizes, such as 38 for recipient lines
        ' and 10 for the postal code, bound what the columns accept.
        Dim success As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_FACTURE",
            New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
            prmIdFacture,
            New SqlParameter("@TypeTiers", SqlDbType.Int) With {.Value = FillParameter(CInt(_NumeroTiers.TypeTiers))},
            New SqlParameter("@Annee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)},
            New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
            New SqlParameter("@UserCreation", SqlDbType.VarChar, 10) With {.Value = FillParameter(_UserCreation)},
            New SqlParameter("@OrigineCreation", SqlDbType.Char, 1) With {.Value = FillParameter(_OrigineCreation)},
            New SqlParameter("@DtMiseEnFact", SqlDbType.DateTime) With {.Value = FillParameter(_DtMiseEnFact)},
            New SqlParameter("@CdDemandeFact", SqlDbType.Int) With {.Value = If(_CdDemFacturation = 0, DBNull.Value, CObj(_CdDemFacturation))},
            New SqlParameter("@DtLimitePaiement", SqlDbType.DateTime) With {.Value = FillParameter(_DtLimitePaiement)},
            New SqlParameter("@Annule", SqlDbType.Bit) With {.Value = FillParameter(_Annule)},
            New SqlParameter("@DtAnnulation", SqlDbType.DateTime) With {.Value = FillParameter(_DtAnnulation)},
            New SqlParameter("@MotifAnnulation", SqlDbType.VarChar, 50) With {.Value = FillParameter(_MotifAnnulation)},
            New SqlParameter("@UserAnnulation", SqlDbType.VarChar, 10) With {.Value = FillParameter(_UserAnnulation)},
            New SqlParameter("@SectCL", SqlDbType.VarChar, 3) With {.Value = FillParameter(_SectCL)},
            New SqlParameter("@CdComplCotisation", SqlDbType.Int) With {.Value = If(_CdComplementCotisation = 0, DBNull.Value, CObj(_CdComplementCotisation))},
            New SqlParameter("@TypeFacture", SqlDbType.Char, 1) With {.Value = FillParameter(_TypeFacture)},
            New SqlParameter("@CdCommande", SqlDbType.Int) With {.Value = If(_CdCommande = 0, DBNull.Value, CObj(_CdCommande))},
            New SqlParameter("@CdPrestation", SqlDbType.Int) With {.Value = FillParameter(_CdPrestation)},
            New SqlParameter("@CdLotPaiements", SqlDbType.Int) With {.Value = If(_CdLotPaiements = 0, DBNull.Value, CObj(_CdLotPaiements))},
            New SqlParameter("@OrdreLotPaiements", SqlDbType.SmallInt) With {.Value = If(_OrdreLotPaiements = 0, DBNull.Value, CObj(_OrdreLotPaiements))},
            New SqlParameter("@MoisCL", SqlDbType.VarChar, 6) With {.Value = FillParameter(_AnneeMoisCL)},
            New SqlParameter("@Observations", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Observations)},
            New SqlParameter("@DtValeur", SqlDbType.DateTime) With {.Value = FillParameter(_DtValeur)},
            New SqlParameter("@Statut", SqlDbType.VarChar, 2) With {.Value = FillParameter(Statut)},
            New SqlParameter("@BrutHT", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Brut.HT)},
            New SqlParameter("@BrutTVA", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Brut.Tva)},
            New SqlParameter("@BrutTTC", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Brut.Ttc)},
            New SqlParameter("@RemiseHT", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Remise.HT)},
            New SqlParameter("@RemiseTVA", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Remise.Tva)},
            New SqlParameter("@RemiseTTC", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Remise.Ttc)},
            New SqlParameter("@NetHT", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Net.HT)},
            New SqlParameter("@NetTVA", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Net.Tva)},
            New SqlParameter("@NetTTC", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Net.Ttc)},
            New SqlParameter("@TotalPaye", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(TotalPaye)},
            New SqlParameter("@ResteAPayer", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(RestePayer)},
            New SqlParameter("@NbArticles", SqlDbType.Int) With {.Value = FillParameter(NombreArticles)},
            New SqlParameter("@NbPaiements", SqlDbType.Int) With {.Value = FillParameter(NombrePaiements)},
            New SqlParameter("@DerniereDatePaiement", SqlDbType.DateTime) With {.Value = FillParameter(DerniereDatePaiement)},
            New SqlParameter("@DtRealisationPrestation", SqlDbType.DateTime) With {.Value = FillParameter(_DtRealisationPrestation)},
            New SqlParameter("@NumDetenteur", SqlDbType.VarChar, 12) With {.Value = If(String.IsNullOrEmpty(_NumeroTiers.NumeroDetenteur), DBNull.Value, CObj(_NumeroTiers.NumeroDetenteur))},
            New SqlParameter("@CdBordereauATM", SqlDbType.Int) With {.Value = If(_CdBordereauATM = 0, DBNull.Value, CObj(_CdBordereauATM))},
            New SqlParameter("@CdMuseTitre", SqlDbType.Int) With {.Value = If(_CdMuseTitre = 0, DBNull.Value, CObj(_CdMuseTitre))},
            New SqlParameter("@AjustementSuiteTitre", SqlDbType.Decimal) With {.Precision = 9, .Scale = 3, .Value = FillParameter(AjustementSuiteTitre)},
            New SqlParameter("@TauxRemise", SqlDbType.Decimal) With {.Precision = 5, .Scale = 3, .Value = FillParameter(_TauxRemise)},
            New SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16) With {.Value = FillParameter(_NumeroTiers.Numero)},
            New SqlParameter("@Destinataire1", SqlDbType.VarChar, 38) With {.Value = FillParameter(_MyAdresse.Destinataire1)},
            New SqlParameter("@Destinataire2", SqlDbType.VarChar, 38) With {.Value = FillParameter(_MyAdresse.Destinataire2)},
            New SqlParameter("@ComplAdresse", SqlDbType.VarChar, 38) With {.Value = FillParameter(_MyAdresse.ComplementAdresse)},
            New SqlParameter("@AdresseVoie", SqlDbType.VarChar, 100) With {.Value = FillParameter(_MyAdresse.AdresseVoie)},
            New SqlParameter("@DistribSpeciale", SqlDbType.VarChar, 38) With {.Value = FillParameter(_MyAdresse.DistributionSpeciale)},
            New SqlParameter("@CPostal", SqlDbType.VarChar, 10) With {.Value = FillParameter(_MyAdresse.CodePostal)},
            New SqlParameter("@Commune", SqlDbType.VarChar, 100) With {.Value = FillParameter(_MyAdresse.Commune)},
            New SqlParameter("@Pays", SqlDbType.VarChar, 100) With {.Value = FillParameter(_MyAdresse.Pays)},
            New SqlParameter("@DiminutionHT", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Diminution.HT)},
            New SqlParameter("@DiminutionTVA", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Diminution.Tva)},
            New SqlParameter("@DiminutionTTC", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Diminution.Ttc)},
            New SqlParameter("@TotalHT", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Total.HT)},
            New SqlParameter("@TotalTVA", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Total.Tva)},
            New SqlParameter("@TotalTTC", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Total.Ttc)},
            New SqlParameter("@BellemexUserCreation", SqlDbType.VarChar, 20) With {.Value = FillParameter(_BellemexUserCreation)}))
        ' Sur une insertion, la procédure rend la clé créée.
        If success AndAlso mode = ModeInsert AndAlso TypeOf prmIdFacture.Value Is Integer Then SetObjectDatabasePrimaryKeyValue(prmIdFacture.Value)
        ' On an insert whose output key is not an Integer (for example DBNull), success is still
        ' returned but the primary key is left unset.
        Return success
    End Function

    ''' <inheritdoc/>
    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)

        ' Vérification des paramètres
        If dRow Is Nothing Then
            ' A null row is refused before any field is touched, so a failed call leaves the
            ' entity unchanged.
            Throw New ArgumentNullException(NameOf(dRow))
        End If

        ' Mise à jour de la clé primaire
        Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDFacture")))

        ' Créateur de la facture
        Dim type As InterServices.Objets.TypeTiersEnum = CType(CInt(dRow("TypeTiers")), Global.Lordaren.InterServices.Objets.TypeTiersEnum)
        ' Incident : probablement un ancien enregistrement issu d'anciennes versions de Pringles ??
        If type = Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel And Not dRow.IsNull("NumDetenteur") Then
            ' Only a cheptel row with a NumDetenteur value gets the three-part identifier, with
            ' the number trimmed. A cheptel row without one falls to the two-part form and later
            ' fails OnValidating's check that a cheptel needs a detenteur.
            Me._NumeroTiers = New Lordaren.InterServices.Objets.IdentifiantTiers(dRow("NumeroTiers").ToString(), type, dRow("NumDetenteur").ToString.Trim)
        Else
            ' For non-cheptel tiers, any stored detenteur number is ignored.
            Me._NumeroTiers = New IdentifiantTiers(dRow("NumeroTiers").ToString(), type)
        End If

        ' These columns are read without NULL checks. A NULL there would make the conversions
        ' throw, so the table must always fill them.
        Me._TypeFacture = dRow("TypeFacture").ToString()
        Me._CdPrestation = CInt(dRow("CdPrestation"))
        Me._Annee = New Annee(dRow("Annee").ToString())
        Me._NumOrdre = CShort(dRow("NumOrdre"))
        Me.CodeOrganisme = dRow("CdOrganisme").ToString()
        Me._DtCreation = CDate(dRow("DtCreation"))
        Me._UserCreation = dRow("UserCreation").ToString()
        Me._OrigineCreation = dRow("OrigineCreation").ToString()
        ' A NULL date becomes Date.MinValue. OnValidating treats that value as the unset marker,
        ' for example for DtMiseEnFact and DtLimitePaiement.
        Me._DtMiseEnFact = If(dRow.IsNull("DtMiseEnFact"), Date.MinValue, CDate(dRow("DtMiseEnFact")))
        ' A NULL link code becomes 0, which the save turns back into NULL. For example, a NULL
        ' CdDemandeFact loads as 0, passes OnValidating's demand checks, and is saved as NULL
        ' again.
        Me._CdDemFacturation = If(dRow.IsNull("CdDemandeFact"), 0, CInt(dRow("CdDemandeFact")))
        Me._DtLimitePaiement = If(dRow.IsNull("DtLimitePaiement"), Date.MinValue, CDate(dRow("DtLimitePaiement")))
        Me._Annule = CBool(dRow("Annule"))
        Me._DtAnnulation = If(dRow.IsNull("DtAnnulation"), Date.MinValue, CDate(dRow("DtAnnulation")))
        Me._MotifAnnulation = If(dRow.IsNull("MotifAnnulation"), String.Empty, dRow("MotifAnnulation").ToString())
        Me._UserAnnulation = If(dRow.IsNull("UserAnnulation"), String.Empty, dRow("UserAnnulation").ToString())
        Me._SectCL = If(dRow.IsNull("SectCL"), String.Empty, dRow("SectCL").ToString())
        Me._CdCommande = If(dRow.IsNull("CdCommande"), 0, CInt(dRow("CdCommande")))
        Me._CdLotPaiements = If(dRow.IsNull("CdLotPaiements"), 0, CInt(dRow("CdLotPaiements")))
        ' The lot order is a Short with 0 meaning absent. OnValidating requires it to be non-zero
        ' exactly when CdLotPaiements is non-zero.
        Me._OrdreLotPaiements = If(dRow.IsNull("OrdreLotPaiements"), CType(0, Short), CType(dRow("OrdreLotPaiements"), Short))
        ' Only MoisCL and Observations are trimmed. The other text columns are kept exactly as
        ' read.
        Me._AnneeMoisCL = If(dRow.IsNull("MoisCL"), String.Empty, dRow("MoisCL").ToString.Trim)
        Me._Observations = If(dRow.IsNull("Observations"), String.Empty, dRow("Observations").ToString.Trim)
        Me._CdComplementCotisation = If(dRow.IsNull("CdComplCotisation"), 0, CInt(dRow("CdComplCotisation")))
        ' DtValeur and TauxRemise have no NULL fallback, like the identifying columns above.
        Me._DtValeur = CDate(dRow("DtValeur"))
        Me._DtRealisationPrestation = If(dRow.IsNull("DtRealisationPrestation"), Date.MinValue, CDate(dRow("DtRealisationPrestation")))
        Me._CdBordereauATM = If(dRow.IsNull("CdBordereauATM"), 0, CInt(dRow("CdBordereauATM")))
        Me._CdMuseTitre = If(dRow.IsNull("CdMuseTitre"), 0, CInt(dRow("CdMuseTitre")))

        Me._TauxRemise = CDec(dRow("TauxRemise"))
        ' A NULL creation user for this second origin becomes an empty string, which the save
        ' passes back through FillParameter.
        Me._BellemexUserCreation = If(dRow.IsNull("BellemexUserCreation"), String.Empty, dRow("BellemexUserCreation").ToString())

        ' A new Adresse replaces any previous one on each fill. It receives the eight postal
        ' columns that InternalSaveEntityToDatabase writes back.
        Me._MyAdresse = New Adresse
        With Me._MyAdresse
            .SetDestinataire1(dRow("Destinataire1").ToString())
            .SetDestinataire2(dRow("Destinataire2").ToString())
            .SetComplementAdresse(dRow("ComplAdresse").ToString())
            .SetAdresseVoie(dRow("AdresseVoie").ToString())
            .SetDistributionSpeciale(dRow("DistribSpeciale").ToString())
            .SetCodePostal(dRow("CPostal").ToString())
            .SetCommune(dRow("Commune").ToString())
            .SetPays(dRow("Pays").ToString())
        End With
        ' Resetting these flags after a fill means DependanceUpdateBeforeModifying will not save
        ' those related collections until something marks them as loaded again for this row.
        Me._Loaded_Articles = False
        Me._Loaded_Diminutions = False
        Me._Loaded_Paiements = False
        Me._Loaded_Tiers = False
        Me._Loaded_LotPaiements = False
        Me._Loaded_Commande = False
        Me._Loaded_ComplementCotisation = False
        Me._Loaded_DemandeFacturation = False
        Me._Loaded_Editions = False
        Me._Loaded_MuseDiminutionsRecette = False
        Me._Loaded_CommandesBellemex = False

        ' On charge la classe pour gérer les statistiques
        _stats = New StatsFacture(dRow, EstHorsLimite)
        ' On met à jour les libellés divers
        MajLibelleDivers()

    End Sub

    ''' <summary>
    ''' After an insert, IdFacture is known, so each non-deleted child is stamped with it and saved,
    ''' in the order articles, diminutions, paiements. The first failure returns False and the
    ''' remaining children stay unsaved.
    ''' </summary>
    Protected Overrides Function DependanceUpdateAfterAdding() As Boolean


        ' Update des articles
        For Each art In Me.Articles
            If art.DataState <> GallaTor.Objets.Core.DataState.Deleted Then
                art.CodeFacture = Me.IdFacture
                If Not art.SaveToDatabase() Then
                    Return False
                End If
            End If
        Next

        ' Update des diminutions
        For Each dim1 In Me.Diminutions
            If dim1.DataState <> GallaTor.Objets.Core.DataState.Deleted Then
                dim1.CodeFacture = Me.IdFacture
                If Not dim1.SaveToDatabase() Then
                    Return False
                End If
            End If
        Next

        ' Update des paiements
        For Each pai In Me.Paiements
            If pai.DataState <> GallaTor.Objets.Core.DataState.Deleted Then
                pai.CodeFacture = Me.IdFacture
                If Not pai.SaveToDatabase() Then
                    Return False
                End If
            End If
        Next

        ' On initialize l'object du Bilan CVO quelpsoit le contenu de la facture
        Me._BilanCvo = New BilanCvoFacture(Me)

        ' Enregistrement du Bilan CVO
        If Me._BilanCvo.HasCvo AndAlso Not Me._BilanCvo.SaveToDatabase Then
            Return False
        End If

        ' Si tout s'est bien déroulé on retourne true
        Return MyBase.DependanceUpdateAfterAdding
    End Function

    ''' <summary>
    ''' Before the row update, a collection is saved only if it was loaded, is not Nothing and is
    ''' dirty. Collections that were never loaded are left as they are in the database.
    ''' </summary>
    Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
        ' Enregistrement des articles (s'il sont présents en base de données)
        If Me._Loaded_Articles Then
            If (Me.Articles IsNot Nothing) Then
                If Me.Articles.IsDirty Then
                    If Not Me.Articles.SaveToDatabase() Then
                        Return False
                    End If
                End If
            End If
        End If
        ' Enregistrement des diminutions (s'il sont présents en base de données)
        If Me._Loaded_Diminutions Then
            If (Me.Diminutions IsNot Nothing) Then
                If Me.Diminutions.IsDirty Then
                    If Not Me.Diminutions.SaveToDatabase() Then
                        Return False
                    End If
                End If
            End If
        End If
        ' Enregistrement des paiements (s'il sont présents en base de données)
        If Me._Loaded_Paiements Then
            If (Me.Paiements IsNot Nothing) Then
                If Me.Paiements.IsDirty Then
                    If Not Me.Paiements.SaveToDatabase() Then
                        Return False
                    End If
                End If
            End If
        End If

        ' Enregistrement du bilanCVO (s'il est chargé en mémoire et modifié)
        If BilanCvo IsNot Nothing Then
            ' On ne supprime que si le détenteur est passé à "non issu de la création"
            If Not BilanCvo.HasCvo AndAlso Not BilanCvo.Delete Then
                Return False
            End If
            If Not BilanCvo.SaveToDatabase Then
                Return False
            End If
        End If

        ' The base update runs only if every dependent save returned True.
        Return MyBase.DependanceUpdateBeforeModifying
    End Function

    ''' <summary>
    ''' Before deletion, paiements are written first, then articles, then diminutions, whenever they
    ''' are dirty and whatever their loaded flags say. Pending changes such as the DeleteAll calls
    ''' in DeleteWithCommande therefore reach the database before the invoice row is removed.
    ''' </summary>
    Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean

        ' Suppression des paiements (s'ils sont présents en base de données)
        If (Me.Paiements IsNot Nothing) Then
            If Me.Paiements.IsDirty Then
                If Not Me.Paiements.SaveToDatabase() Then
                    Return False
                End If
            End If
        End If

        ' Suppression des articles (s'ils sont présents en base de données)
        If (Me.Articles IsNot Nothing) Then
            If Me.Articles.IsDirty Then
                If Not Me.Articles.SaveToDatabase() Then
                    Return False
                End If
            End If
        End If

        ' Suppression des diminutions (s'ils sont présents en base de données)
        If (Me.Diminutions IsNot Nothing) Then
            If Me.Diminutions.IsDirty Then
                If Not Me.Diminutions.SaveToDatabase() Then
                    Return False
                End If
            End If
        End If

        ' Suppression du bilanCVO
        If BilanCvo IsNot Nothing Then
            ' The bilan is written here only when it is dirty and already in the Deleted state,
            ' which is the state Delete leaves it in after calling BilanCvo.Delete.
            If BilanCvo.IsDirty Then
                If (BilanCvo.DataState = GallaTor.Objets.Core.DataState.Deleted) Then
                    If Not BilanCvo.SaveToDatabase() Then
                        Return False
                    End If
                End If
            End If
        End If

        Return MyBase.DependanceUpdateBeforeDeleting
    End Function

    ''' <summary>
    ''' The base validation runs first. Each check below shows its own warning, sets Validated to
    ''' False and stops, so the user sees only the first problem found.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
        If (e Is Nothing) Then
            Throw New ArgumentNullException(NameOf(e))
        End If

        MyBase.OnValidating(e)

        ' vérif de la présence de l'année (ne peut arriver que dans des cas rarissimes du genre facture à 0 ???)
        If _Annee Is Nothing Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'année de la facture n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        If String.IsNullOrEmpty(_TypeFacture) Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de la facture n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' Prestation, Organisme and Tiers are checked through their properties rather than their
        ' codes, so a code that points to nothing also fails here.
        If Prestation Is Nothing Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de prestation n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        If Me.Organisme Is Nothing Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme émetteur de la facture n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        If Tiers Is Nothing Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le tiers n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' This pairs with the load rule: a cheptel tiers without a detenteur number cannot be
        ' saved.
        If _NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel And String.IsNullOrEmpty(_NumeroTiers.NumeroDetenteur) Then
            UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Un numéro de détenteur doit être associé à un tiers de type cheptel !")
            e.Validated = False
            Exit Sub
        End If

        ' The statistics object does its own checks and messages, so only the flag is set here.
        If Not _stats.Validate(Me) Then
            e.Validated = False
            Exit Sub
        End If

        ' A link to a demand requires both dates. For example, a demand code of 42 with
        ' DtLimitePaiement still at Date.MinValue is refused with the second message.
        If _CdDemFacturation <> 0 Then
            If _DtMiseEnFact = Date.MinValue Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Une date de mise en facturation est obligatoire lorsqu'une facture est rattaché à une demande de facturation !")
                e.Validated = False
                Exit Sub
            End If
            If _DtLimitePaiement = Date.MinValue Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Une date limite de paiement est obligatoire lorsqu'une facture est rattaché à une demande de facturation !")
                e.Validated = False
                Exit Sub
            End If
        End If

        ' The titre link cannot be removed once a copy of the titre has been printed, which is
        ' shown by a DateEditionCopieTitre value other than MinValue.
        If Not Me.HasTitre And DateEditionCopieTitre <> Date.MinValue Then
            UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La référence au titre MUSE ne peut être supprimée car il y a eu une édition de copie de titre suite à l'enregistrement de ce titre MUSE !")
            e.Validated = False
            Exit Sub
        End If

        ' For example, an invoice on bordereau 7 with 12.50 still to pay is refused, and the
        ' amount is shown in currency format. This is the only check here that uses a critical
        ' message.
        If Me.EstReverseAtm And Me.RestePayer > 0 Then
            UserMessage.MessageCritical(WarnTitleSaisieNonValide, "Il n'est pas possible d'avoir une facture avec {0:C2} restant à payer car cette facture est déjà reversée à l'ATM !", RestePayer)
            e.Validated = False
            Exit Sub

        End If

        ' The lot code and the lot order must both be set or both be zero. Code 5 with order 0
        ' gives the second message, and code 0 with order 3 gives the first.
        If _CdLotPaiements <> 0 Or _OrdreLotPaiements <> 0 Then
            If _CdLotPaiements = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'ordre de classement dans un lot de paiements doit être accompagné du code du lot rattaché !")
                e.Validated = False
                Exit Sub
            End If
            If _OrdreLotPaiements = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le rattachement à un lot de paiements doit être accompagnée de son ordre de classement!")
                e.Validated = False
                Exit Sub
            End If
        End If

        ' On relance une lecture en base car certaines propriétés ont pu être modifiées par LOrganismeEstProprietaire
        If Not Me.CheckAutorisationWhileValidation Then
            ' Reload puts back the stored values, undoing in-memory changes, before the validation
            ' is marked as failed.
            Reload()
            e.Validated = False
        End If

    End Sub

    Public Overrides Function Delete() As Boolean

        ' Every refusal message shares this title, built with invariant formatting around the
        ' invoice ID.
        Dim commonTitle As String = "Facture - Suppression non autorisée [ID: {0}]".ToFormatInvariant(IdFacture)

        ' Any remaining link or history blocks deletion. The first match shows its reason and
        ' returns False before anything is changed.
        If CodeCommande <> 0 Then
            UserMessage.MessageWarning(commonTitle, "La suppression de cette facture n'est pas autorisée car elle est rattachée à une commande !")
            Return False
        End If

        If Me.CodeComplementCotisation <> 0 Then
            UserMessage.MessageWarning(commonTitle, "La suppression de cette facture n'est pas autorisée car elle est rattachée à un complément de cotisation !")
            Return False
        End If

        If Paiements.Count > 0 Then
            UserMessage.MessageWarning(commonTitle, "La suppression de cette facture n'est pas autorisée car elle possède des paiements !")
            Return False
        End If

        ' When EditHistos is Nothing, it is treated the same as having no editions.
        If EditHistos IsNot Nothing Then
            If EditHistos.Count > 0 Then
                UserMessage.MessageWarning(commonTitle, "La suppression de cette facture n'est pas autorisée car elle possède des éditions rattachées !")
                Return False
            End If
        End If

        If Me.CodeDemandeFacturation <> 0 Then
            UserMessage.MessageWarning(commonTitle, "La suppression de cette facture n'est pas autorisée car elle a fait l'objet d'une demande de facturation par la comptabilité !")
            Return False
        End If

        If Me.CodeLotPaiements <> 0 Then
            UserMessage.MessageWarning(commonTitle, "La suppression de ce reçu n'est pas autorisée car il fait partie d'un lot de paiement !")
            Return False
        End If

        ' A titre issued by accounting blocks deletion even when every other link is clear.
        If HasTitre Then
            UserMessage.MessageWarning(commonTitle, "La suppression de cette facture n'est pas autorisée car elle est rattachée à un titre émis par le service comptable !")
            Return False
        End If

        ' On vide la collection au cas où il y aurait eu modification par la VueControleReglement
        ' on a du recharger lors de la validation (car CheckAutorisation mirroir)
        Articles.Clear()

        ' Suppression du bilanCVO
        If BilanCvo IsNot Nothing Then
            ' The bilan is deleted only if its state has changed since it was loaded. An unchanged
            ' bilan is left for the base delete to handle.
            If BilanCvo.DataState <> GallaTor.Objets.Core.DataState.Unchanged Then
                If Not BilanCvo.Delete Then
                    Return False
                End If
            End If
        End If

        ' The base deletion runs only after every guard has passed and the bilan step has
        ' succeeded.
        Return MyBase.Delete()
    End Function

    ''' <summary>
    ''' Deletion on behalf of a command: it proceeds only when this invoice is linked to that exact
    ''' command.
    ''' </summary>
    Friend Function DeleteWithCommande(cde As Commande) As Boolean
        ' On ne supprime que si la facture est bien rattachée à la commande
        If cde Is Nothing Then Return False

        ' These early exits return False without touching any state.
        If _CdCommande = 0 Then Return False

        If cde.IdCommande <> _CdCommande Then Return False

        ' On supprime tout ce qui n'a rien à voir avec la commande
        ' ==========================================================

        _CdCommande = 0

        ' Suppression des paiements s'ils sont présents en base de données
        Paiements.DeleteAll()

        ' Suppression des articles s'ils sont présents en base de données
        Articles.DeleteAll()

        ' Suppression des diminutions s'ils sont présents en base de données
        Diminutions.DeleteAll()

        ' Editions are loaded so that Delete's EditHistos check sees them. If loading fails, False
        ' is returned with _CdCommande already zeroed and the children already marked.
        If Not LoadRelatedEditionsForDelete() Then
            Return False
        End If

        ' The normal guarded Delete still applies, so any other link, such as payments or a titre,
        ' can still refuse the deletion.
        Return Delete()

    End Function

#End Region


End Class

End Namespace
