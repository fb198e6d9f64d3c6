Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' Information notice on the electronic identification of sheep and goats, sent with the 2010
    ''' and 2011 sheep/goat contribution calls and printed as the template stands.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_InfoIdentElectronique_Quarelia
        Inherits BaseDocCotisDepartement

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee, ByVal numModele As NumeroModeleDocument)
            MyBase.New(nombreExemplaires, annee, numModele, "Information identification électronique Ovins/Caprins", "Info Identification Electronique Ovins Caprins")
        End Sub

        Protected Overrides Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
        End Sub

    End Class
End Namespace
