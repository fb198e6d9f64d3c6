' Supplies the title and the Word template for the ATM poultry contribution call, in two variants:
' the main invoice and an accounting copy. Each class keeps the year and model number it is given,
' and also passes the model number to the shared base constructor. Description picks a title from
' the model number, but only when the year is above 2010. OnLoadingDocuments runs the base handler
' first and then points the event at a template chosen by whether the year is before 2018.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Extensions

Namespace Editions.Documents.QuareliaVolaille

    ''' <summary>
    ''' Main invoice variant. It rejects a missing year at construction, so the later comparisons
    ''' can run without a null check.
    ''' </summary>
    Friend NotInheritable Class Doc_AppelCotisationCotisationAtmVolaille
        Inherits Doc_BaseAppelCotisationCotisationAtmVolaille

        Private ReadOnly _Annee As GallaTor.Objets.References.Annee
        ''' <summary>
        ''' Kept here only to choose the title; the base receives the same value.
        ''' </summary>
        Private ReadOnly _NumModele As NumeroModeleDocument

        Public Sub New(ByVal nombreExemplaires As Integer,
                       ByVal annee As GallaTor.Objets.References.Annee,
                       ByVal numModele As GallaTor.Objets.Editions.NumeroModeleDocument)

            MyBase.New(nombreExemplaires, numModele)

            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee
            _NumModele = numModele

        End Sub

        ''' <summary>
        ''' Modele1 gives the Chair title, Modele2 the Label title and any other model the generic
        ''' one. A year of 2010 or below returns the error text whatever the model. For example,
        ''' 2015 with Modele2 yields the Label title.
        ''' </summary>
        Public Overrides ReadOnly Property Description() As String
            Get
                If _Annee > 2010 Then
                    If _NumModele = NumeroModeleDocument.Modele1 Then
                        Return "Appel Cotisation ATM Volaille Chair - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
                        Return "Appel Cotisation ATM Volaille Label - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    Else
                        Return "Appel Cotisation ATM Volaille - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    End If
                Else
                    Return "!! ERROR !!"
                End If

            End Get
        End Property

        ''' <summary>
        ''' The base handler runs before the file name is set, so the name chosen here is the one
        ''' left on the event. A year of 2017 picks the original template, while 2018 and every
        ''' later year pick the _v2019 file.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(ByVal e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            If _Annee < 2018 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\COTIS_ALSVO_Facture.doc"
            Else '2018 et ultérieur 
                e.ModeleFileName = ModeleDirectory & "\Cotisation\COTIS_ALSVO_Facture_v2019.doc"
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Accounting-copy variant. It follows the same year and model rules, appends " (Copie
    ''' compta.)" to each title and uses the CopieCompta templates.
    ''' </summary>
    Friend NotInheritable Class Doc_AppelCotisationCotisationAtmVolailleCopie
        Inherits Doc_BaseAppelCotisationCotisationAtmVolaille

        Private ReadOnly _Annee As GallaTor.Objets.References.Annee
        Private ReadOnly _NumModele As NumeroModeleDocument
        Public Sub New(ByVal nombreExemplaires As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal numModele As GallaTor.Objets.Editions.NumeroModeleDocument)
            MyBase.New(nombreExemplaires, numModele)
            _NumModele = numModele
            _Annee = an
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                If _Annee > 2010 Then
                    If _NumModele = NumeroModeleDocument.Modele1 Then
                        Return "Appel Cotisation ATM Volaille Chair - Année {0} (Copie compta.)".ToFormatInvariant(_Annee.Notation4Chiffres)
                    ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
                        Return "Appel Cotisation ATM Volaille Label - Année {0} (Copie compta.)".ToFormatInvariant(_Annee.Notation4Chiffres)
                    Else
                        Return "Appel Cotisation ATM Volaille - Année {0} (Copie compta.)".ToFormatInvariant(_Annee.Notation4Chiffres)
                    End If
                Else
                    Return "!! ERROR !!"
                End If
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' Same 2018 cutoff as the main variant: 2017 gives CopieCompta.doc and 2018 gives
            ' CopieCompta_v2019.doc.
            If _Annee < 2018 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\COTIS_ALSVO_Facture_CopieCompta.doc"
            Else '2018 et ultérieur
                e.ModeleFileName = ModeleDirectory & "\Cotisation\COTIS_ALSVO_Facture_CopieCompta_v2019.doc"
            End If
        End Sub

    End Class

End Namespace
