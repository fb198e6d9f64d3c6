' Displays one Element as a cell at a fixed row and column, either as a plain title or as a file
' entry with a checkbox and an info label. The element, the kind of info shown and the selected
' programme can each be replaced through properties or the Reset methods, and every change ends in
' Refresh, which rebuilds label texts and checkbox state from these fields. Ticking or unticking
' the checkbox adds or removes a Programmation for the selected programme in the database, then
' reloads the element so the display matches what was stored. Mouse-down and double-click on the
' labels are re-raised as the panel's own events.
Imports System.ComponentModel
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Security
Imports Lordaren.Elevage.Objets.MajIC
Imports GallaTor.Extensions
Imports Lordaren.Progs.Objets.Security

Namespace Controls.MajIC


Public NotInheritable Class MajICPanel : Inherits GallaTor.Winforms.Core.BaseUserControl

#Region "Champs privés.."
    ''' <summary>
    ''' Grid position fixed at construction; ResetToFichier and ResetToTitre copy it into every new
    ''' Element they create.
    ''' </summary>
    Private ReadOnly _NumLigne As Byte
    Private ReadOnly _NumColonne As Byte
    Private _Element As Element
    Private _TypeInfoAffiche As TypeInfoAffiche
    Private _CurProgAffiche As RefProgramme
#End Region

#Region "Evènements mappés"
    ''' <summary>
    ''' Shadows the base events so that clicks on the child labels surface with the panel itself as
    ''' sender rather than the label.
    ''' </summary>
    Public Shadows Event MouseDown As MouseEventHandler
    Public Shadows Event DoubleClick As EventHandler
#End Region

#Region "Constructeurs.."


    ''' <summary>
    ''' Constructeur standard (à utiliser dans le cas ou l'on utilise un Element existant en BD
    ''' </summary>
    ''' <param name="oElt"></param>
    ''' <remarks></remarks>
    Public Sub New(oElt As Element)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez tout code d'initialisation après l'appel InitializeComponent().
        If oElt Is Nothing Then Throw New ArgumentNullException(NameOf(oElt))

        ' New panels show the last successful update date until InfoAffichee is changed.
        _TypeInfoAffiche = TypeInfoAffiche.DateMajOk

        _NumLigne = oElt.NumLigne
        _NumColonne = oElt.NumColonne
    End Sub

    ''' <summary>
    ''' Constructeur à utiliser dans le cas ou l'on veut créer un objet
    ''' </summary>
    ''' <param name="numColonne"></param>
    ''' <param name="numLigne"></param>
    ''' <remarks></remarks>
    Public Sub New(numColonne As Byte, numLigne As Byte)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez tout code d'initialisation après l'appel InitializeComponent().

        _TypeInfoAffiche = TypeInfoAffiche.DateMajOk

        _NumLigne = numLigne
        _NumColonne = numColonne
        ' A panel built from a position alone starts as a blank file element, so Refresh has
        ' something to draw.
        ResetToFichier()

    End Sub


#End Region

#Region "Propriétés publiques"
    Public Property CurrentElement As Element
        Get
            Return _Element
        End Get
        Set(value As Element)
            If value Is Nothing Then
                _Element = Nothing
                Refresh()
            Else
                ' Refresh runs only when the value really differs, which avoids redrawing on
                ' repeated assignment of the same element.
                If Not Object.Equals(value, _Element) Then
                    _Element = value
                    Refresh()
                End If
            End If

        End Set
    End Property

    Public Property InfoAffichee() As TypeInfoAffiche
        Get
            Return _TypeInfoAffiche
        End Get
        Set(value As TypeInfoAffiche)
            If Not Object.Equals(value, _TypeInfoAffiche) Then
                _TypeInfoAffiche = value
                Refresh()
            End If
        End Set
    End Property

    Public Property ProgrammeAffiche() As RefProgramme
        Get
            Return _CurProgAffiche
        End Get
        Set(value As RefProgramme)
            If value Is Nothing Then
                _CurProgAffiche = Nothing
                Refresh()
            Else
                If Not Object.Equals(value, _CurProgAffiche) Then
                    _CurProgAffiche = value

                    Refresh()
                End If

            End If
        End Set
    End Property
#End Region

#Region "Méthodes publiques.."

    ''' <summary>
    ''' Replaces the current element with an unsaved file element at this panel's position; nothing
    ''' reaches the database until Save is called.
    ''' </summary>
    Public Sub ResetToFichier()
        _Element = New Element
        With _Element
            .NumColonne = _NumColonne
            .NumLigne = _NumLigne
            .TypePanel = TypePanel.Fichier
            .Titre = "NOUV."
            .Description = "Nouvel élément"
        End With
        Refresh()
    End Sub

    Public Sub ResetToTitre()
        _Element = New Element
        With _Element
            .NumColonne = _NumColonne
            .NumLigne = _NumLigne
            .TypePanel = TypePanel.Titre
            .Titre = "NOUV. TITRE"
        End With
        Refresh()
    End Sub

    Public Sub Save()
        _Element.SaveToDatabase()
        Refresh()
    End Sub

    Public Sub SetCheckBoxStateToIndeterminate()
        ' Indeterminate also counts as Checked in WinForms, so CheckedChanged fires, but
        ' Ck_CheckedChanged returns early on that state and writes nothing.
        If _Element.TypePanel = TypePanel.Fichier AndAlso Not Ck.Enabled Then Ck.CheckState = CheckState.Indeterminate
    End Sub

    Public Sub SetCheckBoxEnable(bActiver As Boolean)
        If _Element.TypePanel = TypePanel.Fichier Then
            ' With no tables or no selected programme the checkbox is forced off and disabled
            ' whatever bActiver asks for.
            If _Element.Tables.Count = 0 Or _CurProgAffiche Is Nothing Then
                Ck.Checked = False
                Ck.Enabled = False
            Else
                Ck.Enabled = bActiver
            End If
        End If
    End Sub

    Public Sub SetCheckBoxChecked(bCocher As Boolean)
        If _Element.TypePanel = TypePanel.Fichier Then
            ' The requested state is applied only when the element has tables, a programme is
            ' selected and the box is enabled; otherwise it is forced unchecked.
            If Not (_Element.Tables.Count <> 0 And _CurProgAffiche IsNot Nothing And Ck.Enabled) Then
                Ck.Checked = False
            Else
                Ck.Checked = bCocher
            End If
        End If
    End Sub

    Public Sub ReloadElement()
        _Element.Reload()
        Refresh()
    End Sub

    ''' <summary>
    ''' Does nothing while no element is set; otherwise shows either the file layout (name, tooltip,
    ''' checkbox, info) or the title layout, hiding the other layout's controls.
    ''' </summary>
    Overloads Sub Refresh()

        If _Element Is Nothing Then Return
        Select Case _Element.TypePanel
            Case TypePanel.Fichier
                Ck.Visible = True
                Ck.BackColor = LblNom.BackColor
                LblInfoMaj.Visible = True

                LblTitre.Visible = False
                LblNom.Visible = True
                LblNom.Text = _Element.Titre
                ToolTip1.SetToolTip(LblNom, _Element.Description)

                If _Element.Tables.Count = 0 Or _CurProgAffiche Is Nothing Then
                    SetCheckBoxEnable(False)
                    Ck.Checked = False
                Else
                    SetCheckBoxEnable(True)
                    Ck.Checked = ElementIsCheckedForProg()
                End If

                Select Case _TypeInfoAffiche
                    Case TypeInfoAffiche.DateMajOk
                        ' Comparing with Nothing tests for the date type's default value; real
                        ' dates use a two-digit day, month and year with invariant culture, so
                        ' output does not depend on the user's locale.
                        LblInfoMaj.Text = If(_Element.DateMajOk = Nothing, "N/A", _Element.DateMajOk.ToString("dd/MM/yy", Globalization.CultureInfo.InvariantCulture))
                    Case TypeInfoAffiche.TempsExecution
                        LblInfoMaj.Text = _Element.DureeExecution
                    Case TypeInfoAffiche.NombreEnregristrement
                        ' A record count of 0 shows "N/A" and -1 shows "multi-table"; any other
                        ' count is formatted with the "#,##0" grouping pattern.
                        If _Element.NombreEnregristrements = 0 Then
                            LblInfoMaj.Text = "N/A"
                        Else
                            If _Element.NombreEnregristrements = -1 Then
                                LblInfoMaj.Text = "multi-table"
                            Else
                                LblInfoMaj.Text = _Element.NombreEnregristrements.ToCustomString("#,##0")
                            End If
                        End If
                End Select

            Case TypePanel.Titre
                Ck.Visible = False
                LblNom.Visible = False
                LblInfoMaj.Visible = False
                LblTitre.Visible = True
                LblTitre.Text = _Element.Titre
                LblTitre.ForeColor = Color.Black
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' The element counts as checked when one of its programmations has the selected programme's
    ''' code; for code "DI" that programmation must also belong to the current user, while other
    ''' codes match for any user.
    ''' </summary>
    Private Function ElementIsCheckedForProg() As Boolean

        If _CurProgAffiche Is Nothing Then Return False
        Dim sCurUser = (New LordarenUser).NomUtilisateur
        For Each oCurProg In _Element.Programmations
            If oCurProg.CodeProgramme = _CurProgAffiche.IdProgramme Then
                If oCurProg.CodeProgramme <> "DI" OrElse oCurProg.NomUtilisateur = sCurUser Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Private Sub Ck_CheckedChanged(sender As Object, e As EventArgs) Handles Ck.CheckedChanged

        If _CurProgAffiche Is Nothing OrElse Ck.CheckState = CheckState.Indeterminate Then Return
        Dim sCurUser = (New LordarenUser).NomUtilisateur
        Dim index = -1
        ' Uses the same matching rule as ElementIsCheckedForProg; if several programmations match,
        ' index keeps the last one.
        For Each oCurProg In _Element.Programmations
            If oCurProg.CodeProgramme = _CurProgAffiche.IdProgramme Then
                If Not (oCurProg.CodeProgramme = "DI" And oCurProg.NomUtilisateur <> sCurUser) Then
                    index = _Element.Programmations.IndexOf(oCurProg)
                End If
            End If
        Next

        If Ck.Checked Then
            ' A new programmation is written only when no matching one exists, so ticking an
            ' already programmed element adds no duplicate.
            If index = -1 Then
                Dim oProg As New Programmation With {
                    .CodeElement = _Element.IdElement,
                    .CodeProgramme = _CurProgAffiche.IdProgramme
                }
                ' Programmations for "DI" are stamped with the current user, which is what lets
                ' the matching rule tell users apart.
                If _CurProgAffiche.IdProgramme = "DI" Then oProg.NomUtilisateur = sCurUser

                oProg.SaveToDatabase()
            End If
        Else
            If index <> -1 Then
                Dim oCurProg = _Element.Programmations(index)
                oCurProg.Delete()
                oCurProg.SaveToDatabase()
            End If

        End If

        ' Reloading from the database refreshes Programmations, so the checked state that Refresh
        ' recomputes reflects the row just added or removed.
        _Element = Element.Load(_Element.IdElement)

        Refresh()

    End Sub

    Private Sub Controls_MouseDown(sender As Object, e As MouseEventArgs) Handles LblInfoMaj.MouseDown, LblTitre.MouseDown, LblNom.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub Controls_DoubleClick(sender As Object, e As EventArgs) Handles LblInfoMaj.DoubleClick, LblTitre.DoubleClick, LblNom.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

End Class

End Namespace
