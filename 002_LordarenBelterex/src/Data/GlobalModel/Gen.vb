' Holds one record as auto-implemented properties that satisfy IGen, with no validation,
' conversion or logic of its own. Callers fill and read it through the interface. No property is
' computed from or checked against another, so any consistency between them must come from the
' code that populates the object.
Namespace Lordaren.Belterex.Data.GlobalModel
	Public Class Gen
        Implements IGen

        Public Property CTranspl As String Implements IGen.CTranspl
        ''' <summary>
        ''' TDNaiss is a non-nullable DateTime, so when unset it reads as DateTime.MinValue rather
        ''' than Nothing, and an unset value cannot be told apart from an explicit MinValue.
        ''' </summary>
        Public Property TDNaiss As DateTime Implements IGen.TDNaiss
        Public Property CAvort As String Implements IGen.CAvort
        Public Property CondVel As String Implements IGen.CondVel
        Public Property CJume As String Implements IGen.CJume
        ''' <summary>
        ''' PoidNais is a Short, so it holds only -32768 through 32767 and defaults to 0, which is
        ''' indistinguishable from a stored zero.
        ''' </summary>
        Public Property PoidNais As Short Implements IGen.PoidNais
		''' <summary>
		''' CodRacInit1 with PdsRacInit1 and CodRacInit2 with PdsRacInit2 form two parallel
		''' string-and-Short pairs, and the class does not require both members of a pair to be set
		''' together.
		''' </summary>
		Public Property CodRacInit1 As String Implements IGen.CodRacInit1
        Public Property PdsRacInit1 As Short Implements IGen.PdsRacInit1

        Public Property CodRacInit2 As String Implements IGen.CodRacInit2
        Public Property PdsRacInit2 As Short Implements IGen.PdsRacInit2

		Public Property NomMerePor As String Implements IGen.NomMerePor
		Public Property NomMere As String Implements IGen.NomMere
		Public Property NomPere As String Implements IGen.NomPere
		''' <summary>
		''' Each CP-prefixed string sits beside a same-named string without the prefix (CPNumMere
		''' with NumMere, CPBovin with Bovin, CPGpm with NumGpm, and so on); they are stored
		''' separately and never combined here.
		''' </summary>
		Public Property CPNumMerePor As String Implements IGen.CPNumMerePor
		Public Property NumMerePor As String Implements IGen.NumMerePor
		Public Property CPNumMere As String Implements IGen.CPNumMere
		Public Property NumMere As String Implements IGen.NumMere
		Public Property CPNumPere As String Implements IGen.CPNumPere
		Public Property NumPere As String Implements IGen.NumPere
		Public Property CPBovin As String Implements IGen.CPBovin
		Public Property Bovin As String Implements IGen.Bovin
		Public Property RacMerePor As String Implements IGen.RacMerePor

		''' <summary>
		''' RangVel is a Short that defaults to 0 when never assigned.
		''' </summary>
		Public Property RangVel As Short Implements IGen.RangVel

		Public Property Race As String Implements IGen.Race
		Public Property Sexe As String Implements IGen.Sexe
		Public Property CPNaisseur As String Implements IGen.CPNaisseur
		Public Property Naisseur As String Implements IGen.Naisseur
		Public Property IndEcbCert As String Implements IGen.IndEcbCert
		Public Property CodOrga As String Implements IGen.CodOrga
		Public Property CPGpm As String Implements IGen.CPGpm
		Public Property NumGpm As String Implements IGen.NumGpm
		Public Property NomGpm As String Implements IGen.NomGpm
		Public Property IndicateurTypeFiliation As String Implements IGen.IndicateurTypeFiliation
		Public Property RacPere As String Implements IGen.RacPere
        Public Property Nom As String Implements IGen.Nom
    End Class
End Namespace
