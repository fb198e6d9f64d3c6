Namespace Objets.ManifElevage
    ''' <summary>
    ''' Informations associées à l'action "Enregistrer" d'un Save Dialog associé à une exportation 
    ''' de manifestation d'élevage
    ''' </summary>
    Public NotInheritable Class ExportManifestationSaveDialogEventArgs
        Inherits System.EventArgs

#Region " Constructeurs "
        ''' <summary>
        ''' Defaults apply when no handler sets anything: the export is not cancelled, and the file
        ''' name is an empty string rather than Nothing.
        ''' </summary>
        Public Sub New()
            Me.Cancel = False
            Me.NomFichier = String.Empty
        End Sub
#End Region

#Region " Propriétés "

        Private _Cancel As Boolean

        ''' <summary>
        ''' A True, si l'utilisateur a décidé d'annuler l'exportation, sinon False
        ''' </summary>
        Public Property Cancel() As Boolean
            Get
                Return Me._Cancel
            End Get
            Set(ByVal value As Boolean)
                Me._Cancel = value
            End Set
        End Property

        Private _NomFichier As String

        ''' <summary>
        ''' Nom du fichier à utiliser dans l'exportation à venir
        ''' </summary>
        Public Property NomFichier() As String
            Get
                Return Me._NomFichier
            End Get
            Set(ByVal value As String)
                ' The setter does not check the value, so Nothing can still be assigned despite
                ' the empty default.
                Me._NomFichier = value
            End Set
        End Property

#End Region

    End Class

End Namespace
