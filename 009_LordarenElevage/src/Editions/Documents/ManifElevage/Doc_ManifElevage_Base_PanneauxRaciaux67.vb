Imports System.Globalization
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

    ''' <summary>
    ''' Base of the show placards: one copy of the derived class's template per animal, filled with
    ''' the animal's identity, parentage and holder. The derived class names its template and
    ''' decides which animals it takes (the others are cancelled before this write).
    ''' </summary>
    Friend MustInherit Class Doc_ManifElevage_Base_PanneauxRaciaux67
        Inherits LordarenWordDocument(Of BovinPresente)

        Protected Sub New()
            MyBase.New(1)
        End Sub

        ''' <summary>
        ''' Writes the fields common to every placard. An unknown value (empty name, no number,
        ''' DateTime.MinValue) leaves its field empty.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)

            Dim bovin = e.DataEntity
            With e.Document
                .FormFieldSetValue("NomBovin", Titre(bovin.NomBovin))
                .FormFieldSetValue("NumeroBovin", If(bovin.NumeroBovin Is Nothing, String.Empty, bovin.NumeroBovin.NumeroNational))
                .FormFieldSetValue("DateNaissance", DateTexte(bovin.DateNaissance))
                .FormFieldSetValue("Pere", Titre(bovin.NomPere))
                .FormFieldSetValue("Mere", Titre(bovin.NomMere))
                .FormFieldSetValue("GPM", Titre(bovin.NomGrandPereMaternel))
                .FormFieldSetValue("Eleveur", Titre(bovin.NomCheptelDetenteur))
                .FormFieldSetValue("Commune", Titre(bovin.VilleCheptelDetenteur))
            End With
            e.Handled = True
        End Sub

        ''' <summary>A name title-cased and trimmed, empty when there is none.</summary>
        Protected Shared Function Titre(nom As String) As String
            Return If(String.IsNullOrEmpty(nom), String.Empty, nom.ToTitleCase().Trim())
        End Function

        ''' <summary>A date as dd/MM/yyyy, empty for DateTime.MinValue (unknown).</summary>
        Protected Shared Function DateTexte(valeur As Date) As String
            Return If(valeur = Date.MinValue, String.Empty, valeur.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture))
        End Function

    End Class

End Namespace
