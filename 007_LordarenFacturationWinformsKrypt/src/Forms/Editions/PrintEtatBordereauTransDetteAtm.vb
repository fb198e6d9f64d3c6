' Shows the print form for a BordereauTransDetteAtm. The constructor checks and stores the entity
' and builds the edition label from its organisme, order number and accounting year.
' InitializeEtat builds a BordereauTransDetteAtmEtat from the entity, printer, copy count and
' cover-page-only setting.
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Objets
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Editions
Imports GallaTor.Extensions

Namespace Forms.Editions

    ''' <summary>
    ''' Formulaire d'édition du bordereau
    ''' </summary>
    Public NotInheritable Class PrintEtatBordereauTransDetteAtm
        Inherits BasePrintEtat

        Private ReadOnly _Entity As BordereauTransDetteAtm

        Protected Overrides Function InitializeEtat() As BaseEtat
            Return New BordereauTransDetteAtmEtat(_Entity, Me.Imprimante, NombreCopies, UniquementPageGarde)
        End Function

        Public Sub New(entity As BordereauTransDetteAtm, ByVal titreFenetre As String)
            MyBase.New(titreFenetre, False, True, ModeTraitementEtat.Edition)
            ' MyBase.New must run first, so a null entity is rejected only after base
            ' construction.
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            _Entity = entity
            LibelleEdition = entity.Organisme.LibelleCourt & " - Bordereau transfert C.V.O à l'A.T.M n°" & entity.NumeroOrdre.ToNumberFixedString(3) & " - Année " & entity.AnneeComptable.Notation4Chiffres
        End Sub

    End Class
End Namespace
