Namespace Facturation.Objets.Extractions

  ''' <summary>
  ''' Convertisseur des types de subventions FAM.
  ''' </summary>
  Public NotInheritable Class TypeSubventionFamConverter

    ''' <summary>
    ''' The constructor is private because the class only exposes shared members.
    ''' </summary>
    Private Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Retourne le libellé du type de subvention FAM.
    ''' </summary>
    Public Shared Function ToLibelle(ByVal subv As TypeSubventionFam) As String
      ' Enum values outside the listed members, such as an integer cast to TypeSubventionFam,
      ' return the "## ERROR ##" marker instead of throwing.
      Select Case subv
        Case TypeSubventionFam.Aucun
          Return "Pas de subvention"
        Case TypeSubventionFam.Plaine
          Return "Subv. FAM (Plaine)"
        Case TypeSubventionFam.Montagne
          Return "Subv. FAM (Montagne)"
        Case TypeSubventionFam.PlaineMontagne
          Return "Subv. FAM (Plaine + Montagne)"
        Case TypeSubventionFam.NonDefini
          Return "Non défini"
        Case Else
          Return "## ERROR ##"
      End Select
    End Function

  End Class

End Namespace
