' Carries one record as a flat set of auto-implemented read/write properties fulfilling IChs, with
' no constructor, validation or computed members, so every value is whatever the last caller
' assigned. Most members are independent Boolean flags, and the rest are strings, integers and
' dates. Because no property depends on another, the fields can be populated in any order, and
' consumers coded against IChs can receive this class or any other implementation.
Namespace Lordaren.Belterex.Data.GlobalModel
Public Class Chs
    Implements IChs

    Public Property PaysCheptel As String Implements IChs.PaysCheptel

    Public Property Cheptel As String Implements IChs.Cheptel

    ''' <summary>
    ''' Boolean flags like this one default to False, so a freshly created instance reads as every
    ''' flag unset until a caller assigns True.
    ''' </summary>
    Public Property AdhCcbv As Boolean Implements IChs.AdhCcbv

    Public Property AdhFil As Boolean Implements IChs.AdhFil

    Public Property AdhCia As Boolean Implements IChs.AdhCia

    Public Property AdhGds As Boolean Implements IChs.AdhGds

    Public Property AtelEngr As Boolean Implements IChs.AtelEngr

    Public Property ProdComm As Boolean Implements IChs.ProdComm

    Public Property ProdEmb As Boolean Implements IChs.ProdEmb

    Public Property GenVia As Boolean Implements IChs.GenVia

    Public Property GenLai As Boolean Implements IChs.GenLai

    Public Property ProdRepro As Boolean Implements IChs.ProdRepro

    Public Property NaisEngr As Boolean Implements IChs.NaisEngr

    Public Property VacLai As Boolean Implements IChs.VacLai

    Public Property VeauSSMer As Boolean Implements IChs.VeauSSMer

    Public Property VeauSev As Boolean Implements IChs.VeauSev

    Public Property Upra1 As String Implements IChs.Upra1

    Public Property RespIden As Boolean Implements IChs.RespIden

    Public Property CaprinLai As Boolean Implements IChs.CaprinLai

    Public Property CaprinVia As Boolean Implements IChs.CaprinVia

    Public Property Chevaux As Boolean Implements IChs.Chevaux

    Public Property AviCuni As Boolean Implements IChs.AviCuni

    Public Property Apicult As Boolean Implements IChs.Apicult

    Public Property Piscicult As Boolean Implements IChs.Piscicult

    ''' <summary>
    ''' DateFin and DateCrea are not checked against each other, so an end earlier than the creation
    ''' is stored as given, and an unassigned one stays Date.MinValue.
    ''' </summary>
    Public Property DateFin As Date Implements IChs.DateFin

    Public Property DateCrea As Date Implements IChs.DateCrea

    Public Property FlagueDab As Boolean Implements IChs.FlagueDab

    Public Property Habilit As Boolean Implements IChs.Habilit

    Public Property AdhCL As Boolean Implements IChs.AdhCL

    ''' <summary>
    ''' Integer members such as NumComp start at 0, which cannot be told apart from an explicit
    ''' zero.
    ''' </summary>
    Public Property NumComp As Integer Implements IChs.NumComp

    Public Property OvinLai As Boolean Implements IChs.OvinLai

    Public Property OvinVia As Boolean Implements IChs.OvinVia

    Public Property PorcEngr As Boolean Implements IChs.PorcEngr

    Public Property PorcNaisEng As Boolean Implements IChs.PorcNaisEng

    Public Property PorcNais As Boolean Implements IChs.PorcNais

    Public Property VeauBouc As Boolean Implements IChs.VeauBouc

    Public Property NaisBrout As Boolean Implements IChs.NaisBrout

    Public Property NumVeto As String Implements IChs.NumVeto

    Public Property Agenthabit As String Implements IChs.Agenthabit

    Public Property AgentVisite As String Implements IChs.AgentVisite

    Public Property Clerib As String Implements IChs.Clerib

    Public Property Banque As String Implements IChs.Banque

    Public Property Guichet As String Implements IChs.Guichet

    Public Property NoCompte As String Implements IChs.NoCompte

    ''' <summary>
    ''' DerNumFolEdi and DerNumFolSai are plain values here, and nothing in this class increments or
    ''' compares them, so any sequencing must be done by the caller.
    ''' </summary>
    Public Property DerNumFolEdi As Integer Implements IChs.DerNumFolEdi

    Public Property DerNumFolSai As Integer Implements IChs.DerNumFolSai

    Public Property DateAniLivBov As Date Implements IChs.DateAniLivBov

    Public Property DateDerEdiLivBov As Date Implements IChs.DateDerEdiLivBov

    Public Property CodEdiRecap As Boolean Implements IChs.CodEdiRecap

    Public Property TypeRecap As String Implements IChs.TypeRecap

    Public Property DateAniListe As Date Implements IChs.DateAniListe

    Public Property DateDerEdiListe As Date Implements IChs.DateDerEdiListe

    Public Property IndMarq As String Implements IChs.IndMarq

    ''' <summary>
    ''' LambX, LambY and LambRef are kept as strings, so no numeric parsing or range check happens
    ''' on assignment, and consumers must convert them themselves.
    ''' </summary>
    Public Property LambX As String Implements IChs.LambX

    Public Property LambY As String Implements IChs.LambY

    Public Property LambRef As String Implements IChs.LambRef

    Public Property TypExp As String Implements IChs.TypExp

    Public Property GrpV As String Implements IChs.GrpV

    ''' <summary>
    ''' MdpNet is an ordinary String property, stored and returned exactly as assigned.
    ''' </summary>
    Public Property MdpNet As String Implements IChs.MdpNet

    Public Property BovPens As Boolean Implements IChs.BovPens

    Public Property CodeInsee As String Implements IChs.CodeInsee

    ''' <summary>
    ''' The Groupe flags are stored separately from the similarly themed flags above, such as
    ''' CaprinLai or OvinVia, and setting one does not update the other.
    ''' </summary>
    Public Property GroupeBovins As Boolean Implements IChs.GroupeBovins

    Public Property GroupeOvins As Boolean Implements IChs.GroupeOvins

    Public Property GroupeCaprins As Boolean Implements IChs.GroupeCaprins

    Public Property GroupePorcins As Boolean Implements IChs.GroupePorcins

    Public Property GroupeVolailleLapin As Boolean Implements IChs.GroupeVolailleLapin

    Public Property GroupePisciculture As Boolean Implements IChs.GroupePisciculture

    Public Property GroupeApiculture As Boolean Implements IChs.GroupeApiculture

    Public Property GroupeEquins As Boolean Implements IChs.GroupeEquins

    Public Property AdhHcp As Boolean Implements IChs.AdhHcp

    Public Property Categorie As String Implements IChs.Categorie

    Public Property DateContratDet As Date Implements IChs.DateContratDet

    Public Property HabilR2 As Boolean Implements IChs.HabilR2

    Public Property Electro As String Implements IChs.Electro

    ''' <summary>
    ''' Like DateContratDet, this Date starts at Date.MinValue when never assigned.
    ''' </summary>
    Public Property DateContratCpb As Date Implements IChs.DateContratCpb

End Class
End Namespace
