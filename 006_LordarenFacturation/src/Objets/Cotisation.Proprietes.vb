' Stores the editable figures of a Cotisation (notification flags, bovine book data, movement
' counts, discount, share flags, N98 refund counts, UBE and ovine/caprine head counts) and derives
' totals, rates and labels from them. Every setter follows one pattern. It returns early when
' Object.Equals finds the value unchanged; otherwise it raises OnPropertyChanging, writes the
' field, raises OnPropertyChanged, and most then call MajArticleFromCotisation with the article
' codes that figure feeds. Several setters first force their input to zero, False or Nothing,
' depending on _Annee and flags on TypeCotisation. Read-only figures are recomputed from the
' backing fields on every read, while the amount totals read _TotalComplet, which Calculer fills
' on demand.
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports System.ComponentModel
Imports GallaTor.Objets.GestionComptable
Imports GallaTor.UI.Core
Imports GallaTor.Extensions

Namespace Objets
Partial Public Class Cotisation
    Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity
    Implements ITiersInformation
    Implements ICopyable(Of Cotisation)
    Implements IFactureEntity
    Implements IElementTransfertDetteAtm
    Implements IScinderCvo

#Region "Propriétés"

    ''' <summary>
    ''' A plain notified flag: unlike most setters below, it calls no MajArticleFromCotisation, so
    ''' changing it alone refreshes no article.
    ''' </summary>
    Public Property AdherantNotificationElectronique() As Boolean
        Get
            Return _AdhNotifElectronique
        End Get
        Set(ByVal value As Boolean)
            ' Object.Equals boxes both Booleans and compares their values, so reassigning the
            ' current value raises no events and refreshes nothing; every setter in this file uses
            ' the same guard.
            If Not Object.Equals(_AdhNotifElectronique, value) Then
                ' Changing is raised before the field is written and Changed after it, so
                ' listeners see the old value first and the new one second; keep that order when
                ' inserting steps.
                OnPropertyChanging("AdherantNotificationElectronique")
                _AdhNotifElectronique = value
                OnPropertyChanged("AdherantNotificationElectronique")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Object.Equals compares string contents, so an equal string held in a different instance is
    ''' ignored, while Nothing and an empty string count as different values and do raise events.
    ''' </summary>
    Public Property SecteurCL() As String
        Get
            Return _SecteurCL
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_SecteurCL, value) Then
                OnPropertyChanging("SecteurCL")
                _SecteurCL = value
                OnPropertyChanged("SecteurCL")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date d'édition du livre de bovin
    ''' </summary>
    Public Property DateEditionLivreBovin() As DateTime
        Get
            Return _DtEditLivreBovin
        End Get
        Set(ByVal value As DateTime)
            ' DateTime equality compares the full tick value, so a date differing only by its time
            ' part still counts as a change and raises both notifications.
            If Not Object.Equals(_DtEditLivreBovin, value) Then
                OnPropertyChanging("DateEditionLivreBovin")
                _DtEditLivreBovin = value
                OnPropertyChanged("DateEditionLivreBovin")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nombre de bovins
    ''' </summary>
    Public Property NombreBovins() As Decimal
        Get
            Return _NbBovins
        End Get
        Set(ByVal value As Decimal)
            If Not Object.Equals(_NbBovins, value) Then
                OnPropertyChanging("NombreBovins")
                _NbBovins = value
                OnPropertyChanged("NombreBovins")
                ' The article refresh runs after OnPropertyChanged so MajArticleFromCotisation
                ' sees the new _NbBovins. The codes passed are every article this count feeds, and
                ' an article priced on the bovine count must be added to this list or it will not
                ' follow the count.
                MajArticleFromCotisation("LB",
                                         "LBCL",
                                         "LBHC",
                                         "LBRE",
                                         "LBAS",
                                         "LBGD",
                                         "LBFD",
                                         "LBCS",
                                         "LBC2",
                                         "SQ",
                                         "SQRE",
                                         "SQAS",
                                         "SQGD",
                                         "SQFD",
                                         "SQCS",
                                         "SQC2",
                                         "SQGA",
                                         "SQFM",
                                         "SQCD")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nombre de pages du livre de bovin
    ''' </summary>
    Public Property NombrePagesLivreBovins() As Byte
        Get
            Return _NbPagesLivreBovin
        End Get
        Set(ByVal value As Byte)
            ' The Byte type limits the page count to 0–255; a larger value fails in the conversion
            ' to Byte before this setter body is reached.
            If Not Object.Equals(_NbPagesLivreBovin, value) Then
                OnPropertyChanging("NombrePagesLivreBovins")
                _NbPagesLivreBovin = value
                OnPropertyChanged("NombrePagesLivreBovins")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nombre de mouvements papier
    ''' </summary>
    Public Property NombreMouvementPapier() As Int32
        Get
            Return _NbMvtPapier
        End Get
        Set(ByVal value As Int32)
            If Not Object.Equals(_NbMvtPapier, value) Then
                ' Besides its own name, the notification lists each read-only property computed
                ' from _NbMvtPapier, so bound views reread the total, both rates and the three
                ' labels together. A new property derived from the movement counts needs adding
                ' here and in the electronic setter.
                OnPropertyChanging(
                                    "NombreMouvementPapier",
                                    "NombreTotalMouvement",
                                    "TauxMouvementPapier",
                                    "TauxMouvementElectronique",
                                    "LibelleTauxMouvementPapier",
                                    "LibelleTauxMouvementElectronique",
                                    "LibelleTauxMouvementTotal"
                )
                _NbMvtPapier = value
                OnPropertyChanged(
                                    "NombreMouvementPapier",
                                    "NombreTotalMouvement",
                                    "TauxMouvementPapier",
                                    "TauxMouvementElectronique",
                                    "LibelleTauxMouvementPapier",
                                    "LibelleTauxMouvementElectronique",
                                    "LibelleTauxMouvementTotal"
                )
                ' Only the paper count feeds article SMVT; the electronic setter notifies the same
                ' derived values but calls no article refresh at all.
                MajArticleFromCotisation(New String() {"SMVT"})
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de mouvements ignoré par la chambre départementale
    ''' </summary>
    Public Property NombreMouvementIgnore() As Int32
        Get
            Return _NbMvtIgnore
        End Get
        Set(ByVal value As Int32)
            ' Ignored movements are stored and notified only: they take no part in
            ' NombreTotalMouvement or the rates, and no article is refreshed when they change.
            If Not Object.Equals(_NbMvtIgnore, value) Then
                OnPropertyChanging("NombreMouvementIgnore")
                _NbMvtIgnore = value
                OnPropertyChanged("NombreMouvementIgnore")
            End If
        End Set
    End Property
    Public Property NombreMouvementElectronique() As Int32
        Get
            Return _NbMvtElectronique
        End Get
        Set(ByVal value As Int32)
            If Not Object.Equals(_NbMvtElectronique, value) Then
                OnPropertyChanging(
                                    "NombreMouvementElectronique",
                                    "NombreTotalMouvement",
                                    "TauxMouvementPapier",
                                    "TauxMouvementElectronique",
                                    "LibelleTauxMouvementPapier",
                                    "LibelleTauxMouvementElectronique",
                                    "LibelleTauxMouvementTotal"
                )
                _NbMvtElectronique = value
                ' Same derived-property list as the paper setter, because the total, the rates and
                ' the labels all read both counts.
                OnPropertyChanged(
                                    "NombreMouvementElectronique",
                                    "NombreTotalMouvement",
                                    "TauxMouvementPapier",
                                    "TauxMouvementElectronique",
                                    "LibelleTauxMouvementPapier",
                                    "LibelleTauxMouvementElectronique",
                                    "LibelleTauxMouvementTotal"
                )
            End If
        End Set
    End Property
    Public ReadOnly Property NombreTotalMouvement() As Int32
        Get
            ' Int32 addition of the two counts; under VB's default overflow checking a sum past
            ' Int32.MaxValue raises OverflowException rather than wrapping.
            Return _NbMvtPapier + _NbMvtElectronique
        End Get
    End Property
    Public ReadOnly Property TauxMouvementPapier() As Decimal
        Get
            ' The zero guard matters: with both counts at 0, VB's / on integers yields Double NaN,
            ' and CDec of NaN throws, so 0 is returned instead of dividing.
            If _NbMvtPapier = 0 And _NbMvtElectronique = 0 Then Return 0
            ' VB's / converts both Int32 operands to Double, so there is no integer truncation.
            ' For 30 paper and 70 electronic movements it gives 30 / 100 = 0.3, a fraction rather
            ' than a percentage.
            Return CDec(_NbMvtPapier / (_NbMvtPapier + _NbMvtElectronique))
        End Get
    End Property
    Public ReadOnly Property TauxMouvementElectronique() As Decimal
        Get
            If _NbMvtPapier = 0 And _NbMvtElectronique = 0 Then Return 0
            ' Counterpart of TauxMouvementPapier: with 30 and 70 it gives 0.7, so for non-negative
            ' counts the two rates add up to 1, apart from Double rounding.
            Return CDec(_NbMvtElectronique / (_NbMvtPapier + _NbMvtElectronique))
        End Get
    End Property
    Public ReadOnly Property LibelleTauxMouvementPapier() As String
        Get
            ' The literal for the no-movement case already uses a comma separator, matching the
            ' formatted output below, where dots are swapped for commas.
            If _NbMvtPapier = 0 And _NbMvtElectronique = 0 Then Return "0,00 %"
            ' Same fraction as TauxMouvementPapier, formatted by ToPourcentString(2). Replace then
            ' swaps every "." for ",", so the label carries a comma separator; text that already
            ' contains commas passes through unchanged.
            Return CDec(_NbMvtPapier / (_NbMvtPapier + _NbMvtElectronique)).ToPourcentString(2).Replace(".", ",")
        End Get
    End Property
    Public ReadOnly Property LibelleTauxMouvementElectronique() As String
        Get
            If _NbMvtPapier = 0 And _NbMvtElectronique = 0 Then Return "0,00 %"
            ' Formats the electronic fraction exactly as the paper label does, so the two labels
            ' stay in the same style.
            Return CDec(_NbMvtElectronique / (_NbMvtPapier + _NbMvtElectronique)).ToPourcentString(2).Replace(".", ",")
        End Get
    End Property
    Public ReadOnly Property LibelleTauxMouvementTotal() As String
        Get
            ' Nothing is computed for the total label: it is "0,00 %" when both counts are zero
            ' and the fixed "100,00 %" otherwise, consistent with the two rates together making up
            ' the whole.
            If _NbMvtPapier = 0 And _NbMvtElectronique = 0 Then Return "0,00 %"
            Return "100,00 %"
        End Get
    End Property

    ''' <summary>
    ''' Présence des remises
    ''' </summary>
    Public Property AvecRemise() As Boolean
        Get
            Return _AvecRemise
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecRemise, value) Then
                OnPropertyChanging("AvecRemise")
                _AvecRemise = value
                OnPropertyChanged("AvecRemise")
                ' Both AvecRemise and QuantiteRemise refresh the single REMI article, so it is
                ' rebuilt whichever of the flag or the quantity changes.
                MajArticleFromCotisation(New String() {"REMI"})
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre d'animaux remisés
    ''' </summary>
    Public Property QuantiteRemise() As Decimal
        Get
            Return _QuantiteRemise
        End Get
        Set(ByVal value As Decimal)
            If Not Object.Equals(_QuantiteRemise, value) Then
                OnPropertyChanging("QuantiteRemise")
                _QuantiteRemise = value
                OnPropertyChanged("QuantiteRemise")
                MajArticleFromCotisation(New String() {"REMI"})
            End If
        End Set
    End Property

    Public Property AvecRemiseNotifElectronique() As Boolean
        Get
            Return _AvecRemiseNotifElectronique
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecRemiseNotifElectronique, value) Then
                OnPropertyChanging("AvecRemiseNotifElectronique")
                _AvecRemiseNotifElectronique = value
                OnPropertyChanged("AvecRemiseNotifElectronique")
                ' LBRE and SQRE are also in the NombreBovins list, so these two articles are
                ' refreshed by either this flag or the bovine count.
                MajArticleFromCotisation("LBRE", "SQRE")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Présence de la part de l'ASDA récolte de cet adhérent
    ''' </summary>
    Public Property AvecPartAsda() As Boolean
        Get
            Return _AvecPartASDA
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartASDA, value) Then
                OnPropertyChanging("AvecPartAsda")
                _AvecPartASDA = value
                OnPropertyChanged("AvecPartAsda")
                ' Each share flag refreshes its own codes. AvecPartAsda, AvecPartGds,
                ' AvecPartFdsea and AvecPartCaisseSolidarite each pass one LB-prefixed, one
                ' FI-prefixed and one SQ-prefixed code. Their LB and SQ codes also appear in the
                ' NombreBovins list, so those articles follow both the flag and the count.
                MajArticleFromCotisation("LBAS", "FIAS", "SQAS")
            End If
        End Set
    End Property

    Public Property AvecPartAsdaVerte() As Boolean
        Get
            Return _AvecPartAsdaVerte
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartAsdaVerte, value) Then
                OnPropertyChanging("AvecPartAsdaVerte")
                _AvecPartAsdaVerte = value
                OnPropertyChanged("AvecPartAsdaVerte")
                ' Each of the three colour-variant flags drives a single article (SQAV, SQAJ,
                ' SQAX). None of these codes is in the NombreBovins list, so in this file they are
                ' refreshed only through their own flag.
                MajArticleFromCotisation("SQAV")
            End If
        End Set
    End Property
    Public Property AvecPartAsdaJaune() As Boolean
        Get
            Return _AvecPartAsdaJaune
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartAsdaJaune, value) Then
                OnPropertyChanging("AvecPartAsdaJaune")
                _AvecPartAsdaJaune = value
                OnPropertyChanged("AvecPartAsdaJaune")
                MajArticleFromCotisation("SQAJ")
            End If
        End Set
    End Property
    Public Property AvecPartAsdaVerteJaune() As Boolean
        Get
            Return _AvecPartAsdaVerteJaune
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartAsdaVerteJaune, value) Then
                OnPropertyChanging("AvecPartAsdaVerteJaune")
                _AvecPartAsdaVerteJaune = value
                OnPropertyChanged("AvecPartAsdaVerteJaune")
                MajArticleFromCotisation("SQAX")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Présence de la part du GDS souhaitée par cet adhérent
    ''' </summary>
    Public Property AvecPartGds() As Boolean
        Get
            Return _AvecPartGDS
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartGDS, value) Then
                OnPropertyChanging("AvecPartGds")
                _AvecPartGDS = value
                OnPropertyChanged("AvecPartGds")
                MajArticleFromCotisation("LBGD", "FIGD", "SQGD")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Présence de la part du FDSEA souhaité par cet adhérent
    ''' </summary>
    Public Property AvecPartFdsea() As Boolean
        Get
            Return _AvecPartFDSEA
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartFDSEA, value) Then
                OnPropertyChanging("AvecPartFdsea")
                _AvecPartFDSEA = value
                OnPropertyChanged("AvecPartFdsea")
                MajArticleFromCotisation("LBFD", "FIFD", "SQFD")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Présence de la part du ED souhaité par cet adhérent
    ''' </summary>
    Public Property AvecPartEde() As Boolean
        Get
            Return _AvecPartEDE
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartEDE, value) Then
                OnPropertyChanging("AvecPartEde")
                _AvecPartEDE = value
                OnPropertyChanged("AvecPartEde")
                ' FIED is the only code refreshed here; unlike the other share flags there is no
                ' LB- or SQ-prefixed counterpart.
                MajArticleFromCotisation("FIED")
            End If
        End Set
    End Property

    Public Property AvecPartCaisseSolidarite() As Boolean
        Get
            Return _AvecPartCaisseSolidarite
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecPartCaisseSolidarite, value) Then
                OnPropertyChanging("AvecPartCaisseSolidarite")
                _AvecPartCaisseSolidarite = value
                OnPropertyChanged("AvecPartCaisseSolidarite")
                MajArticleFromCotisation("LBCS", "FICS", "SQCS")
            End If
        End Set
    End Property

    Public Property AvecRemboursementN98() As Boolean
        Get
            Return _AvecRemboursementN98
        End Get
        Set(ByVal value As Boolean)
            'Seulement pour le type de cotisation concerné
            If Not TypeCotisation.AvecRemboursementN98 Then value = False

            ' The forcing above runs before the equality check. Assigning True on a type without
            ' AvecRemboursementN98 therefore becomes False, and if the field is already False no
            ' event is raised and REBO is not refreshed. TypeCotisation must be set before this
            ' setter runs, because it is read without a Nothing check.
            If Not Object.Equals(_AvecRemboursementN98, value) Then
                OnPropertyChanging("AvecRemboursementN98")
                _AvecRemboursementN98 = value
                OnPropertyChanged("AvecRemboursementN98")
                MajArticleFromCotisation("REBO")
            End If
        End Set
    End Property

    Public Property NombreTotalN98() As Decimal
        Get
            Return _NbTotalN98
        End Get
        Set(ByVal value As Decimal)
            'Seulement pour le type de cotisation concerné
            If Not TypeCotisation.AvecRemboursementN98 Then value = 0

            ' When the type has no N98 refund the value has already been forced to 0. The
            ' franchise then reads 0 as well, so the stored refund count becomes 0.
            If Not Object.Equals(_NbTotalN98, value) Then
                ' NombreFranchiseRemboursementN98 is notified with the total even though it does
                ' not depend on it, so views reread the franchise and the refund count together.
                OnPropertyChanging("NombreTotalN98", "NombreFranchiseRemboursementN98", "NombreRemboursementN98")
                _NbTotalN98 = value
                ' _NbRemboursementN98 is derived only here, as the total minus the franchise, with
                ' a floor of zero. A total of 12 with a franchise of 5 stores 7; a total of 4
                ' stores 0. A later change of TypeCotisation leaves it as stored until the total
                ' is set again.
                _NbRemboursementN98 = If(_NbTotalN98 <= NombreFranchiseRemboursementN98, 0, _NbTotalN98 - NombreFranchiseRemboursementN98)
                OnPropertyChanged("NombreTotalN98", "NombreFranchiseRemboursementN98", "NombreRemboursementN98")
                MajArticleFromCotisation("REBO")
            End If
        End Set
    End Property
    Public ReadOnly Property NombreFranchiseRemboursementN98() As Decimal
        Get
            ' Returns 0 when TypeCotisation is Nothing or has no N98 refund; otherwise returns the
            ' type's FranchiseRemboursementN98.
            Return If(TypeCotisation Is Nothing OrElse Not TypeCotisation.AvecRemboursementN98, 0, TypeCotisation.FranchiseRemboursementN98)
        End Get
    End Property
    Public ReadOnly Property NombreRemboursementN98() As Decimal
        Get
            ' Returns the value stored by the NombreTotalN98 setter instead of recomputing total
            ' minus franchise on each read.
            Return _NbRemboursementN98
        End Get
    End Property

    ''' <summary>
    ''' Nombre d'UBE vaches
    ''' </summary>
    Public Property UbeVache() As Decimal
        Get
            Return _UbeVache
        End Get
        Set(ByVal value As Decimal)
            ' The value is forced to 0 for years before 2009 or for a type without
            ' HasEspeceBovins. VB's Or evaluates both operands, so TypeCotisation is read even
            ' when the year alone already decides.
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceBovins Then value = 0
            If Not Object.Equals(_UbeVache, value) Then
                OnPropertyChanging("UbeVache", "UbeTotalBovins")
                _UbeVache = value
                OnPropertyChanged("UbeVache", "UbeTotalBovins")
                ' These eleven codes form the same list that the bovine UBE, reproducer, fattening
                ' and AnneeRecensementOC setters all pass. An article that depends on those
                ' figures has to be added to every copy of the list.
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre d'UBE autres bovins
    ''' </summary>
    Public Property UbeAutreBovins() As Decimal
        Get
            Return _UbeAutreBovins
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceBovins Then value = 0
            If Not Object.Equals(_UbeAutreBovins, value) Then
                OnPropertyChanging("UbeAutreBovins", "UbeTotalBovins")
                _UbeAutreBovins = value
                OnPropertyChanged("UbeAutreBovins", "UbeTotalBovins")
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property

    Public ReadOnly Property UbeTotalBovins() As Decimal
        Get
            ' Sum of the two stored fields; both UBE setters notify UbeTotalBovins, and any new
            ' contributor must do the same so views refresh.
            Return _UbeVache + _UbeAutreBovins
        End Get
    End Property
    ''' <summary>
    ''' Présence du forfait bovins (2009)
    ''' </summary>
    Public Property AvecForfaitBovins() As Boolean
        Get
            Return _AvecForfaitBovins
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecForfaitBovins, value) Then
                OnPropertyChanging("AvecForfaitBovins")
                _AvecForfaitBovins = value
                OnPropertyChanged("AvecForfaitBovins")
                ' Unlike AvecForfaitOC below, this flag is not forced by year or species; it
                ' refreshes only FIIP.
                MajArticleFromCotisation("FIIP")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de bovins facturé à l'unité (2009)
    ''' </summary>
    Public Property AvecNombreBovins() As Boolean
        Get
            Return _AvecNbBovins
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(_AvecNbBovins, value) Then
                OnPropertyChanging("AvecNombreBovins")
                _AvecNbBovins = value
                OnPropertyChanged("AvecNombreBovins")
                ' Refreshes LB, LBCL and LBHC, the first three codes of the NombreBovins list, so
                ' those articles follow both this flag and the bovine count.
                MajArticleFromCotisation("LB", "LBCL", "LBHC")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Présence des ovins caprins
    ''' </summary>
    Public Property AvecForfaitOC() As Boolean
        Get
            Return _AvecForfaitOC
        End Get
        Set(ByVal value As Boolean)
            ' The flag is forced to False before 2009 or without HasEspeceOvinsCaprins, so it
            ' cannot be switched on for such a Cotisation; FIOC is refreshed only when the stored
            ' value actually changes.
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = False
            If Not Object.Equals(_AvecForfaitOC, value) Then
                OnPropertyChanging("AvecForfaitOC")
                _AvecForfaitOC = value
                OnPropertyChanged("AvecForfaitOC")
                MajArticleFromCotisation("FIOC")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Année de référence pour les ovins caprins (à N-1)
    ''' </summary>
    ''' <remarks>Debiteur à sens unique (millesime) dans le fichier cotisation</remarks>
    Public Property AnneeRecensementOC() As Annee
        Get
            Return _AnneeRecensementOC
        End Get
        Set(ByVal value As Annee)
            ' The year is forced to Nothing under the same year and species conditions.
            ' Object.Equals then calls Annee's own Equals, which is reference equality unless
            ' Annee overrides it.
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = Nothing
            If Not Object.Equals(_AnneeRecensementOC, value) Then
                OnPropertyChanging("AnneeRecensementOC", "LibelleAnneeRecensementOC")
                _AnneeRecensementOC = value
                OnPropertyChanged("AnneeRecensementOC", "LibelleAnneeRecensementOC")
                ' The UBE-related article list is refreshed when the census year changes, although
                ' none of the UBE properties in this file reads _AnneeRecensementOC.
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    Public ReadOnly Property LibelleAnneeRecensementOC() As String
        Get
            ' Gives an empty string when no census year is set, including after the forcing to
            ' Nothing above; otherwise gives the year's Notation4Chiffres.
            If _AnneeRecensementOC IsNot Nothing Then Return _AnneeRecensementOC.Notation4Chiffres
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Nombre de reproducteur de lait
    ''' </summary>
    Public Property OvinsLaitReproducteurs() As Decimal
        Get
            Return _OvinsLaitReproducteurs
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_OvinsLaitReproducteurs, value) Then
                ' Each reproducer setter notifies its species' UBE value and totals and the
                ' cross-species TotalReproducteurs and UbeTotalReproducteurs, because all of them
                ' are computed on read from these fields.
                OnPropertyChanging("OvinsLaitReproducteurs", "UbeOvinsReproducteurs", "UbeTotalOvins", "TotalOvinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                _OvinsLaitReproducteurs = value
                OnPropertyChanged("OvinsLaitReproducteurs", "UbeOvinsReproducteurs", "UbeTotalOvins", "TotalOvinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de reproducteur de viande
    ''' </summary>
    Public Property OvinsViandeReproducteurs() As Decimal
        Get
            Return _OvinsViandeReproducteurs
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_OvinsViandeReproducteurs, value) Then
                OnPropertyChanging("OvinsViandeReproducteurs", "UbeOvinsReproducteurs", "UbeTotalOvins", "TotalOvinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                _OvinsViandeReproducteurs = value
                OnPropertyChanged("OvinsViandeReproducteurs", "UbeOvinsReproducteurs", "UbeTotalOvins", "TotalOvinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de reproducteurs ovins
    ''' </summary>
    Public ReadOnly Property TotalOvinsReproducteurs() As Decimal
        Get
            Return _OvinsLaitReproducteurs + _OvinsViandeReproducteurs
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'UBE des ovins reproducteurs
    ''' </summary>
    Public ReadOnly Property UbeOvinsReproducteurs() As Decimal
        Get
            ' The head count is multiplied by _ValeurUbeOvinRepro and passed through Arrondi(2).
            ' The sum comes first, so 10 dairy and 5 meat head give one product on 15 rather than
            ' two products added afterwards.
            Return ((_OvinsLaitReproducteurs + _OvinsViandeReproducteurs) * _ValeurUbeOvinRepro).Arrondi(2)
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'ovins laités nés l'année passée
    ''' </summary>
    Public Property OvinsLaitNesAnneePassee() As Decimal
        Get
            Return _OvinsLaitNesAnneePassee
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_OvinsLaitNesAnneePassee, value) Then
                ' Born-last-year counts feed only OCFM and OCGD and no UBE value. They therefore
                ' notify the species and overall born totals but no Ube property.
                OnPropertyChanging("OvinsLaitNesAnneePassee", "TotalOvinsNesAnneePassee", "TotalNesAnneePassee")
                _OvinsLaitNesAnneePassee = value
                OnPropertyChanged("OvinsLaitNesAnneePassee", "TotalOvinsNesAnneePassee", "TotalNesAnneePassee")
                MajArticleFromCotisation("OCFM", "OCGD")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre d'ovins bouchers nés l'année passée
    ''' </summary>
    Public Property OvinsViandeNesAnneePassee() As Decimal
        Get
            Return _OvinsViandeNesAnneePassee
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_OvinsViandeNesAnneePassee, value) Then
                OnPropertyChanging("OvinsViandeNesAnneePassee", "TotalOvinsNesAnneePassee", "TotalNesAnneePassee")
                _OvinsViandeNesAnneePassee = value
                OnPropertyChanged("OvinsViandeNesAnneePassee", "TotalOvinsNesAnneePassee", "TotalNesAnneePassee")
                MajArticleFromCotisation("OCFM", "OCGD")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre total d'ovins nés l'année passée
    ''' </summary>
    Public ReadOnly Property TotalOvinsNesAnneePassee() As Decimal
        Get
            Return _OvinsLaitNesAnneePassee + _OvinsViandeNesAnneePassee
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'ovins engraissés en bergerie pendant l'année passée
    ''' </summary>
    Public Property OvinsEngraissesAnneePassee() As Decimal
        Get
            Return _OvinsEngraissesAnneePassee
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_OvinsEngraissesAnneePassee, value) Then
                ' Fattened head change UbeOvinsEngraissement, UbeTotalOvins and the cross-species
                ' fattening totals, all notified here, and they refresh the UBE-related article
                ' list.
                OnPropertyChanging("OvinsEngraissesAnneePassee", "UbeOvinsEngraissement", "UbeTotalOvins", "TotalEngraissement", "UbeTotalEngraissement")
                _OvinsEngraissesAnneePassee = value
                OnPropertyChanged("OvinsEngraissesAnneePassee", "UbeOvinsEngraissement", "UbeTotalOvins", "TotalEngraissement", "UbeTotalEngraissement")
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre d'UBE des ovins engraissés
    ''' </summary>
    Public ReadOnly Property UbeOvinsEngraissement() As Decimal
        Get
            ' Fattening head are multiplied by _ValeurUbeOvinEngrais, a factor separate from the
            ' reproducer one, then passed through Arrondi(2).
            Return (_OvinsEngraissesAnneePassee * _ValeurUbeOvinEngrais).Arrondi(2)
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'UBE des ovins
    ''' </summary>
    Public ReadOnly Property UbeTotalOvins() As Decimal
        Get
            ' Each term has already gone through Arrondi(2) on its own, so this total is a sum of
            ' two separately processed products, not Arrondi applied once to a combined figure.
            Return UbeOvinsReproducteurs + UbeOvinsEngraissement
        End Get
    End Property
    ''' <summary>
    ''' Nombre de reproducteur de lait
    ''' </summary>
    Public Property CaprinsLaitReproducteurs() As Decimal
        Get
            Return _CaprinsLaitReproducteurs
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_CaprinsLaitReproducteurs, value) Then
                ' Mirrors the ovine reproducer setter with the caprine UBE properties.
                ' TotalReproducteurs and UbeTotalReproducteurs appear in both lists, so the
                ' cross-species views refresh from either species.
                OnPropertyChanging("CaprinsLaitReproducteurs", "UbeCaprinsReproducteurs", "UbeTotalCaprins", "TotalCaprinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                _CaprinsLaitReproducteurs = value
                OnPropertyChanged("CaprinsLaitReproducteurs", "UbeCaprinsReproducteurs", "UbeTotalCaprins", "TotalCaprinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de reproducteur de viande
    ''' </summary>
    Public Property CaprinsViandeReproducteurs() As Decimal
        Get
            Return _CaprinsViandeReproducteurs
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_CaprinsViandeReproducteurs, value) Then
                OnPropertyChanging("CaprinsViandeReproducteurs", "UbeCaprinsReproducteurs", "UbeTotalCaprins", "TotalCaprinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                _CaprinsViandeReproducteurs = value
                OnPropertyChanged("CaprinsViandeReproducteurs", "UbeCaprinsReproducteurs", "UbeTotalCaprins", "TotalCaprinsReproducteurs", "TotalReproducteurs", "UbeTotalReproducteurs")
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de reproducteurs caprins
    ''' </summary>
    Public ReadOnly Property TotalCaprinsReproducteurs() As Decimal
        Get
            Return _CaprinsLaitReproducteurs + _CaprinsViandeReproducteurs
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'UBE des caprins reproducteurs
    ''' </summary>
    Public ReadOnly Property UbeCaprinsReproducteurs() As Decimal
        Get
            ' Same computation as for the ovine reproducers, but with the caprine factor
            ' _ValeurUbeCaprinRepro.
            Return ((_CaprinsLaitReproducteurs + _CaprinsViandeReproducteurs) * _ValeurUbeCaprinRepro).Arrondi(2)
        End Get
    End Property
    ''' <summary>
    ''' Nombre de chèvres nées l'année passée
    ''' </summary>
    Public Property CaprinsLaitNesAnneePassee() As Decimal
        Get
            Return _CaprinsLaitNesAnneePassee
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_CaprinsLaitNesAnneePassee, value) Then
                OnPropertyChanging("CaprinsLaitNesAnneePassee", "TotalCaprinsNesAnneePassee", "TotalNesAnneePassee")
                _CaprinsLaitNesAnneePassee = value
                OnPropertyChanged("CaprinsLaitNesAnneePassee", "TotalCaprinsNesAnneePassee", "TotalNesAnneePassee")
                ' OCFM and OCGD are shared with the ovine born counts, so these articles are
                ' refreshed by any of the four born-last-year setters.
                MajArticleFromCotisation("OCFM", "OCGD")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de chevrettes nées l'année passée
    ''' </summary>
    Public Property CaprinsViandeNesAnneePassee() As Decimal
        Get
            Return _CaprinsViandeNesAnneePassee
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_CaprinsViandeNesAnneePassee, value) Then
                OnPropertyChanging("CaprinsViandeNesAnneePassee", "TotalCaprinsNesAnneePassee", "TotalNesAnneePassee")
                _CaprinsViandeNesAnneePassee = value
                OnPropertyChanged("CaprinsViandeNesAnneePassee", "TotalCaprinsNesAnneePassee", "TotalNesAnneePassee")
                MajArticleFromCotisation("OCFM", "OCGD")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre de caprins nés l'année passée
    ''' </summary>
    Public ReadOnly Property TotalCaprinsNesAnneePassee() As Decimal
        Get
            Return _CaprinsLaitNesAnneePassee + _CaprinsViandeNesAnneePassee
        End Get
    End Property
    ''' <summary>
    ''' Nombre de caprins engraissés en bergerie pendant l'année passée
    ''' </summary>
    Public Property CaprinsEngraissesAnneePassee() As Decimal
        Get
            Return _CaprinsEngraissesAnneePassee
        End Get
        Set(ByVal value As Decimal)
            If _Annee < 2009 Or Not TypeCotisation.HasEspeceOvinsCaprins Then value = 0
            If Not Object.Equals(_CaprinsEngraissesAnneePassee, value) Then
                OnPropertyChanging("CaprinsEngraissesAnneePassee", "UbeCaprinsEngraissement", "UbeTotalCaprins", "TotalEngraissement", "UbeTotalEngraissement")
                _CaprinsEngraissesAnneePassee = value
                OnPropertyChanged("CaprinsEngraissesAnneePassee", "UbeCaprinsEngraissement", "UbeTotalCaprins", "TotalEngraissement", "UbeTotalEngraissement")
                MajArticleFromCotisation("CVOB", "FIBF", "CVOO", "CVOC", "FIRT", "FIOF", "CIOR", "CIOE", "CICR", "CICE", "CIMF")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nombre d'UBE des caprins engraissés
    ''' </summary>
    Public ReadOnly Property UbeCaprinsEngraissement() As Decimal
        Get
            ' Uses _ValeurUbeCaprinEngrais. As in the ovine version, the product passes through
            ' Arrondi(2) before being added into UbeTotalCaprins and UbeTotalEngraissement.
            Return (_CaprinsEngraissesAnneePassee * _ValeurUbeCaprinEngrais).Arrondi(2)
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'UBE total des caprins
    ''' </summary>
    Public ReadOnly Property UbeTotalCaprins() As Decimal
        Get
            Return UbeCaprinsReproducteurs + UbeCaprinsEngraissement
        End Get
    End Property
    ''' <summary>
    ''' Nombre total de reproducteurs
    ''' </summary>
    Public ReadOnly Property TotalReproducteurs() As Decimal
        Get
            ' Reads the four public getters, which return the stored fields, so the result equals
            ' TotalOvinsReproducteurs plus TotalCaprinsReproducteurs; 10, 5, 3 and 2 head give 20.
            Return OvinsLaitReproducteurs + OvinsViandeReproducteurs + CaprinsLaitReproducteurs + CaprinsViandeReproducteurs
        End Get
    End Property
    ''' <summary>
    ''' NOmbre total de nés l'année passée
    ''' </summary>
    Public ReadOnly Property TotalNesAnneePassee() As Decimal
        Get
            ' Adds the four born-last-year counts, the same as TotalOvinsNesAnneePassee plus
            ' TotalCaprinsNesAnneePassee.
            Return OvinsLaitNesAnneePassee + OvinsViandeNesAnneePassee + CaprinsLaitNesAnneePassee + CaprinsViandeNesAnneePassee
        End Get
    End Property
    ''' <summary>
    ''' Nombre total d'engraissé
    ''' </summary>
    Public ReadOnly Property TotalEngraissement() As Decimal
        Get
            Return OvinsEngraissesAnneePassee + CaprinsEngraissesAnneePassee
        End Get
    End Property
    ''' <summary>
    ''' Total des UBES des reproducteurs
    ''' </summary>
    Public ReadOnly Property UbeTotalReproducteurs() As Decimal
        Get
            ' Recomputes both reproducer products on every read, so it always matches the current
            ' head counts and factor fields.
            Return UbeOvinsReproducteurs + UbeCaprinsReproducteurs
        End Get
    End Property
    ''' <summary>
    ''' Total des UBES des engraissés
    ''' </summary>
    Public ReadOnly Property UbeTotalEngraissement() As Decimal
        Get
            Return UbeOvinsEngraissement + UbeCaprinsEngraissement
        End Get
    End Property
    ''' <summary>
    ''' Total Hors TVA
    ''' </summary>
    Public ReadOnly Property TotalHT() As Decimal
        Get
            If _TotalComplet Is Nothing Then
                ' _TotalComplet is filled lazily: the first read of a total with no cached object
                ' calls Calculer. Calculer must leave _TotalComplet set, because the return below
                ' dereferences it without another check.
                Calculer()
            End If
            Return _TotalComplet.HT
        End Get
    End Property
    ''' <summary>
    ''' Montant de la TVA
    ''' </summary>
    Public ReadOnly Property TotalTva() As Decimal
        Get
            If _TotalComplet Is Nothing Then
                ' Same lazy pattern as TotalHT. HT, Tva and Ttc all come from the one
                ' _TotalComplet object, so they reflect the same Calculer run.
                Calculer()
            End If
            Return _TotalComplet.Tva
        End Get
    End Property
    ''' <summary>
    ''' Total Toutes Taxes Comprises
    ''' </summary>
    Public ReadOnly Property TotalTtc() As Decimal
        Get
            If _TotalComplet Is Nothing Then
                Calculer()
            End If
            Return _TotalComplet.Ttc
        End Get
    End Property
    ''' <summary>
    ''' Nombre d'articles
    ''' </summary>
    Public ReadOnly Property NombreArticles() As Decimal
        Get
            If _TotalComplet Is Nothing Then
                Calculer()
            End If
            ' New Decimal converts the NombreArticles value held by _TotalComplet into the Decimal
            ' this property exposes.
            Return New Decimal(_TotalComplet.NombreArticles)
        End Get
    End Property

#End Region

End Class
End Namespace
