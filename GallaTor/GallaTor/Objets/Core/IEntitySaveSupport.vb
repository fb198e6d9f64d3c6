Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Entité qui sait enregistrer ses changements dans la source de données.
    ''' </summary>
    Public Interface IEntitySaveSupport

        ''' <summary>Vrai quand l'entité a des changements à enregistrer.</summary>
        ReadOnly Property IsDirty As Boolean

        ''' <summary>Enregistre l'état courant ; False en cas d'échec.</summary>
        Function SaveToDatabase() As Boolean

    End Interface

End Namespace
