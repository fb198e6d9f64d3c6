Imports System.Globalization
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

    ''' <summary>
    ''' Base of the placards with milk performances: the fields of every placard, then the
    ''' lactation shown on the show's catalogue (type, length, milk, fat and protein rates).
    ''' </summary>
    Friend MustInherit Class Doc_ManifElevage_Base_PanneauxRaciaux67_PerfLait
        Inherits Doc_ManifElevage_Base_PanneauxRaciaux67

        ''' <summary>
        ''' For MC and MCM the milk is the best test-day yield ("00.0"), for the other types the
        ''' 305-day yield; a value of zero or less leaves its field empty, as in the catalogue.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)

            Dim bovin = e.DataEntity
            Dim lait As String
            If bovin.TypePerformanceLaitiere = "MC" OrElse bovin.TypePerformanceLaitiere = "MCM" Then
                lait = If(bovin.PerfLaitProdMeilleurControle > 0, bovin.PerfLaitProdMeilleurControle.ToString("00.0", CultureInfo.InvariantCulture), String.Empty)
            Else
                lait = If(bovin.PerfLaitProduction305Jours > 0, bovin.PerfLaitProduction305Jours.ToString(CultureInfo.InvariantCulture), String.Empty)
            End If
            With e.Document
                .FormFieldSetValue("TypePerf", bovin.LibelleCourtTypePerformanceLaitiere)
                .FormFieldSetValue("DureeLact", If(bovin.PerfLaitDureeLactation > 0, bovin.PerfLaitDureeLactation.ToString(CultureInfo.InvariantCulture), String.Empty))
                .FormFieldSetValue("Lait", lait)
                .FormFieldSetValue("TB", If(bovin.PerfLaitTB305Jours > 0, bovin.PerfLaitTB305Jours.ToString("00.0", CultureInfo.InvariantCulture), String.Empty))
                .FormFieldSetValue("TA", If(bovin.PerfLaitTA305Jours > 0, bovin.PerfLaitTA305Jours.ToString("00.0", CultureInfo.InvariantCulture), String.Empty))
            End With
        End Sub

    End Class

End Namespace
