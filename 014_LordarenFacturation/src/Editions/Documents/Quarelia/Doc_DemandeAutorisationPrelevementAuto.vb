' Two document classes fill the same bank direct-debit authorisation template: one is fed an
' AdhesionPrelAuto and the other a Tiers. Each loads the template in OnLoadingDocuments. Its Write
' then cancels unless the tiers is of type Cheptel, and otherwise fills two form fields: the
' holder number with an "FR " prefix, and the formatted tiers number. The adhesion variant can
' print the tiers' TiersActuel instead of the recorded tiers, a choice fixed at construction.
' Reset in both classes writes nothing back and only marks the event handled.
Option Strict On
Option Explicit On 

Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions
Imports Lordaren.InterServices.Objets

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_DemandeAutorisationPrelevementAuto_AdhPrelAuto
        Inherits LordarenWordDocument(Of AdhesionPrelAuto)

        ''' <summary>
        ''' This flag is set once in the constructor. When True, Write uses the TiersActuel of the
        ''' adhesion's tiers instead of the tiers recorded on the adhesion.
        ''' </summary>
        Private ReadOnly _BasculerTiersActuel As Boolean

#Region " Constructeurs "
        Public Sub New(nombreExemplaires As Integer, basculerTiersActuel As Boolean)
            MyBase.New(nombreExemplaires)
            _BasculerTiersActuel = basculerTiersActuel
        End Sub
#End Region

#Region " OnLoadingDocuments "
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Demande et autorisation de prélèvement automatique (CRA Elevage) pour la banque"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            e.ModeleFileName = String.Concat(ModeleDirectory, "\Facturation\DALROLOR - Demande et autorisation de prélèvement automatique.doc")
        End Sub
#End Region

#Region " OnDocumentBeginWriteData "
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            ' Handled is set even when Write has cancelled the document.
            Write(e)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' This is an instance method, unlike the Tiers variant, because it reads
        ''' _BasculerTiersActuel.
        ''' </summary>
        Private Sub Write(ByVal e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
            ' Example: with the flag set, an adhesion recorded under an old tiers prints the
            ' numbers of its TiersActuel. The type check below then applies to that substituted
            ' tiers, not to the recorded one.
            Dim tiersDoc = If(_BasculerTiersActuel, e.DataEntity.Tiers.TiersActuel, e.DataEntity.Tiers)
            Dim numTiers As String = tiersDoc.FormattedNumeroTiers
            ' A tiers of any type other than Cheptel gets no document.
            If tiersDoc.NumeroTiers.TypeTiers <> InterServices.Objets.TypeTiersEnum.Cheptel Then
                ' Adhésion au PrélAuto demandée pour un tiers OP, pas Chambre.
                ' Donc ma personne ne sais pas gérer cette spécificité.
                e.Cancel = True
                Exit Sub
            End If
            ' --------------------------------------------------------------------------------

            With e.Document
                ' The prefix is fixed text. If NumeroDetenteur is Nothing, the & operator treats
                ' it as empty and the field reads just "FR ".
                .FormFieldSetValue("NumDetenteur", "FR " & tiersDoc.NumeroTiers.NumeroDetenteur)
                .FormFieldSetValue("Cheptel3", numTiers)
            End With
        End Sub
#End Region

#Region " OnDocumentResetWrittenData "
        ''' <summary>
        ''' Only form fields are filled, so reset has nothing to clear.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' This class gives the same output as the adhesion variant but is fed a Tiers directly, with
    ''' no TiersActuel substitution.
    ''' </summary>
    Friend Class Doc_DemandeAutorisationPrelevementAuto_Tiers
        Inherits LordarenWordDocument(Of Tiers)

#Region " Constructeurs "
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub
#End Region

#Region " OnLoadingDocuments "
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Demande et autorisation de prélèvement automatique (CRA Elevage) pour la banque"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            e.ModeleFileName = String.Concat(ModeleDirectory, "\Facturation\DALROLOR - Demande et autorisation de prélèvement automatique.doc")
        End Sub
#End Region

#Region " OnDocumentBeginWriteData "
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            Write(e)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Write is Shared because it needs no instance state. Its checks and fields match the
        ''' adhesion variant exactly.
        ''' </summary>
        Private Shared Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
            Dim tiersDoc = e.DataEntity
            Dim numTiers As String = tiersDoc.FormattedNumeroTiers
            If tiersDoc.NumeroTiers.TypeTiers <> InterServices.Objets.TypeTiersEnum.Cheptel Then
                ' Adhésion au PrélAuto demandée pour un tiers OP, pas Chambre.
                ' Donc ma personne ne sais pas gérer cette spécificité.
                ' --------------------------------------------------------------------------------
                e.Cancel = True
                Exit Sub
            End If

            With e.Document
                .FormFieldSetValue("NumDetenteur", "FR " & tiersDoc.NumeroTiers.NumeroDetenteur)
                .FormFieldSetValue("Cheptel3", numTiers)
            End With
        End Sub
#End Region

#Region " OnDocumentResetWrittenData "
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub
#End Region

    End Class
End Namespace
