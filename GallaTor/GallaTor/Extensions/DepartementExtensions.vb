Imports System.Runtime.CompilerServices
Imports GallaTor.Objets.References

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on <see cref="Departement"/>.
	''' </summary>
	Public Module DepartementExtensions

		''' <summary>
		''' The label of a department as the department lists show it: the names the selectors use
		''' for 67, 68 and the grouped values, the two-digit number for any other department.
		''' </summary>
		<Extension>
		Public Function ToDepartementString(ByVal dept As Departement) As String
			Select Case dept
				Case Departement.None : Return String.Empty
				Case Departement.DalteRio : Return "DalteRio"
				Case Departement.HautRhin : Return "Haut-Rhin"
				Case Departement.Quarelia : Return "- QUARELIA - "
				Case Departement.ToutDepart : Return "- Tout départ. - "
				Case Departement.AllRegions : Return "- Toutes régions - "
				Case Else : Return CInt(dept).ToString("00", Globalization.CultureInfo.InvariantCulture)
			End Select
		End Function

		''' <summary>
		''' The number of a department written with two digits at least ("67", "05").
		''' </summary>
		<Extension>
		Public Function ToNumberString(ByVal dept As Departement) As String
			Return CInt(dept).ToString("00", Globalization.CultureInfo.InvariantCulture)
		End Function

	End Module

End Namespace
