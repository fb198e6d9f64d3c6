Imports GallaTor.Objets.Core

Namespace Objets
    ''' <summary>
    ''' Elément (cotisation) dont la dette C.V.O peut être transférée à l'ATM par un bordereau de
    ''' transfert de dette.
    ''' </summary>
    Public Interface IElementTransfertDetteAtm
        Inherits IUpdatableDataEntity

        ''' <summary>
        ''' Kind of piece, typed by the CVO balance enumeration; the label, date and piece label
        ''' below describe that same piece.
        ''' </summary>
        ReadOnly Property TypePiece As TypeBilanCvo
        ReadOnly Property LibelleTypePiece As String
        ReadOnly Property DatePiece As Date
        ReadOnly Property LibellePiece As String
        ReadOnly Property HasCvo As Boolean
        ''' <summary>
        ''' Each CVO amount is exposed as its own MontantCvo, with ovine and caprine available
        ''' separately and combined.
        ''' </summary>
        ReadOnly Property CvoBovin As MontantCvo
        ReadOnly Property CvoForfaitBovin As MontantCvo
        ReadOnly Property CvoOvin As MontantCvo
        ReadOnly Property CvoCaprin As MontantCvo
        ReadOnly Property CvoOvinCaprin As MontantCvo
        ReadOnly Property HasDetteCvoTransfereAtm As Boolean
        ReadOnly Property LibelleInfoTransfertDetteAtm As String
        ReadOnly Property CodeBordereauTransDetteAtm As Integer
        ReadOnly Property BordereauTransDetteAtm As BordereauTransDetteAtm
        ''' <summary>
        ''' Takes the transfer slip to attach the CVO debt to; like the two functions after it, it
        ''' returns a Boolean outcome instead of throwing.
        ''' </summary>
        Function TransfererDetteCvoAtm(ByVal bord As BordereauTransDetteAtm) As Boolean
        Function OterTransfertDetteCvoAtm() As Boolean
        Function CreateCotisationPourTransfertAtm() As Boolean

    End Interface
End Namespace
