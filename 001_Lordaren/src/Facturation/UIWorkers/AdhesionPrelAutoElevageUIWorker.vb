' Prepares and prints automatic-debit enrolment and amendment mailings, choosing the edition model
' per organisme. Two dictionaries keyed by organisme id are supplied at construction: one for
' enrolments and one for amendments. Each Load method resets the base class's current
' publipostage, then loads the matching model for the given year, or shows a critical message when
' no model is found. AjouterElement then adds recipients to that publipostage, and Print hands it
' to the base class, so calls must go load, then add, then print.
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core

Imports Lordaren.Core.Objets
Imports Lordaren.Core.UI
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Facturation.UIWorkers

    Public NotInheritable Class AdhesionPrelAutoElevageUIWorker
        Inherits BasePublipostageUIWorker
        Implements IAdhesionPrelevementAutomatiqueUIWorker

#Region " Declarations "

        ''' <summary>
        ''' Each entry maps an organisme id to the model for that organisme's enrolment mailing; the
        ''' next field does the same for amendments. Either may be Nothing, in which case loading
        ''' shows a critical message and the matching Has check returns False.
        ''' </summary>
        Private ReadOnly _AdhPrelAutoDic As LordarenPublipostageDictionary = Nothing
        Private ReadOnly _AvenantPrelAutoDic As LordarenPublipostageDictionary = Nothing

#End Region

#Region " Constructeur(s) "

        ''' <summary>
        ''' Both dictionaries are kept as the references passed in, with no check for Nothing here.
        ''' </summary>
        Public Sub New( _
        ByVal adhPrelAutoDic As LordarenPublipostageDictionary, _
        ByVal avenantPrelAutoDic As LordarenPublipostageDictionary)
            _AdhPrelAutoDic = adhPrelAutoDic
            _AvenantPrelAutoDic = avenantPrelAutoDic
        End Sub

#End Region

#Region " IAdhesionPrelevementAutomatiqueUIWorker "

        Public ReadOnly Property Publipostage() As IBasePublipostage Implements IAdhesionPrelevementAutomatiqueUIWorker.Publipostage
            Get
                Return MyBase.InternalPublipostage
            End Get
        End Property

        Public Sub LoadPublipostageAdhesionPrelAuto( _
        ByVal ti As Tiers, _
        ByVal an As Annee, _
        ByVal orga As Organisme) _
        Implements IAdhesionPrelevementAutomatiqueUIWorker.LoadPublipostageAdhesionPrelAuto
            ' A Nothing argument ends the call before the reset, so the previously loaded
            ' publipostage stays in place.
            If ti Is Nothing OrElse an Is Nothing OrElse orga Is Nothing Then Return
            ' The reset comes before the lookup. When the dictionary or the organisme's entry is
            ' missing, the caller therefore gets a reset publipostage plus a critical message, not
            ' the old one.
            MyBase.InternalResetPublipostage()
            If _AdhPrelAutoDic Is Nothing Then
                UserMessage.MessageCritical( _
                "Edition impossible", _
                "Le dictionnaire des publipostages correspondant aux adhésions au prélèvement automatique n'est pas défini.")
            Else
                ' Example: with entries only for organismes 12 and 30, organisme 12 loads its
                ' model for year an, while organisme 15 shows the message naming 15.
                If _AdhPrelAutoDic.ContainsKey(orga.IdOrganisme) Then
                    MyBase.InternalLoadPublipostage(_AdhPrelAutoDic(orga.IdOrganisme), an)
                Else
                    UserMessage.MessageCritical( _
                    "Edition impossible", _
                    "Le dictionnaire des publipostages correspondant aux adhésions au prélèvement automatique ne comporte pas d'entrée pour l'organisme {0}.", _
                    orga.IdOrganisme)
                End If
            End If
        End Sub

        Public Sub LoadPublipostageAvenantPrelAuto( _
        ByVal adhPrel As AdhesionPrelAuto, _
        ByVal an As Annee, _
        ByVal orga As Organisme) _
        Implements IAdhesionPrelevementAutomatiqueUIWorker.LoadPublipostageAvenantPrelAuto
            ' Same flow as the enrolment loader, but using the amendment dictionary and guarding
            ' on the adhesion instead of the tiers; the adhesion is not otherwise used here.
            If adhPrel Is Nothing OrElse an Is Nothing OrElse orga Is Nothing Then Return
            MyBase.InternalResetPublipostage()
            If _AvenantPrelAutoDic Is Nothing Then
                UserMessage.MessageCritical( _
                "Edition impossible", _
                "Le dictionnaire des publipostages correspondant aux avenants au prélèvement automatique n'est pas défini.")
            Else
                If _AvenantPrelAutoDic.ContainsKey(orga.IdOrganisme) Then
                    MyBase.InternalLoadPublipostage(_AvenantPrelAutoDic(orga.IdOrganisme), an)
                Else
                    UserMessage.MessageCritical( _
                    "Edition impossible", _
                    "Le dictionnaire des publipostages correspondant aux avenants au prélèvement automatique ne comporte pas d'entrée pour l'organisme {0}.", _
                    orga.IdOrganisme)
                End If
            End If
        End Sub

        Public Sub ResetPublipostage() Implements IAdhesionPrelevementAutomatiqueUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub

        Public Sub AjouterElement(ByVal ti As Tiers) Implements IAdhesionPrelevementAutomatiqueUIWorker.AjouterElement
            ' A call with no publipostage loaded returns silently.
            If ti Is Nothing OrElse MyBase.InternalPublipostage Is Nothing Then Return
            ' The loaded publipostage must implement IEditionPonctuelle(Of Tiers); otherwise
            ' DirectCast throws InvalidCastException.
            DirectCast(MyBase.InternalPublipostage, IEditionPonctuelle(Of InterServices.Objets.Tiers)).AjouterElement(ti)
        End Sub

        Public Sub AjouterElement(ByVal adhPrel As AdhesionPrelAuto) Implements IAdhesionPrelevementAutomatiqueUIWorker.AjouterElement
            If adhPrel Is Nothing OrElse MyBase.InternalPublipostage Is Nothing Then Return
            ' Here the publipostage must implement IEditionPonctuelle(Of AdhesionPrelAuto), so
            ' adding an adhesion to a publipostage that takes only tiers fails the cast.
            DirectCast(MyBase.InternalPublipostage, IEditionPonctuelle(Of AdhesionPrelAuto)).AjouterElement(adhPrel)
        End Sub

        Public Sub Print() Implements IAdhesionPrelevementAutomatiqueUIWorker.Print
            MyBase.InternalPrint()
        End Sub

        ''' <summary>
        ''' Repeats the loader's checks without showing a message, so a caller can test whether an
        ''' organisme has an enrolment model before loading it.
        ''' </summary>
        Public Function HasAdhesionPrelAuto(ByVal orga As Organisme) As Boolean Implements IAdhesionPrelevementAutomatiqueUIWorker.HasAdhesionPrelAuto
            If orga Is Nothing Then Return False
            If _AdhPrelAutoDic Is Nothing Then Return False
            Return _AdhPrelAutoDic.ContainsKey(orga.IdOrganisme)
        End Function

        Public Function HasAvenantPrelAuto(ByVal orga As Organisme) As Boolean Implements IAdhesionPrelevementAutomatiqueUIWorker.HasAvenantPrelAuto
            If orga Is Nothing Then Return False
            If _AvenantPrelAutoDic Is Nothing Then Return False
            Return _AvenantPrelAutoDic.ContainsKey(orga.IdOrganisme)
        End Function

#End Region

    End Class

End Namespace
