' Wraps one model of type T, set at construction and replaced later only by derived classes or by
' Reload. Each view model gets its own Guid in VMUid when it is created. IsNew is computed from
' Model being Nothing, so a view model built with Nothing counts as new.
Namespace GallaTor.DesignPatterns.Mvvm.ViewModel.Generic


    Public MustInherit Class BaseViewModel(Of T)
        Inherits BaseViewModel

#Region "Membres privés"

        Private _Model As T
        Private _VMUid As Guid = Guid.NewGuid

#End Region

#Region "Constructors"

        Public Sub New(model As T)
            Me.Model = model
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property VMUid As Guid
            Get
                Return _VMUid
            End Get
        End Property

        Public Overrides Property IsNew As Boolean
            Get
                Return (Model Is Nothing)
            End Get
            Protected Set(value As Boolean)
                Throw New NotImplementedException
            End Set
        End Property

#End Region

#Region "Properties"

        Public Property [Model] As T
            Get
                Return _Model
            End Get
            Protected Set(value As T)
                _Model = value
            End Set
        End Property

#End Region

        Public Overridable Function ToModel() As T
            Throw New NotImplementedException
        End Function

        ''' <summary>
        ''' Swaps in the wrapped model and clears IsDirty so the view model matches the reloaded
        ''' data; no PropertyChanged is raised here.
        ''' </summary>
        Public Overridable Sub Reload(model As T)

            ' Mise à jour du modèle sous_jacent :
            Me.Model = model

            ' Vu que l'on a rechargé depuis l'entité-métier associée, l'objet n'est plus dirty :
            MyBase.IsDirty = False

        End Sub

    End Class

End Namespace
