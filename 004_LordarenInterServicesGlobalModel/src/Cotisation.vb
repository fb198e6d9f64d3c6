''' <summary>
''' classe : Cotisation
''' </summary>
Public Class Cotisation

#Region " Variables privées "

  ''' <summary>
  ''' Integer fields start at 0 because the constructor assigns nothing. An instance whose
  ''' IdComplCotisation was never set therefore reads 0 rather than raising an error.
  ''' </summary>
  Private _IdComplCotisation As Integer

  ''' <summary>
  ''' String fields start as Nothing, not as an empty string, until a setter runs. Readers of
  ''' CodePaysTiers and the other String properties get Nothing back on an untouched instance.
  ''' </summary>
  Private _CodePaysTiers As String

  ''' <summary>
  ''' NumTiers is kept as text, so leading zeros or letters survive unchanged. The class neither
  ''' trims nor checks its format.
  ''' </summary>
  Private _NumTiers As String

  ''' <summary>
  ''' TypeTiers is a plain Integer with no set of allowed values enforced here. Any Int32, including
  ''' negatives, is accepted and returned as is.
  ''' </summary>
  Private _TypeTiers As Integer

  ''' <summary>
  ''' CodeAnnee is stored as a String rather than a number, so no arithmetic or range check applies.
  ''' Whatever text the caller sets is what the getter returns.
  ''' </summary>
  Private _CodeAnnee As String

  ''' <summary>
  ''' CodeOrganisme is free text with no length or format rule in this class.
  ''' </summary>
  Private _CodeOrganisme As String

  ''' <summary>
  ''' CodeTypeCotisation accepts any Int32. The class maps no code to a meaning and rejects none.
  ''' </summary>
  Private _CodeTypeCotisation As Integer

  ''' <summary>
  ''' TypeFacture is held as a String, so comparisons elsewhere depend on the exact text and casing
  ''' stored here.
  ''' </summary>
  Private _TypeFacture As String

  ''' <summary>
  ''' Date fields begin at Date.MinValue because Date is a value type and the constructor sets
  ''' nothing. Code reading DateCreation can only detect "never set" by comparing against
  ''' Date.MinValue.
  ''' </summary>
  Private _DateCreation As Date

  ''' <summary>
  ''' Commentaire has no length limit in the class. Nothing, an empty string or any text is stored
  ''' unchanged.
  ''' </summary>
  Private _Commentaire As String

  Private _Categorie As String

  ''' <summary>
  ''' Boolean fields default to False, so AdhNotifElectronique and every Avec... and Est... flag
  ''' reads False until a caller sets it to True.
  ''' </summary>
  Private _AdhNotifElectronique As Boolean

  Private _SectCL As String

  ''' <summary>
  ''' DateEditLivreBovin, NombreBovins and NombrePagesLivreBovin are independent. Setting one leaves
  ''' the others untouched, and no page count is derived from the number of animals.
  ''' </summary>
  Private _DateEditLivreBovin As Date

  ''' <summary>
  ''' NombreBovins is a Decimal, so it can hold a fractional value such as 12.5 or a negative one.
  ''' Nothing here rounds or rejects either.
  ''' </summary>
  Private _NombreBovins As Decimal

  ''' <summary>
  ''' Byte limits NombrePagesLivreBovin to 0 through 255. Under Visual Basic's default overflow
  ''' checking, converting a larger value such as 300 to Byte raises an OverflowException in the
  ''' caller's conversion, before the setter runs.
  ''' </summary>
  Private _NombrePagesLivreBovin As Byte

  ''' <summary>
  ''' The three movement counts, NombreMvtPapier, NombreMvtElectronique and NombreMvtIgnore, are
  ''' stored separately. The class keeps no total and does not require them to be non-negative.
  ''' </summary>
  Private _NombreMvtPapier As Integer

  Private _NombreMvtElectronique As Integer

  Private _NombreMvtIgnore As Integer

  ''' <summary>
  ''' AvecRemise and QuantiteRemise are not linked. Clearing the flag leaves QuantiteRemise at its
  ''' last value, so consumers must test the flag themselves before using the quantity.
  ''' </summary>
  Private _AvecRemise As Boolean

  Private _QuantiteRemise As Decimal

  ''' <summary>
  ''' AvecRemiseNotifElectronique is stored apart from AdhNotifElectronique and AvecAboNotifElec.
  ''' The class derives none of these flags from another.
  ''' </summary>
  Private _AvecRemiseNotifElectronique As Boolean

  ''' <summary>
  ''' The AvecPart... flags are independent Booleans. Any combination is accepted, from all False to
  ''' all True.
  ''' </summary>
  Private _AvecPartAsda As Boolean

  Private _AvecPartGds As Boolean

  Private _AvecPartFdsea As Boolean

  Private _AvecPartEde As Boolean

  Private _AvecPartCaisseSolidarite As Boolean

  ''' <summary>
  ''' AvecRemboursementN98 does not gate the two N98 counts that follow. Those counts keep their
  ''' values whether the flag is True or False.
  ''' </summary>
  Private _AvecRemboursementN98 As Boolean

  Private _NombreTotalN98 As Decimal

  ''' <summary>
  ''' Nothing here keeps NombreRemboursementN98 at or below NombreTotalN98. For example, a total of
  ''' 3 and a refund count of 5 can both be stored.
  ''' </summary>
  Private _NombreRemboursementN98 As Decimal

  Private _AvecCvoBovins As Boolean

  ''' <summary>
  ''' UbeVache and UbeAutreBovins are Decimals stored independently of NombreBovins. No total or
  ''' ratio is computed from them in this class.
  ''' </summary>
  Private _UbeVache As Decimal

  Private _UbeAutreBovins As Decimal

  ''' <summary>
  ''' AvecForfaitBovins and AvecNombreBovins can both be True at once. The class does not make them
  ''' mutually exclusive.
  ''' </summary>
  Private _AvecForfaitBovins As Boolean

  Private _AvecNombreBovins As Boolean

  ''' <summary>
  ''' AvecForfaitOC and AvecForfaitCvoOC are separate flags, and neither one implies AvecCvoOvins or
  ''' AvecCvoCaprins.
  ''' </summary>
  Private _AvecForfaitOC As Boolean

  Private _AvecForfaitCvoOC As Boolean

  Private _AvecCvoOvins As Boolean

  Private _AvecCvoCaprins As Boolean

  ''' <summary>
  ''' AnneeRecensementOC is text, kept separately from CodeAnnee. The class does not compare or
  ''' align the two.
  ''' </summary>
  Private _AnneeRecensementOC As String

  ''' <summary>
  ''' The six ovin and caprin counts are Decimals that the class stores without summing, rounding or
  ''' checking for negatives.
  ''' </summary>
  Private _OvinsLaitReproducteurs As Decimal

  Private _OvinsViandeReproducteurs As Decimal

  Private _CaprinsLaitReproducteurs As Decimal

  Private _CaprinsViandeReproducteurs As Decimal

  Private _OvinsEngraissesAnneePassee As Decimal

  Private _CaprinsEngraissesAnneePassee As Decimal

  ''' <summary>
  ''' DateValeur is unrelated to DateCreation here. No ordering between the two dates is checked.
  ''' </summary>
  Private _DateValeur As Date

  ''' <summary>
  ''' NumDetenteur is a String distinct from NumTiers. Both may hold the same or different text, and
  ''' nothing compares them.
  ''' </summary>
  Private _NumDetenteur As String

  ''' <summary>
  ''' ModeNombreBovins is free text. The class does not restrict it to a list of modes or tie it to
  ''' AvecNombreBovins.
  ''' </summary>
  Private _ModeNombreBovins As String

  Private _AvecAboNotifElec As Boolean

  ''' <summary>
  ''' The five Est... subscription flags are independent Booleans. Setting one to True changes none
  ''' of the others.
  ''' </summary>
  Private _EstAboEstElevageBovin As Boolean

  Private _EstAboEstElevageOvin As Boolean

  Private _EstAboSiteNeutreBovin As Boolean

  Private _EstAboSiteNeutreOvin As Boolean

  Private _EstAboFtp As Boolean

  ''' <summary>
  ''' AvecAboCpb is a separate flag from the Est... subscription flags and is not derived from them.
  ''' </summary>
  Private _AvecAboCpb As Boolean

  ''' <summary>
  ''' AvecDocCircOC and NombreDocCircOC are unlinked. The count can be non-zero while the flag is
  ''' False.
  ''' </summary>
  Private _AvecDocCircOC As Boolean

  Private _NombreDocCircOC As Integer

  ''' <summary>
  ''' CodeTransfertDetteAtm is an Integer code with no enumeration here. Its default of 0 cannot be
  ''' told apart from a 0 set on purpose.
  ''' </summary>
  Private _CodeTransfertDetteAtm As Integer

  ''' <summary>
  ''' AvecForfaitElevageBovin and AvecForfaitElevageBovinGds are two independent flags. The second
  ''' is not implied by the first or by AvecPartGds.
  ''' </summary>
  Private _AvecForfaitElevageBovin As Boolean

  Private _AvecForfaitElevageBovinGds As Boolean

  Private _AvecForfaitElevageVolaille As Boolean

  ''' <summary>
  ''' AvecCvoVolaille and AvecForfaitElevageVolaille can hold any combination. Neither depends on
  ''' the other.
  ''' </summary>
  Private _AvecCvoVolaille As Boolean

  ''' <summary>
  ''' AvecPartCaisseSolidarite2 is separate from AvecPartCaisseSolidarite. Setting one does not
  ''' change the other.
  ''' </summary>
  Private _AvecPartCaisseSolidarite2 As Boolean

  ''' <summary>
  ''' Variable privée : AvecFactBouclesN10 (Boolean)
  ''' </summary>
  Private _AvecFactBouclesN10 As Boolean

  ''' <summary>
  ''' Variable privée : NombreBouclesN10Hdx (Int16)
  ''' </summary>
  Private _NombreBouclesN10Hdx As Short

  ''' <summary>
  ''' Variable privée : NombreBouclesN10Fdx (Int16)
  ''' </summary>
  Private _NombreBouclesN10Fdx As Short

  ''' <summary>
  ''' Variable privée : AvecFactBouclesR2Elec (Boolean)
  ''' </summary>
  Private _AvecFactBouclesR2Elec As Boolean

  ''' <summary>
  ''' Variable privée : NombreBouclesR2Hdx (Int16)
  ''' </summary>
  Private _NombreBouclesR2Hdx As Short

  ''' <summary>
  ''' Variable privée : NombreBouclesR2Fdx (Int16)
  ''' </summary>
  Private _NombreBouclesR2Fdx As Short

#End Region

#Region " Propriétés "

  ''' <summary>
  ''' Propriété : IdComplCotisation (Int32)
  ''' </summary>
  Public Property IdComplCotisation() As Integer
    Get
      ' Each getter in this class returns its backing field with no computation, so reading a
      ' property twice with no set in between yields the same value.
      Return _IdComplCotisation
    End Get
    Set(ByVal value As Integer)
      ' Each setter stores the incoming value unchanged, with no validation, event or change
      ' tracking. The last assignment wins.
      _IdComplCotisation = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CodePaysTiers (String)
  ''' </summary>
  Public Property CodePaysTiers() As String
    Get
      Return _CodePaysTiers
    End Get
    Set(ByVal value As String)
      ' .NET strings are immutable, so after this assignment the caller rebinding its own variable
      ' to new text does not alter the stored code.
      _CodePaysTiers = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NumTiers (String)
  ''' </summary>
  Public Property NumTiers() As String
    Get
      Return _NumTiers
    End Get
    Set(ByVal value As String)
      _NumTiers = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : TypeTiers (Int32)
  ''' </summary>
  Public Property TypeTiers() As Integer
    Get
      Return _TypeTiers
    End Get
    Set(ByVal value As Integer)
      _TypeTiers = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CodeAnnee (String)
  ''' </summary>
  Public Property CodeAnnee() As String
    Get
      Return _CodeAnnee
    End Get
    Set(ByVal value As String)
      ' Any text is accepted for CodeAnnee, including Nothing or an empty string. A later reader
      ' must handle all of these.
      _CodeAnnee = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CodeOrganisme (String)
  ''' </summary>
  Public Property CodeOrganisme() As String
    Get
      Return _CodeOrganisme
    End Get
    Set(ByVal value As String)
      _CodeOrganisme = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CodeTypeCotisation (Int32)
  ''' </summary>
  Public Property CodeTypeCotisation() As Integer
    Get
      Return _CodeTypeCotisation
    End Get
    Set(ByVal value As Integer)
      _CodeTypeCotisation = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : TypeFacture (String)
  ''' </summary>
  Public Property TypeFacture() As String
    Get
      Return _TypeFacture
    End Get
    Set(ByVal value As String)
      _TypeFacture = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : DateCreation (Date)
  ''' </summary>
  Public Property DateCreation() As Date
    Get
      Return _DateCreation
    End Get
    Set(ByVal value As Date)
      _DateCreation = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : Commentaire (String)
  ''' </summary>
  Public Property Commentaire() As String
    Get
      Return _Commentaire
    End Get
    Set(ByVal value As String)
      _Commentaire = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : Categorie (String)
  ''' </summary>
  Public Property Categorie() As String
    Get
      Return _Categorie
    End Get
    Set(ByVal value As String)
      _Categorie = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AdhNotifElectronique (Boolean)
  ''' </summary>
  Public Property AdhNotifElectronique() As Boolean
    Get
      Return _AdhNotifElectronique
    End Get
    Set(ByVal value As Boolean)
      _AdhNotifElectronique = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : SectCL (String)
  ''' </summary>
  Public Property SectCL() As String
    Get
      Return _SectCL
    End Get
    Set(ByVal value As String)
      _SectCL = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : DateEditLivreBovin (Date)
  ''' </summary>
  Public Property DateEditLivreBovin() As Date
    Get
      Return _DateEditLivreBovin
    End Get
    Set(ByVal value As Date)
      _DateEditLivreBovin = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreBovins (Decimal)
  ''' </summary>
  Public Property NombreBovins() As Decimal
    Get
      Return _NombreBovins
    End Get
    Set(ByVal value As Decimal)
      ' Decimal is a value type, so the setter copies the number. Later changes to the caller's
      ' variable do not affect NombreBovins.
      _NombreBovins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombrePagesLivreBovin (Byte)
  ''' </summary>
  Public Property NombrePagesLivreBovin() As Byte
    Get
      Return _NombrePagesLivreBovin
    End Get
    Set(ByVal value As Byte)
      ' Because the parameter is already a Byte, any range failure happens at the call site's
      ' conversion, never inside this setter.
      _NombrePagesLivreBovin = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreMvtPapier (Int32)
  ''' </summary>
  Public Property NombreMvtPapier() As Integer
    Get
      Return _NombreMvtPapier
    End Get
    Set(ByVal value As Integer)
      ' A negative movement count is stored as given. Callers summing the three counts get
      ' whatever signs were set.
      _NombreMvtPapier = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreMvtElectronique (Int32)
  ''' </summary>
  Public Property NombreMvtElectronique() As Integer
    Get
      Return _NombreMvtElectronique
    End Get
    Set(ByVal value As Integer)
      _NombreMvtElectronique = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreMvtIgnore (Int32)
  ''' </summary>
  Public Property NombreMvtIgnore() As Integer
    Get
      Return _NombreMvtIgnore
    End Get
    Set(ByVal value As Integer)
      _NombreMvtIgnore = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecRemise (Boolean)
  ''' </summary>
  Public Property AvecRemise() As Boolean
    Get
      Return _AvecRemise
    End Get
    Set(ByVal value As Boolean)
      _AvecRemise = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : QuantiteRemise (Decimal)
  ''' </summary>
  Public Property QuantiteRemise() As Decimal
    Get
      Return _QuantiteRemise
    End Get
    Set(ByVal value As Decimal)
      ' QuantiteRemise is written even when AvecRemise is False. The two properties can be set in
      ' either order.
      _QuantiteRemise = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecRemiseNotifElectronique (Boolean)
  ''' </summary>
  Public Property AvecRemiseNotifElectronique() As Boolean
    Get
      Return _AvecRemiseNotifElectronique
    End Get
    Set(ByVal value As Boolean)
      _AvecRemiseNotifElectronique = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecPartAsda (Boolean)
  ''' </summary>
  Public Property AvecPartAsda() As Boolean
    Get
      Return _AvecPartAsda
    End Get
    Set(ByVal value As Boolean)
      _AvecPartAsda = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecPartGds (Boolean)
  ''' </summary>
  Public Property AvecPartGds() As Boolean
    Get
      Return _AvecPartGds
    End Get
    Set(ByVal value As Boolean)
      _AvecPartGds = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecPartFdsea (Boolean)
  ''' </summary>
  Public Property AvecPartFdsea() As Boolean
    Get
      Return _AvecPartFdsea
    End Get
    Set(ByVal value As Boolean)
      _AvecPartFdsea = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecPartEde (Boolean)
  ''' </summary>
  Public Property AvecPartEde() As Boolean
    Get
      Return _AvecPartEde
    End Get
    Set(ByVal value As Boolean)
      _AvecPartEde = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecPartCaisseSolidarite (Boolean)
  ''' </summary>
  Public Property AvecPartCaisseSolidarite() As Boolean
    Get
      Return _AvecPartCaisseSolidarite
    End Get
    Set(ByVal value As Boolean)
      _AvecPartCaisseSolidarite = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecRemboursementN98 (Boolean)
  ''' </summary>
  Public Property AvecRemboursementN98() As Boolean
    Get
      Return _AvecRemboursementN98
    End Get
    Set(ByVal value As Boolean)
      _AvecRemboursementN98 = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreTotalN98 (Decimal)
  ''' </summary>
  Public Property NombreTotalN98() As Decimal
    Get
      Return _NombreTotalN98
    End Get
    Set(ByVal value As Decimal)
      _NombreTotalN98 = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreRemboursementN98 (Decimal)
  ''' </summary>
  Public Property NombreRemboursementN98() As Decimal
    Get
      Return _NombreRemboursementN98
    End Get
    Set(ByVal value As Decimal)
      ' Setting NombreRemboursementN98 performs no comparison with NombreTotalN98, whatever order
      ' the two are assigned in.
      _NombreRemboursementN98 = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecCvoBovins (Boolean)
  ''' </summary>
  Public Property AvecCvoBovins() As Boolean
    Get
      Return _AvecCvoBovins
    End Get
    Set(ByVal value As Boolean)
      _AvecCvoBovins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : UbeVache (Decimal)
  ''' </summary>
  Public Property UbeVache() As Decimal
    Get
      Return _UbeVache
    End Get
    Set(ByVal value As Decimal)
      _UbeVache = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : UbeAutreBovins (Decimal)
  ''' </summary>
  Public Property UbeAutreBovins() As Decimal
    Get
      Return _UbeAutreBovins
    End Get
    Set(ByVal value As Decimal)
      _UbeAutreBovins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecForfaitBovins (Boolean)
  ''' </summary>
  Public Property AvecForfaitBovins() As Boolean
    Get
      Return _AvecForfaitBovins
    End Get
    Set(ByVal value As Boolean)
      _AvecForfaitBovins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecNombreBovins (Boolean)
  ''' </summary>
  Public Property AvecNombreBovins() As Boolean
    Get
      Return _AvecNombreBovins
    End Get
    Set(ByVal value As Boolean)
      _AvecNombreBovins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecForfaitOC (Boolean)
  ''' </summary>
  Public Property AvecForfaitOC() As Boolean
    Get
      Return _AvecForfaitOC
    End Get
    Set(ByVal value As Boolean)
      _AvecForfaitOC = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecForfaitCvoOC (Boolean)
  ''' </summary>
  Public Property AvecForfaitCvoOC() As Boolean
    Get
      Return _AvecForfaitCvoOC
    End Get
    Set(ByVal value As Boolean)
      _AvecForfaitCvoOC = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecCvoOvins (Boolean)
  ''' </summary>
  Public Property AvecCvoOvins() As Boolean
    Get
      Return _AvecCvoOvins
    End Get
    Set(ByVal value As Boolean)
      _AvecCvoOvins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecCvoCaprins (Boolean)
  ''' </summary>
  Public Property AvecCvoCaprins() As Boolean
    Get
      Return _AvecCvoCaprins
    End Get
    Set(ByVal value As Boolean)
      _AvecCvoCaprins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AnneeRecensementOC (String)
  ''' </summary>
  Public Property AnneeRecensementOC() As String
    Get
      Return _AnneeRecensementOC
    End Get
    Set(ByVal value As String)
      _AnneeRecensementOC = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : OvinsLaitReproducteurs (Decimal)
  ''' </summary>
  Public Property OvinsLaitReproducteurs() As Decimal
    Get
      Return _OvinsLaitReproducteurs
    End Get
    Set(ByVal value As Decimal)
      _OvinsLaitReproducteurs = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : OvinsViandeReproducteurs (Decimal)
  ''' </summary>
  Public Property OvinsViandeReproducteurs() As Decimal
    Get
      Return _OvinsViandeReproducteurs
    End Get
    Set(ByVal value As Decimal)
      _OvinsViandeReproducteurs = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CaprinsLaitReproducteurs (Decimal)
  ''' </summary>
  Public Property CaprinsLaitReproducteurs() As Decimal
    Get
      Return _CaprinsLaitReproducteurs
    End Get
    Set(ByVal value As Decimal)
      _CaprinsLaitReproducteurs = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CaprinsViandeReproducteurs (Decimal)
  ''' </summary>
  Public Property CaprinsViandeReproducteurs() As Decimal
    Get
      Return _CaprinsViandeReproducteurs
    End Get
    Set(ByVal value As Decimal)
      _CaprinsViandeReproducteurs = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : OvinsEngraissesAnneePassee (Decimal)
  ''' </summary>
  Public Property OvinsEngraissesAnneePassee() As Decimal
    Get
      Return _OvinsEngraissesAnneePassee
    End Get
    Set(ByVal value As Decimal)
      _OvinsEngraissesAnneePassee = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CaprinsEngraissesAnneePassee (Decimal)
  ''' </summary>
  Public Property CaprinsEngraissesAnneePassee() As Decimal
    Get
      Return _CaprinsEngraissesAnneePassee
    End Get
    Set(ByVal value As Decimal)
      _CaprinsEngraissesAnneePassee = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : DateValeur (Date)
  ''' </summary>
  Public Property DateValeur() As Date
    Get
      Return _DateValeur
    End Get
    Set(ByVal value As Date)
      _DateValeur = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NumDetenteur (String)
  ''' </summary>
  Public Property NumDetenteur() As String
    Get
      Return _NumDetenteur
    End Get
    Set(ByVal value As String)
      _NumDetenteur = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : ModeNombreBovins (String)
  ''' </summary>
  Public Property ModeNombreBovins() As String
    Get
      Return _ModeNombreBovins
    End Get
    Set(ByVal value As String)
      ' ModeNombreBovins is stored even if AvecNombreBovins is False. No consistency between them
      ' is enforced on assignment.
      _ModeNombreBovins = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecAboNotifElec (Boolean)
  ''' </summary>
  Public Property AvecAboNotifElec() As Boolean
    Get
      Return _AvecAboNotifElec
    End Get
    Set(ByVal value As Boolean)
      _AvecAboNotifElec = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : EstAboEstElevageBovin (Boolean)
  ''' </summary>
  Public Property EstAboEstElevageBovin() As Boolean
    Get
      Return _EstAboEstElevageBovin
    End Get
    Set(ByVal value As Boolean)
      _EstAboEstElevageBovin = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : EstAboEstElevageOvin (Boolean)
  ''' </summary>
  Public Property EstAboEstElevageOvin() As Boolean
    Get
      Return _EstAboEstElevageOvin
    End Get
    Set(ByVal value As Boolean)
      _EstAboEstElevageOvin = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : EstAboSiteNeutreBovin (Boolean)
  ''' </summary>
  Public Property EstAboSiteNeutreBovin() As Boolean
    Get
      Return _EstAboSiteNeutreBovin
    End Get
    Set(ByVal value As Boolean)
      _EstAboSiteNeutreBovin = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : EstAboSiteNeutreOvin (Boolean)
  ''' </summary>
  Public Property EstAboSiteNeutreOvin() As Boolean
    Get
      Return _EstAboSiteNeutreOvin
    End Get
    Set(ByVal value As Boolean)
      _EstAboSiteNeutreOvin = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : EstAboFtp (Boolean)
  ''' </summary>
  Public Property EstAboFtp() As Boolean
    Get
      Return _EstAboFtp
    End Get
    Set(ByVal value As Boolean)
      _EstAboFtp = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecAboCpb (Boolean)
  ''' </summary>
  Public Property AvecAboCpb() As Boolean
    Get
      Return _AvecAboCpb
    End Get
    Set(ByVal value As Boolean)
      _AvecAboCpb = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecDocCircOC (Boolean)
  ''' </summary>
  Public Property AvecDocCircOC() As Boolean
    Get
      Return _AvecDocCircOC
    End Get
    Set(ByVal value As Boolean)
      _AvecDocCircOC = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreDocCircOC (Int32)
  ''' </summary>
  Public Property NombreDocCircOC() As Integer
    Get
      Return _NombreDocCircOC
    End Get
    Set(ByVal value As Integer)
      ' NombreDocCircOC accepts negative values, since the setter performs no range check.
      _NombreDocCircOC = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : CodeTransfertDetteAtm (Int32)
  ''' </summary>
  Public Property CodeTransfertDetteAtm() As Integer
    Get
      Return _CodeTransfertDetteAtm
    End Get
    Set(ByVal value As Integer)
      _CodeTransfertDetteAtm = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecForfaitElevageBovin (Boolean)
  ''' </summary>
  Public Property AvecForfaitElevageBovin() As Boolean
    Get
      Return _AvecForfaitElevageBovin
    End Get
    Set(ByVal value As Boolean)
      _AvecForfaitElevageBovin = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecForfaitElevageBovinGds (Boolean)
  ''' </summary>
  Public Property AvecForfaitElevageBovinGds() As Boolean
    Get
      Return _AvecForfaitElevageBovinGds
    End Get
    Set(ByVal value As Boolean)
      _AvecForfaitElevageBovinGds = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecForfaitElevageVolaille (Boolean)
  ''' </summary>
  Public Property AvecForfaitElevageVolaille() As Boolean
    Get
      Return _AvecForfaitElevageVolaille
    End Get
    Set(ByVal value As Boolean)
      _AvecForfaitElevageVolaille = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecCvoVolaille (Boolean)
  ''' </summary>
  Public Property AvecCvoVolaille() As Boolean
    Get
      Return _AvecCvoVolaille
    End Get
    Set(ByVal value As Boolean)
      _AvecCvoVolaille = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecPartCaisseSolidarite2
  ''' </summary>
  Public Property AvecPartCaisseSolidarite2() As Boolean
    Get
      Return _AvecPartCaisseSolidarite2
    End Get
    Set(ByVal value As Boolean)
      _AvecPartCaisseSolidarite2 = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecFactBouclesN10 (Boolean)
  ''' </summary>
  Public Property AvecFactBouclesN10() As Boolean
    Get
      ' AvecFactBouclesN10 does not gate NombreBouclesN10Hdx or NombreBouclesN10Fdx. Those counts
      ' keep their values whichever way the flag is set.
      Return _AvecFactBouclesN10
    End Get
    Set(ByVal value As Boolean)
      _AvecFactBouclesN10 = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreBouclesN10Hdx (Int16)
  ''' </summary>
  Public Property NombreBouclesN10Hdx() As Short
    Get
      ' Short limits NombreBouclesN10Hdx to -32768 through 32767. Both N10 counts are kept
      ' separately, with no combined total in this class.
      Return _NombreBouclesN10Hdx
    End Get
    Set(ByVal value As Short)
      ' Values beyond the Short range must be converted by the caller. Under default overflow
      ' checking, converting 40000 to Short throws there, before this setter is reached.
      _NombreBouclesN10Hdx = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreBouclesN10Fdx (Int16)
  ''' </summary>
  Public Property NombreBouclesN10Fdx() As Short
    Get
      Return _NombreBouclesN10Fdx
    End Get
    Set(ByVal value As Short)
      _NombreBouclesN10Fdx = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : AvecFactBouclesR2Elec (Boolean)
  ''' </summary>
  Public Property AvecFactBouclesR2Elec() As Boolean
    Get
      Return _AvecFactBouclesR2Elec
    End Get
    Set(ByVal value As Boolean)
      ' AvecFactBouclesR2Elec is independent of AvecFactBouclesN10. Both can be True, so consumers
      ' must handle the two sets of counts separately.
      _AvecFactBouclesR2Elec = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreBouclesR2Hdx (Int16)
  ''' </summary>
  Public Property NombreBouclesR2Hdx() As Short
    Get
      Return _NombreBouclesR2Hdx
    End Get
    Set(ByVal value As Short)
      ' NombreBouclesR2Hdx is stored without reference to AvecFactBouclesR2Elec, so a count set
      ' while the flag is False is still kept.
      _NombreBouclesR2Hdx = value
    End Set
  End Property

  ''' <summary>
  ''' Propriété : NombreBouclesR2Fdx (Int16)
  ''' </summary>
  Public Property NombreBouclesR2Fdx() As Short
    Get
      Return _NombreBouclesR2Fdx
    End Get
    Set(ByVal value As Short)
      ' NombreBouclesR2Fdx, like the other Short counts, accepts negative values and zero
      ' unchanged. Zero is also the default on a fresh instance.
      _NombreBouclesR2Fdx = value
    End Set
  End Property

#End Region

#Region " Constructeurs "

  ''' <summary>
  ''' Constructeur par defaut de l'objet Cotisation
  ''' </summary>
  Public Sub New()

  End Sub

#End Region

End Class
