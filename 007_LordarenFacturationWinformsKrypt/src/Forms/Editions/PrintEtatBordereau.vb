' Shows the print form for a Bordereau. The constructor checks and stores the entity and builds
' the edition label from its organisme, order number and accounting year. InitializeEtat turns the
' stored entity into a BordereauEtat using the base form's printer, copy count and cover-page-only
' setting.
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
    Public NotInheritable Class PrintEtatBordereau
        Inherits BasePrintEtat

        Private ReadOnly _Entity As Bordereau

        Protected Overrides Function InitializeEtat() As BaseEtat
            Return New BordereauEtat(_Entity, Me.Imprimante, NombreCopies, String.Empty, UniquementPageGarde)
        End Function

        Public Sub New(entity As Bordereau, ByVal titreFenetre As String)
            MyBase.New(titreFenetre, False, True, ModeTraitementEtat.Edition)
            ' MyBase.New must run first, so a null entity is rejected only after base
            ' construction.
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            _Entity = entity
            LibelleEdition = entity.Organisme.LibelleCourt & " - Bordereau n°" & entity.NumeroOrdre.ToNumberFixedString(3) & " - Année " & entity.AnneeComptable.Notation4Chiffres
        End Sub

    End Class
End Namespace
