''' <summary>
''' Levy summary split by species. Each group holds units, net, tax, gross and item count as
''' independent fields. Nothing here adds them up, rounds them or checks one against another.
''' </summary>
Public Class BilanCvo
        
    ''' <summary>
    ''' The identifier and every Code* reference field are Int32 and default to 0. That makes 0
    ''' the only marker of an unset link, and nothing checks that a referenced record exists.
    ''' </summary>
    Private _IdBilanCvo As Int32
        
    ''' <summary>
    ''' CodeFacture is independent of the two slip codes below. Setting it neither clears nor
    ''' changes them, so an earlier value in any of the three stays until it is assigned again.
    ''' </summary>
    Private _CodeFacture As Int32
        
    ''' <summary>
    ''' Int32 also accepts negative numbers such as -5, and this class keeps them as given. A caller
    ''' that tests for 0 to detect an unset link will treat -5 as set.
    ''' </summary>
    Private _CodeBordereau As Int32
        
    ''' <summary>
    ''' This field is kept apart from CodeBordereau, so the two can hold the same number or
    ''' different numbers, and nothing here links them.
    ''' </summary>
    Private _CodeBordereauAtm As Int32
        
    ''' <summary>
    ''' The Bovin units and amounts are Decimal, so for example 0.1 plus 0.2 gives exactly 0.3
    ''' with no binary rounding. Negative values are stored as given.
    ''' </summary>
    Private _BovinUbe As Decimal
        
    ''' <summary>
    ''' A Decimal keeps the scale it was given. 100.00 and 100 compare as equal, but a value
    ''' assigned as 100.00 still formats with two decimal places when read back.
    ''' </summary>
    Private _BovinHT As Decimal
        
    ''' <summary>
    ''' No rate links this field to BovinHT. BovinHT at 100.00 is stored unchanged whether BovinTva
    ''' is 20.00, 5.50 or 0.
    ''' </summary>
    Private _BovinTva As Decimal
        
    ''' <summary>
    ''' Gross is never derived. Setting BovinHT to 100.00 and BovinTva to 20.00 leaves BovinTttc
    ''' at 0 until it is assigned as well. The same holds for every species group below.
    ''' </summary>
    Private _BovinTttc As Decimal
        
    ''' <summary>
    ''' Item counts are Int32, capped at 2,147,483,647, and default to 0. A group that was never
    ''' assigned therefore reads as all zeros, the same as one explicitly set to zero.
    ''' </summary>
    Private _BovinNombrePieces As Int32
        
    ''' <summary>
    ''' The Ovin group begins a separate set of backing fields, so changing any Bovin value leaves
    ''' these untouched, and the reverse also holds.
    ''' </summary>
    Private _OvinUbe As Decimal
        
    Private _OvinHT As Decimal
        
    Private _OvinTva As Decimal
        
    Private _OvinTtc As Decimal
        
    Private _OvinNombrePieces As Int32
        
    ''' <summary>
    ''' The Caprin fields are just as independent. Filling only Caprin leaves the Ovin and Bovin
    ''' groups at whatever they held before.
    ''' </summary>
    Private _CaprinUbe As Decimal
        
    Private _CaprinHT As Decimal
        
    Private _CaprinTva As Decimal
        
    Private _CaprinTtc As Decimal
        
    Private _CaprinNombrePieces As Int32
        
    ''' <summary>
    ''' The ForfaitOvicap group has the same five fields and behaves the same way: stored as
    ''' given, with no calculation.
    ''' </summary>
    Private _ForfaitOvicapUbe As Decimal
        
    ''' <summary>
    ''' Like every amount in this class, this field is a Decimal with no rounding, so 12.345 is
    ''' stored with all three decimal places.
    ''' </summary>
    Private _ForfaitOvicapHT As Decimal
        
    Private _ForfaitOvicapTva As Decimal
        
    Private _ForfaitOvicapTtc As Decimal
        
    Private _ForfaitOvicapNombrePieces As Int32
        
    ''' <summary>
    ''' These further references can each be set independently. Nothing here requires any
    ''' particular combination of the slip, detail, transfer and contribution links to be
    ''' filled.
    ''' </summary>
    Private _CodeBordereauAtmDetail As Int32
        
    ''' <summary>
    ''' CodeTransfertDetteAtm and CodeBordTransDetteAtmDetail are separate fields. Filling one fills
    ''' nothing else, so a caller that needs both must assign both.
    ''' </summary>
    Private _CodeTransfertDetteAtm As Int32
        
    Private _CodeComplCotisation As Int32
        
    ''' <summary>
    ''' The OvinCaprin fields coexist with the separate Ovin and Caprin groups. No rule here
    ''' makes them equal the sum of those two groups, or stops a caller from filling all three.
    ''' </summary>
    Private _OvinCaprinUbe As Decimal
        
    Private _OvinCaprinHT As Decimal
        
    Private _OvinCaprinTva As Decimal
        
    Private _OvinCaprinTtc As Decimal
        
    ''' <summary>
    ''' This count is independent of OvinNombrePieces and CaprinNombrePieces. A caller that sums
    ''' counts across all groups after filling the combined group and the separate ones would
    ''' include the same pieces under both.
    ''' </summary>
    Private _OvinCaprinNombrePieces As Int32
        
    ''' <summary>
    ''' The Equin and Volaille groups repeat the same five-field pattern, with the same defaults
    ''' and no cross-checks.
    ''' </summary>
    Private _EquinUbe As Decimal
        
    Private _EquinHT As Decimal
        
    Private _EquinTva As Decimal
        
    Private _EquinTtc As Decimal
        
    Private _EquinNombrePieces As Int32
        
    Private _VolailleUbe As Decimal
        
    Private _VolailleHT As Decimal
        
    Private _VolailleTva As Decimal
        
    Private _VolailleTtc As Decimal
        
    Private _VolailleNombrePieces As Int32
        
    ''' <summary>
    ''' This is the last reference field. Like the others it is an Int32 defaulting to 0, and its
    ''' setter stores the value with no checks.
    ''' </summary>
    Private _CodeBordTransDetteAtmDetail As Int32
        
    '*******************************************************************************
    Public Property IdBilanCvo () As Int32
        Get
            ' The getter returns the stored Int32 by value, so changing the number the caller
            ' received has no effect on this object.
            Return _IdBilanCvo
        End Get
        Set (ByVal value As Int32)
            ' The setter assigns with no range check and raises no event. The class implements no
            ' change-notification interface, so any view bound to it must be refreshed by the
            ' caller.
            _IdBilanCvo = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeFacture () As Int32
        Get
            Return _CodeFacture
        End Get
        Set (ByVal value As Int32)
            ' The setter writes only _CodeFacture. No other field is read or updated, so the order
            ' in which properties are assigned never changes the outcome.
            _CodeFacture = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeBordereau () As Int32
        Get
            Return _CodeBordereau
        End Get
        Set (ByVal value As Int32)
            _CodeBordereau = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeBordereauAtm () As Int32
        Get
            Return _CodeBordereauAtm
        End Get
        Set (ByVal value As Int32)
            ' Assigning the same number twice is harmless: the second write simply stores the same
            ' value again.
            _CodeBordereauAtm = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property BovinUbe () As Decimal
        Get
            Return _BovinUbe
        End Get
        Set (ByVal value As Decimal)
            ' Reads and writes of Decimal are not guaranteed atomic in .NET. Without outside
            ' locking, a thread reading BovinUbe while another thread runs this setter could see a
            ' partly written value.
            _BovinUbe = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property BovinHT () As Decimal
        Get
            Return _BovinHT
        End Get
        Set (ByVal value As Decimal)
            ' BovinHT is stored exactly as given. Assigning 99.999 keeps all three decimal places,
            ' because nothing here rounds to two.
            _BovinHT = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property BovinTva () As Decimal
        Get
            Return _BovinTva
        End Get
        Set (ByVal value As Decimal)
            ' This setter does not touch _BovinTttc, so a caller that changes BovinTva must also
            ' assign BovinTttc if the two are meant to stay consistent.
            _BovinTva = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property BovinTttc () As Decimal
        Get
            ' The getter returns the last value assigned through BovinTttc, or 0 if none was
            ' assigned. The name differs in spelling from the Ttc properties of the other groups,
            ' so code that builds property names from a prefix plus Ttc will not find it.
            Return _BovinTttc
        End Get
        Set (ByVal value As Decimal)
            _BovinTttc = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property BovinNombrePieces () As Int32
        Get
            Return _BovinNombrePieces
        End Get
        Set (ByVal value As Int32)
            ' Writes of Int32 are atomic, unlike the Decimal amounts. A count computed by the
            ' caller beyond 2,147,483,647 overflows before it reaches this setter; with Visual
            ' Basic's default integer checks that raises OverflowException.
            _BovinNombrePieces = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinUbe () As Decimal
        Get
            Return _OvinUbe
        End Get
        Set (ByVal value As Decimal)
            ' Each Ovin property reads and writes only its own backing field, so assigning OvinUbe
            ' before or after the Ovin amounts gives the same final state.
            _OvinUbe = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinHT () As Decimal
        Get
            Return _OvinHT
        End Get
        Set (ByVal value As Decimal)
            _OvinHT = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinTva () As Decimal
        Get
            Return _OvinTva
        End Get
        Set (ByVal value As Decimal)
            _OvinTva = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinTtc () As Decimal
        Get
            Return _OvinTtc
        End Get
        Set (ByVal value As Decimal)
            ' OvinTtc is not recalculated when OvinHT or OvinTva changes. It holds exactly the
            ' last value assigned here.
            _OvinTtc = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinNombrePieces () As Int32
        Get
            Return _OvinNombrePieces
        End Get
        Set (ByVal value As Int32)
            ' A negative count such as -3 is stored unchanged, since the setter does no
            ' validation.
            _OvinNombrePieces = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CaprinUbe () As Decimal
        Get
            Return _CaprinUbe
        End Get
        Set (ByVal value As Decimal)
            _CaprinUbe = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CaprinHT () As Decimal
        Get
            Return _CaprinHT
        End Get
        Set (ByVal value As Decimal)
            ' Decimal arithmetic done by callers stays exact within its 28 to 29 significant
            ' digits. If a sum exceeds about 7.9 × 10^28, the caller's code throws
            ' OverflowException before anything is stored here.
            _CaprinHT = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CaprinTva () As Decimal
        Get
            Return _CaprinTva
        End Get
        Set (ByVal value As Decimal)
            _CaprinTva = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CaprinTtc () As Decimal
        Get
            Return _CaprinTtc
        End Get
        Set (ByVal value As Decimal)
            ' Setting CaprinTtc leaves CaprinHT and CaprinTva as they were. Nothing here enforces
            ' that CaprinTtc equals their total.
            _CaprinTtc = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CaprinNombrePieces () As Int32
        Get
            Return _CaprinNombrePieces
        End Get
        Set (ByVal value As Int32)
            _CaprinNombrePieces = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property ForfaitOvicapUbe () As Decimal
        Get
            Return _ForfaitOvicapUbe
        End Get
        Set (ByVal value As Decimal)
            ' The ForfaitOvicap fields sit alongside the Ovin and Caprin groups. No property here
            ' reads any of them, so values can be set in any combination.
            _ForfaitOvicapUbe = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property ForfaitOvicapHT () As Decimal
        Get
            Return _ForfaitOvicapHT
        End Get
        Set (ByVal value As Decimal)
            _ForfaitOvicapHT = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property ForfaitOvicapTva () As Decimal
        Get
            Return _ForfaitOvicapTva
        End Get
        Set (ByVal value As Decimal)
            ' The setter stores the tax value alone, with no relation to ForfaitOvicapHT or to a
            ' rate.
            _ForfaitOvicapTva = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property ForfaitOvicapTtc () As Decimal
        Get
            Return _ForfaitOvicapTtc
        End Get
        Set (ByVal value As Decimal)
            _ForfaitOvicapTtc = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property ForfaitOvicapNombrePieces () As Int32
        Get
            Return _ForfaitOvicapNombrePieces
        End Get
        Set (ByVal value As Int32)
            ' This count is kept separately from every other NombrePieces field, with the same
            ' Int32 range and no checks.
            _ForfaitOvicapNombrePieces = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeBordereauAtmDetail () As Int32
        Get
            Return _CodeBordereauAtmDetail
        End Get
        Set (ByVal value As Int32)
            ' Zero is accepted here just as any other Int32. Since 0 is the default, assigning 0
            ' cannot be told apart from never assigning.
            _CodeBordereauAtmDetail = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeTransfertDetteAtm () As Int32
        Get
            Return _CodeTransfertDetteAtm
        End Get
        Set (ByVal value As Int32)
            _CodeTransfertDetteAtm = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeComplCotisation () As Int32
        Get
            Return _CodeComplCotisation
        End Get
        Set (ByVal value As Int32)
            ' Setting CodeComplCotisation affects no other reference, amount or count in the
            ' object.
            _CodeComplCotisation = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinCaprinUbe () As Decimal
        Get
            Return _OvinCaprinUbe
        End Get
        Set (ByVal value As Decimal)
            _OvinCaprinUbe = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinCaprinHT () As Decimal
        Get
            Return _OvinCaprinHT
        End Get
        Set (ByVal value As Decimal)
            ' OvinCaprinHT is independent of OvinHT and CaprinHT. For example, OvinHT 10 and
            ' CaprinHT 5 can sit next to OvinCaprinHT 0 or 40.
            _OvinCaprinHT = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinCaprinTva () As Decimal
        Get
            Return _OvinCaprinTva
        End Get
        Set (ByVal value As Decimal)
            _OvinCaprinTva = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinCaprinTtc () As Decimal
        Get
            Return _OvinCaprinTtc
        End Get
        Set (ByVal value As Decimal)
            _OvinCaprinTtc = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property OvinCaprinNombrePieces () As Int32
        Get
            Return _OvinCaprinNombrePieces
        End Get
        Set (ByVal value As Int32)
            ' The combined count is stored as given, even if it differs from OvinNombrePieces plus
            ' CaprinNombrePieces.
            _OvinCaprinNombrePieces = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property EquinUbe () As Decimal
        Get
            Return _EquinUbe
        End Get
        Set (ByVal value As Decimal)
            _EquinUbe = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property EquinHT () As Decimal
        Get
            Return _EquinHT
        End Get
        Set (ByVal value As Decimal)
            ' Like every other HT setter, this one stores only _EquinHT; the matching Tva and Ttc
            ' fields keep their previous values.
            _EquinHT = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property EquinTva () As Decimal
        Get
            Return _EquinTva
        End Get
        Set (ByVal value As Decimal)
            _EquinTva = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property EquinTtc () As Decimal
        Get
            Return _EquinTtc
        End Get
        Set (ByVal value As Decimal)
            ' EquinTtc changes only through this setter, so reading it after updating EquinHT may
            ' return an older figure.
            _EquinTtc = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property EquinNombrePieces () As Int32
        Get
            Return _EquinNombrePieces
        End Get
        Set (ByVal value As Int32)
            _EquinNombrePieces = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property VolailleUbe () As Decimal
        Get
            Return _VolailleUbe
        End Get
        Set (ByVal value As Decimal)
            ' The Volaille group has the same shape as the others. Each of its five properties is
            ' a plain read and write of its own field.
            _VolailleUbe = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property VolailleHT () As Decimal
        Get
            Return _VolailleHT
        End Get
        Set (ByVal value As Decimal)
            _VolailleHT = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property VolailleTva () As Decimal
        Get
            Return _VolailleTva
        End Get
        Set (ByVal value As Decimal)
            ' No rate check happens here, so a VolailleTva larger than VolailleHT is stored just
            ' the same.
            _VolailleTva = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property VolailleTtc () As Decimal
        Get
            Return _VolailleTtc
        End Get
        Set (ByVal value As Decimal)
            _VolailleTtc = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property VolailleNombrePieces () As Int32
        Get
            Return _VolailleNombrePieces
        End Get
        Set (ByVal value As Int32)
            ' Getters and setters here are symmetric. Whatever Int32 is assigned is exactly what
            ' the getter returns until the next assignment.
            _VolailleNombrePieces = value
        End Set
    End Property
        
    '*******************************************************************************
    Public Property CodeBordTransDetteAtmDetail () As Int32
        Get
            Return _CodeBordTransDetteAtmDetail
        End Get
        Set (ByVal value As Int32)
            ' The class overrides neither Equals nor GetHashCode, so two BilanCvo objects with
            ' equal values in every property still compare unequal, because comparison uses object
            ' identity.
            _CodeBordTransDetteAtmDetail = value
        End Set
    End Property
        
End Class
