Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Imports Lordaren.InterServices.Objets

Namespace Editions
    Public MustInherit Class BaseMultiDepartementWordDocument(Of TEntity As BaseEntity)
        Inherits LordarenWordDocument(Of TEntity)

        Protected Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub


        ''' <summary>
        ''' Détermine le departement d'appartenance du tiers
        ''' </summary>
        ''' <param name="ti">Tiers à evaluer</param>
        ''' <returns>Departement="67" ou "68"</returns>
        Protected Function DetermineDepartementAppartenance(ti As Tiers) As Departement
            If ti Is Nothing Then Throw New ArgumentNullException(NameOf(ti))

            ' Only a Cheptel takes its département from the tiers number. Every other type goes
            ' by postal code, and Nothing in CodePostal throws.
            Select Case ti.NumeroTiers.TypeTiers
                Case TypeTiersEnum.Cheptel
                    Return ti.NumeroTiers.ToDepartement()
                Case TypeTiersEnum.EntrepriseBellemex, TypeTiersEnum.CheptelOSVosgienne
                    ' A postal code starting with "68" gives 68. Any other code gives 67, since
                    ' the default branch applies the same rule.
                    Return If(ti.CodePostal.StartsWith("68", StringComparison.Ordinal), Departement._68, Departement._67)
                Case Else
                    Return If(ti.CodePostal.StartsWith("68", StringComparison.Ordinal), Departement._68, Departement._67)
            End Select

        End Function
    End Class
End Namespace
