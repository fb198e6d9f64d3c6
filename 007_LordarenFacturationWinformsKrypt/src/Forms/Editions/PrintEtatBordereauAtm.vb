' Shows the print form for a BordereauAtm. The constructor gives the base form a combo of models
' labelled "Modèle", then checks and stores the entity and builds the edition label.
' InitializeEtat builds a BordereauAtmEtat from the entity, printer, copy count and
' cover-page-only setting, plus the ModeleBordereauAtm selected in that combo.
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Objets
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Editions
Imports GallaTor.Extensions
Imports GallaTor.UI.Specialized

Namespace Forms.Editions

    ''' <summary>
    ''' Formulaire d'édition du bordereau de reversement de l'ATM.
    ''' </summary>
    Public NotInheritable Class PrintEtatBordereauAtm
        Inherits BasePrintEtat

        Private ReadOnly _Entity As BordereauAtm

        Protected Overrides Function InitializeEtat() As BaseEtat
            ' The model is read when the report is built, so the user's last combo choice is the
            ' one used.
            Return New BordereauAtmEtat(_Entity, Me.Imprimante, NombreCopies, Me.GiveComboCurrentModel(Of ModeleBordereauAtm)(), UniquementPageGarde)
        End Function

        Public Sub New(entity As BordereauAtm, ByVal titreFenetre As String, comboElements As StringComboItemCollection)
            MyBase.New(titreFenetre, False, True, ModeTraitementEtat.Edition, comboElements, "Modèle")
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            _Entity = entity
            LibelleEdition = entity.Organisme.LibelleCourt & " - Bordereau reversement A.T.M n°" & entity.NumeroOrdre.ToNumberFixedString(3) & " - Année " & entity.AnneeComptable.Notation4Chiffres
        End Sub

    End Class
End Namespace
