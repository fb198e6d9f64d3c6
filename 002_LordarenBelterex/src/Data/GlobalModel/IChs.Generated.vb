Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  ''' <summary>
  ''' Farm record with one Boolean per membership, production type and species group. The flags are
  ''' independent properties, so any combination can be set. DateFin and DateCrea are value-type
  ''' Dates and cannot be Nothing.
  ''' </summary>
  Public Interface IChs

    ''' <summary>
    ''' PaysCheptel and Cheptel are Strings with no length, format or non-Nothing rule in the
    ''' interface, so each implementation decides whether Nothing or an empty value is accepted.
    ''' </summary>
    Property PaysCheptel() As String
    Property Cheptel() As String
    Property AdhCcbv() As Boolean
    Property AdhFil() As Boolean
    Property AdhCia() As Boolean
    Property AdhGds() As Boolean
    Property AtelEngr() As Boolean
    Property ProdComm() As Boolean
    Property ProdEmb() As Boolean
    Property GenVia() As Boolean
    Property GenLai() As Boolean
    Property ProdRepro() As Boolean
    Property NaisEngr() As Boolean
    Property VacLai() As Boolean
    Property VeauSSMer() As Boolean
    Property VeauSev() As Boolean
    ''' <summary>
    ''' Upra1 is a String placed among Boolean flags, so unlike its neighbours it can be Nothing
    ''' instead of only True or False.
    ''' </summary>
    Property Upra1() As String
    Property RespIden() As Boolean
    Property CaprinLai() As Boolean
    Property CaprinVia() As Boolean
    Property Chevaux() As Boolean
    Property AviCuni() As Boolean
    Property Apicult() As Boolean
    Property Piscicult() As Boolean
    Property DateFin() As Date
    Property DateCrea() As Date
    Property FlagueDab() As Boolean
    Property Habilit() As Boolean
    Property AdhCL() As Boolean
    ''' <summary>
    ''' NumComp is an Integer with no declared range, so zero and negative values fit the type.
    ''' </summary>
    Property NumComp() As Integer
    Property OvinLai() As Boolean
    Property OvinVia() As Boolean
    Property PorcEngr() As Boolean
    Property PorcNaisEng() As Boolean
    Property PorcNais() As Boolean
    Property VeauBouc() As Boolean
    Property NaisBrout() As Boolean
    ''' <summary>
    ''' These String properties hold text as given, with no numeric conversion or check in the
    ''' interface.
    ''' </summary>
    Property NumVeto() As String
    Property Agenthabit() As String
    Property AgentVisite() As String
    Property Clerib() As String
    Property Banque() As String
    Property Guichet() As String
    Property NoCompte() As String
    ''' <summary>
    ''' These two folio counters are Integer, unlike the Short page and folio counts in IEdi.
    ''' </summary>
    Property DerNumFolEdi() As Integer
    Property DerNumFolSai() As Integer
    ''' <summary>
    ''' Like DateFin, these Dates are value types, so an implementation whose backing field is never
    ''' assigned returns Date.MinValue.
    ''' </summary>
    Property DateAniLivBov() As Date
    Property DateDerEdiLivBov() As Date
    ''' <summary>
    ''' Nothing in the interface ties CodEdiRecap to TypeRecap, so TypeRecap can hold a value while
    ''' CodEdiRecap is False.
    ''' </summary>
    Property CodEdiRecap() As Boolean
    Property TypeRecap() As String
    Property DateAniListe() As Date
    Property DateDerEdiListe() As Date
    Property IndMarq() As String
    ''' <summary>
    ''' LambX and LambY are Strings, so a reader must parse them before doing any arithmetic.
    ''' </summary>
    Property LambX() As String
    Property LambY() As String
    Property LambRef() As String
    Property TypExp() As String
    Property GrpV() As String
    Property MdpNet() As String
    Property BovPens() As Boolean
    Property CodeInsee() As String
    ''' <summary>
    ''' The Groupe flags are separate from flags such as Chevaux or OvinLai, and setting one changes
    ''' none of the others.
    ''' </summary>
    Property GroupeBovins() As Boolean
    Property GroupeOvins() As Boolean
    Property GroupeCaprins() As Boolean
    Property GroupePorcins() As Boolean
    Property GroupeVolailleLapin() As Boolean
    Property GroupePisciculture() As Boolean
    Property GroupeApiculture() As Boolean
    Property GroupeEquins() As Boolean
    Property AdhHcp() As Boolean
    Property Categorie() As String
    Property DateContratDet() As Date
    Property HabilR2() As Boolean
    Property Electro() As String
    Property DateContratCpb() As Date


  End Interface
End Namespace
