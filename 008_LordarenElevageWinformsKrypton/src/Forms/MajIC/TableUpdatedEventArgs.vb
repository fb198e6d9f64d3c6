' Event arguments that pair a MajIC table with the action performed on it, exposed read-only to
' handlers.
Namespace Forms.MajIC
''' <summary>
''' Paramètres de l'évènement récupérant les informations concernant la validation de l'import de la table dans la BDD.
''' </summary>
Public NotInheritable Class TableUpdatedEventArgs
    Inherits EventArgs

    Private _CurrentTable As Lordaren.Elevage.Objets.MajIC.Table
    Private _Action As GallaTor.Objets.Core.ActionRealiseSurObjet

    Public Sub New(ByVal currentTable As Lordaren.Elevage.Objets.MajIC.Table,
                   ByVal action As GallaTor.Objets.Core.ActionRealiseSurObjet)
        ' A null table is refused with an ArgumentNullException that names the parameter.
        If currentTable Is Nothing Then
            Throw New System.ArgumentNullException("currentTable")
        End If

        ' Stores the result of Copy() instead of the caller's reference, so handlers read the
        ' object created here.
        Me._CurrentTable = currentTable.Copy()
        Me._Action = action
    End Sub

    Public ReadOnly Property CurrentTable() As Lordaren.Elevage.Objets.MajIC.Table
        Get
            Return Me._CurrentTable
        End Get
    End Property

    Public ReadOnly Property Action() As GallaTor.Objets.Core.ActionRealiseSurObjet
        Get
            Return Me._Action
        End Get
    End Property


End Class
End Namespace
