Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Argument de la validation d'une entité avant son enregistrement. Validated vaut True au
    ''' départ ; un contrôle qui échoue le passe à False.
    ''' </summary>
    Public Class ValidatingEventArgs
        Inherits EventArgs

        Private _Validated As Boolean = True

        Public Sub New()
        End Sub

        Public Property Validated As Boolean
            Get
                Return _Validated
            End Get
            Set(ByVal value As Boolean)
                _Validated = value
            End Set
        End Property

    End Class

End Namespace
