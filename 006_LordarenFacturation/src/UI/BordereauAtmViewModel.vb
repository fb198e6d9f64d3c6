' Drives the screen for a single ATM bordereau of a chosen organisme and exercice. Setting either
' parameter calls Reset, which drops the current bordereau and returns to read mode.
' CreateNewBordereauAtm then starts a new bordereau in Creation mode, while LoadBordereauAtm takes
' a copy of an existing one in Modification mode. The save, delete, validate and unvalidate
' methods persist through SaveToDatabase and raise BordereauAtmUpdated so that list screens see
' the result. BordereauAtmActionRequested asks the host to open the composition views, and the
' bordereau is reloaded once the handlers return.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Etats
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets
Imports Lordaren.Core
Namespace UI

    Public NotInheritable Class BordereauAtmViewModel
        Inherits BaseUIModel

#Region " Constructeurs "
        Public Sub New()
            ' Rien de particulier
        End Sub
#End Region

#Region " Variables membres "
        ''' <summary>
        ''' Starts in Lecture. Only EnregistrerCreation and EnregistrerModification check it, and
        ''' each acts only in its own mode; delete and validation ignore it.
        ''' </summary>
        Private _Mode As ModeMajObjet = ModeMajObjet.Lecture
        Private _Organisme As Organisme
        Private _Exercice As Annee
        Private _Bordereau As BordereauAtm
#End Region

#Region " Events "

        Public Event BordereauAtmUpdated As EventHandler(Of BordereauAtmUpdatedEventArgs)

        Private Sub OnBordereauAtmUpdated(e As BordereauAtmUpdatedEventArgs)
            RaiseEvent BordereauAtmUpdated(Me, e)
        End Sub

        ''' <summary>
        ''' RaiseEvent runs the handlers synchronously, so the methods raising this event reload the
        ''' bordereau only after the host has handled the request.
        ''' </summary>
        Public Event BordereauAtmActionRequested As EventHandler(Of BordereauAtmEventArgs)

        Private Sub OnBordereauAtmActionRequested(e As BordereauAtmEventArgs)
            RaiseEvent BordereauAtmActionRequested(Me, e)
        End Sub
#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Organisme des bordereaux ATM en cours
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Organisme() As Organisme
            Get
                Return _Organisme
            End Get
            Set(value As Organisme)
                ' Any assignment, even of the same organisme, discards the current bordereau
                ' through Reset.
                _Organisme = value
                Me.Reset()
            End Set
        End Property

        ''' <summary>
        ''' Exercice des bordereaux ATM en cours
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Exercice() As Annee
            Get
                Return _Exercice
            End Get
            Set(value As Annee)
                ' Same rule as Organisme: changing the exercice always clears the bordereau being
                ' edited.
                _Exercice = value
                Me.Reset()
            End Set
        End Property
        ''' <summary>
        ''' Vérifie l'état des paramètre Organisme et Exercice
        ''' </summary>
        ''' <returns>Vrai si Organisme et Exercice sont renseignés</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ParamsOk As Boolean
            Get
                ' Both fields must be set; for example, an organisme with no exercice gives False.
                Return _Organisme IsNot Nothing And _Exercice IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Bordereau en cours
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BordereauAtm() As BordereauAtm
            Get
                Return _Bordereau
            End Get
        End Property

        ''' <summary>
        ''' Mode Lecture / Création / Modification
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Mode() As ModeMajObjet
            Get
                Return _Mode
            End Get
        End Property
#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Reset
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Reset()
            ' With no bordereau and Lecture mode, the action methods below return at once until a
            ' bordereau is loaded or created.
            _Bordereau = Nothing
            _Mode = ModeMajObjet.Lecture
            RefreshUI()
        End Sub

        Public Sub LoadBordereauAtm(bord As BordereauAtm)

            If bord Is Nothing Then
                Throw New ArgumentNullException("bord")
            End If

            ' Keeps the object returned by Copy rather than bord itself, then sets Modification
            ' mode so that only EnregistrerModification will save it.
            _Bordereau = bord.Copy
            ' Fixer le mode
            _Mode = ModeMajObjet.Modification
            RefreshUI()

        End Sub

        Public Sub CreateNewBordereauAtm()

            ' Without both parameters nothing is created, and the current bordereau and mode are
            ' left as they were.
            If _Organisme Is Nothing OrElse _Exercice Is Nothing Then
                Return
            End If

            CursorSetHourglass()

            ' The new bordereau only receives its year and organisme here. Creation mode sends its
            ' save through EnregistrerCreation.
            Dim bordereau As New BordereauAtm With {
                .AnneeComptable = _Exercice,
                .Organisme = _Organisme
            }

            _Bordereau = bordereau
            ' Fixer le mode
            _Mode = ModeMajObjet.Creation
            RefreshUI()
            CursorSetDefaut()
        End Sub

        Public Sub Imprimer()

            If _Bordereau Is Nothing Then
                Return
            End If

            UserMessage.MessageCritical("A FAIRE !!", "Reste à coder .....")

        End Sub

        ''' <summary>
        ''' Enregistrement de la création du bordereau
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub EnregistrerCreation()

            ' Only a bordereau started by CreateNewBordereauAtm qualifies. A loaded one is in
            ' Modification mode and is ignored here.
            If _Bordereau Is Nothing OrElse _Mode <> ModeMajObjet.Creation Then
                Return
            End If

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Disquette, "Enregristrement de la création du bordereau ATM {0} en cours ...", _Bordereau.LibelleNumeroBordereauAtmComplet)

            ' On failure the unsaved bordereau and Creation mode are kept, so the user can correct
            ' it and save again.
            If Not _Bordereau.SaveToDatabase() Then
                CursorSetDefaut()
                ResetAllStatusInfo()
                Return
            End If

            ' Reloading before the event means listeners receive the bordereau as read back after
            ' saving.
            _Bordereau.Reload()

            OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Creation))
            ' Switches to Modification mode on a copy of the saved bordereau, then raises the
            ' request to open its composition view.
            LoadBordereauAtm(_Bordereau)
            CursorSetDefaut()
            ResetAllStatusInfo()
            OpenCompositionBordereau()

        End Sub

        ''' <summary>
        ''' Enregistre la modification du bordereau
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub EnregistrerModification()

            ' A bordereau is in Modification mode only after LoadBordereauAtm, including the
            ' reload done after a creation.
            If _Bordereau Is Nothing OrElse _Mode <> ModeMajObjet.Modification Then
                Return
            End If

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Disquette, "Enregristrement de la modification du bordereau ATM {0} en cours ...", _Bordereau.LibelleNumeroBordereauAtmComplet)

            If Not _Bordereau.SaveToDatabase() Then
                CursorSetDefaut()
                ResetAllStatusInfo()
                Return
            End If
            _Bordereau.Reload()

            OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))

            ' After a successful modification the screen returns to an empty read state instead of
            ' keeping the bordereau open.
            Reset()
            CursorSetDefaut()
            ResetAllStatusInfo()

        End Sub

        ''' <summary>
        ''' Suppression du bordereau ATM
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SupprimerBordereau()

            If _Bordereau Is Nothing Then
                Return
            End If

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Disquette, "Enregristrement de la suppression du bodereau ATM {0} en cours ...", _Bordereau.LibelleNumeroBordereauAtmComplet)

            ' If Delete returns False nothing is saved, and the bordereau stays loaded in its
            ' current mode.
            If Not _Bordereau.Delete() Then
                CursorSetDefaut()
                ResetAllStatusInfo()
                Return
            End If

            If Not _Bordereau.SaveToDatabase() Then
                ' If saving the deletion fails, the bordereau is still dropped from the screen,
                ' unlike the other failed saves in this class.
                Reset()
                CursorSetDefaut()
                ResetAllStatusInfo()
                Return
            End If

            ' The deleted object is passed with Suppression before Reset clears the reference.
            OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Suppression))

            Reset()


            CursorSetDefaut()
            ResetAllStatusInfo()

        End Sub

        ''' <summary>
        ''' Valider le bordereau en cours
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ValiderBordereau()

            If _Bordereau Is Nothing Then
                Return
            End If

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Disquette, "Enregristrement de la validation du bordereauATM {0} en cours ...", _Bordereau.LibelleNumeroBordereauAtmComplet)

            ' Validation is applied to the object in memory before saving. If the save fails, the
            ' method returns without reloading, so the loaded object keeps that change.
            _Bordereau.ValiderBordereauAtm()
            If Not _Bordereau.SaveToDatabase() Then
                CursorSetDefaut()
                ResetAllStatusInfo()
                Return
            End If
            _Bordereau.Reload()
            OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))

            ' Unlike EnregistrerModification, the bordereau stays loaded and the mode is
            ' unchanged; only the UI is refreshed.
            RefreshUI()
            CursorSetDefaut()
            ResetAllStatusInfo()

        End Sub

        ''' <summary>
        ''' Remettre à l'état de brouillon le bordereau en cours
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub OterValidationBordereau()

            If _Bordereau Is Nothing Then
                Return
            End If

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Disquette, "Enregristrement de la suppression de la validation du bordereau ATM {0} en cours ...", _Bordereau.LibelleNumeroBordereauAtmComplet)

            ' Mirrors ValiderBordereau: the state change is made in memory, then saved, reloaded
            ' and announced as a Modification.
            _Bordereau.OterValidationBordereauAtm()

            If Not _Bordereau.SaveToDatabase() Then
                CursorSetDefaut()
                ResetAllStatusInfo()
                Return
            End If
            _Bordereau.Reload()
            OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))


            RefreshUI()
            CursorSetDefaut()
            ResetAllStatusInfo()
        End Sub

        Public Sub OpenCompositionBordereau()

            If _Bordereau Is Nothing Then
                Return
            End If

            ' The reload below runs only after the host has handled the detail request, so it
            ' picks up whatever was saved meanwhile.
            OnBordereauAtmActionRequested(New BordereauAtmEventArgs(_Bordereau, BordereauAtmAction.ShowDetailBordereau))
            _Bordereau.Reload()
            OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))
            ' LoadBordereauAtm swaps in a copy of the reloaded object and forces Modification
            ' mode.
            LoadBordereauAtm(_Bordereau)

        End Sub

        Public Sub OpenCompositionTitres()

            If _Bordereau Is Nothing Then
                Return
            End If

            ' Same sequence as OpenCompositionBordereau, but it asks the host for the titres view
            ' instead.
            OnBordereauAtmActionRequested(New BordereauAtmEventArgs(_Bordereau, BordereauAtmAction.ShowDetailTitres))
            _Bordereau.Reload()
            OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))
            LoadBordereauAtm(_Bordereau)


        End Sub

#End Region

    End Class
End Namespace
