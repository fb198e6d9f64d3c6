Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' Sheep/goat ear-tag order form sent with the 2010 sheep/goat contribution call, filled with
    ''' the herd and its address.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_BonCommandeOC_Quarelia
        Inherits BaseDocCotisDepartement

        ''' <summary>
        ''' Modele1 puts 67 in the title and the template name, and any other model puts 68. For
        ''' example, year 2010 with model 2 loads \Cotisation\2010\COTIS_DALROLOR_68_Bon de commande
        ''' Ovins Caprins.doc.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee, ByVal numModele As NumeroModeleDocument)
            MyBase.New(nombreExemplaires, annee, numModele, "Bon de commande Ovins/Caprins", "Bon de commande Ovins Caprins")
        End Sub

        ''' <summary>
        ''' The base calls this only for contributions it accepts: a herd, not of type "P", in this
        ''' model's department.
        ''' </summary>
        Protected Overrides Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            Dim fact = e.DataEntity.Facture
            ' Only the herd number comes from the tiers; the name and address come from the
            ' invoice.
            e.Document.FormFieldSetValue("Cheptel", fact.Tiers.FormattedNumeroTiers)
            e.Document.FormFieldSetValue("NomEleveur", fact.Destinataire1)
            e.Document.FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
            e.Document.FormFieldSetValue("CPVille", fact.CodePostalCommune)
        End Sub

    End Class
End Namespace
