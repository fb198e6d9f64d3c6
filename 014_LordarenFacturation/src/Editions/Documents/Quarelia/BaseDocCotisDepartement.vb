Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' A document of the sheep/goat contribution calls printed in two models, as the letter is:
    ''' model 1 for department 67 and model 2 for the other departments (template
    ''' Cotisation\&lt;year&gt;\COTIS_DALROLOR_67_… or _68_…). Each contribution keeps only its own model.
    ''' </summary>
    Friend MustInherit Class BaseDocCotisDepartement
        Inherits BaseDocCotisHorsPrelevement

        Private ReadOnly _NumModele As NumeroModeleDocument

        Protected Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee, ByVal numModele As NumeroModeleDocument, ByVal titre As String, ByVal nomModele As String)
            MyBase.New(nombreExemplaires,
                       "{0} - {1} - Année {2}".ToFormatInvariant(Departement(numModele), titre, AnneeRequise(annee).Notation4Chiffres),
                       "\Cotisation\{0}\COTIS_DALROLOR_{1}_{2}.doc".ToFormatInvariant(annee.Notation4Chiffres, Departement(numModele), nomModele))
            _NumModele = numModele
        End Sub

        Private Shared Function AnneeRequise(ByVal annee As GallaTor.Objets.References.Annee) As GallaTor.Objets.References.Annee
            If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))
            Return annee
        End Function

        Private Shared Function Departement(ByVal numModele As NumeroModeleDocument) As String
            Return If(numModele = NumeroModeleDocument.Modele1, "67", "68")
        End Function

        Protected Overrides Function EstConcernee(ByVal cotis As Cotisation) As Boolean
            Return (cotis.NumeroTiers.ToDepartement() = GallaTor.Objets.References.Departement.DalteRio) = (_NumModele = NumeroModeleDocument.Modele1)
        End Function

    End Class
End Namespace
