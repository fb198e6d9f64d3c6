' Contract for items whose CVO can be withdrawn and whose CVO debt can move to a
' BordereauTransDetteAtm. It exposes the withdrawal state and date, display labels, the target
' bordereau and its code, transfer and undo methods, and the campaign year.
Imports GallaTor.Objets.References
Namespace Objets
    Public Interface ITransfertDetteCvo
        ReadOnly Property HasCvoRetiree As Boolean
        ReadOnly Property DateCvoRetiree As Date
        ReadOnly Property LibelleInfoCvoRetiree As String
        ReadOnly Property LibelleInfoMontantCvoRetiree As String
        ReadOnly Property HasDetteCvoTransfereAtm As Boolean
        ReadOnly Property LibelleInfoTransfertDetteAtm As String
        ReadOnly Property CodeBordereauTransDetteAtm As Integer
        ReadOnly Property BordereauTransDetteAtm As BordereauTransDetteAtm
        Function TransfererDetteCvoAtm(bord As BordereauTransDetteAtm) As Boolean
        Function OterTransfertDetteCvoAtm() As Boolean
        ReadOnly Property Campagne As Annee
    End Interface
End Namespace
