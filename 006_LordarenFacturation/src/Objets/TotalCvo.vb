' Accumulates CVO amounts per species category from any number of ITotauxCvo sources. It exposes
' the running totals through that same interface, so a TotalCvo can itself be passed to another
' one's AddCvo. Callers feed it one element at a time with AddCvo. The read-only properties then
' report each category, a grand total, a count of categories holding pieces, and a dictionary of
' the categories that have a value. All state lives in the eight MontantCvo fields and the HasCvo
' flag, and only AddCvo changes them.
Imports Lordaren.Facturation.Objets

Namespace Objets
    Friend NotInheritable Class TotalCvo
        Implements ITotauxCvo
        ''' <summary>
        ''' Starts False and becomes True the first time an element reporting HasCvo is added;
        ''' nothing sets it back to False.
        ''' </summary>
        Private _HasCvo As Boolean = False
        Private _Bovin As New MontantCvo
        Private _ForfaitBovin As New MontantCvo
        Private _Ovin As New MontantCvo
        Private _Caprin As New MontantCvo
        Private _ForfaitOC As New MontantCvo
        Private _OvinCaprin As New MontantCvo
        Private _Equin As New MontantCvo
        Private _Volaille As New MontantCvo
        Public ReadOnly Property HasCvo As Boolean Implements ITotauxCvo.HasCvo
            Get
                Return _HasCvo
            End Get
        End Property
        Public ReadOnly Property CvoBovin As MontantCvo Implements ITotauxCvo.CvoBovin
            Get
                Return _Bovin
            End Get
        End Property
        Public ReadOnly Property CvoForfaitBovin As MontantCvo Implements ITotauxCvo.CvoForfaitBovin
            Get
                Return _ForfaitBovin
            End Get
        End Property
        Public ReadOnly Property CvoOvin As MontantCvo Implements ITotauxCvo.CvoOvin
            Get
                Return _Ovin
            End Get
        End Property
        Public ReadOnly Property CvoCaprin As MontantCvo Implements ITotauxCvo.CvoCaprin
            Get
                Return _Caprin
            End Get
        End Property
        Public ReadOnly Property CvoOvinCaprin As MontantCvo Implements ITotauxCvo.CvoOvinCaprin
            Get
                Return _OvinCaprin
            End Get
        End Property
        Public ReadOnly Property CvoForfaitOC As MontantCvo Implements ITotauxCvo.CvoForfaitOC
            Get
                Return _ForfaitOC
            End Get
        End Property
        Public ReadOnly Property CvoEquin As MontantCvo Implements ITotauxCvo.CvoEquin
            Get
                Return _Equin
            End Get
        End Property
        Public ReadOnly Property CvoVolaille As MontantCvo Implements ITotauxCvo.CvoVolaille
            Get
                Return _Volaille
            End Get
        End Property
        ''' <summary>
        ''' Sums six of the eight categories: _Ovin and _Caprin are left out, while _OvinCaprin is
        ''' included.
        ''' </summary>
        Public ReadOnly Property CvoTotal As MontantCvo Implements ITotauxCvo.CvoTotal
            Get
                Return _Bovin +
                       _ForfaitBovin +
                       _OvinCaprin +
                       _ForfaitOC +
                       _Equin +
                       _Volaille
            End Get
        End Property
        ''' <summary>
        ''' Counts the same six categories that CvoTotal sums, adding one for each whose
        ''' NombrePieces is above zero, so the result runs from 0 to 6; for example, pieces only in
        ''' bovine and poultry give 2.
        ''' </summary>
        Public ReadOnly Property CvoNombreEspeces As Integer Implements ITotauxCvo.CvoNombreEspeces
            Get
                Dim Nb As Integer = 0
                If CvoBovin.NombrePieces > 0 Then Nb += 1
                If CvoForfaitBovin.NombrePieces > 0 Then Nb += 1
                If CvoOvinCaprin.NombrePieces > 0 Then Nb += 1
                If CvoForfaitOC.NombrePieces > 0 Then Nb += 1
                If CvoEquin.NombrePieces > 0 Then Nb += 1
                If CvoVolaille.NombrePieces > 0 Then Nb += 1
                Return Nb
            End Get
        End Property
        ''' <summary>
        ''' Builds a new dictionary on every read, covering all eight categories including _Ovin and
        ''' _Caprin. Each category is added under its short code only when its HasValue is true, so
        ''' an empty total gives an empty dictionary.
        ''' </summary>
        Public ReadOnly Property EspeceDictionary As EspeceCvoDictionary Implements ITotauxCvo.EspeceDictionary
            Get
                Dim Dico As New EspeceCvoDictionary
                If _Bovin.HasValue Then Dico.Add("B", _Bovin)
                If _ForfaitBovin.HasValue Then Dico.Add("BF", _ForfaitBovin)
                If _Ovin.HasValue Then Dico.Add("O", _Ovin)
                If _Caprin.HasValue Then Dico.Add("C", _Caprin)
                If _OvinCaprin.HasValue Then Dico.Add("Z", _OvinCaprin)
                If _ForfaitOC.HasValue Then Dico.Add("ZF", _ForfaitOC)
                If _Equin.HasValue Then Dico.Add("Q", _Equin)
                If _Volaille.HasValue Then Dico.Add("V", _Volaille)
                Return Dico
            End Get
        End Property
        ''' <summary>
        ''' Elements without CVO are ignored entirely. Otherwise each category is added to its
        ''' running total. When enablePiecesCount is False, any category whose incoming piece count
        ''' is positive has its total piece count reset to 1, so it records presence rather than a
        ''' sum.
        ''' </summary>
        Public Sub AddCvo(elt As ITotauxCvo, enablePiecesCount As Boolean)
            If elt.HasCvo Then
                With elt
                    _HasCvo = .HasCvo
                    ' Example: with piece counting disabled, adding an element with 3 bovine
                    ' pieces to a total of 1 first gives 4, then SetNombrePieces brings it back to
                    ' 1; an element with 0 pieces leaves the summed count unchanged.
                    _Bovin += .CvoBovin : If Not enablePiecesCount AndAlso elt.CvoBovin.NombrePieces > 0 Then _Bovin.SetNombrePieces(1)
                    _ForfaitBovin += .CvoForfaitBovin : If Not enablePiecesCount AndAlso elt.CvoForfaitBovin.NombrePieces > 0 Then _ForfaitBovin.SetNombrePieces(1)
                    _Ovin += .CvoOvin : If Not enablePiecesCount AndAlso elt.CvoOvin.NombrePieces > 0 Then _Ovin.SetNombrePieces(1)
                    _Caprin += .CvoCaprin : If Not enablePiecesCount AndAlso elt.CvoCaprin.NombrePieces > 0 Then _Caprin.SetNombrePieces(1)
                    ' The condition tests the element's separate ovine and caprine piece counts,
                    ' not its combined category, so the reset happens when either of those has
                    ' pieces.
                    _OvinCaprin += .CvoOvinCaprin : If Not enablePiecesCount AndAlso elt.CvoOvin.NombrePieces + elt.CvoCaprin.NombrePieces > 0 Then _OvinCaprin.SetNombrePieces(1)
                    _ForfaitOC += .CvoForfaitOC : If Not enablePiecesCount AndAlso elt.CvoForfaitOC.NombrePieces > 0 Then _ForfaitOC.SetNombrePieces(1)
                    _Equin += .CvoEquin : If Not enablePiecesCount AndAlso elt.CvoEquin.NombrePieces > 0 Then _Equin.SetNombrePieces(1)
                    _Volaille += .CvoVolaille : If Not enablePiecesCount AndAlso elt.CvoVolaille.NombrePieces > 0 Then _Volaille.SetNombrePieces(1)
                End With
            End If
        End Sub
    End Class
End Namespace
