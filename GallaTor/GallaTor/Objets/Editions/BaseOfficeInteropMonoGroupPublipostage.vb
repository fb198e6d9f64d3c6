Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A publipostage that prints one group of documents in every mode: its model is the one of
    ''' the group.
    ''' </summary>
    Public MustInherit Class BaseOfficeInteropMonoGroupPublipostage(Of TEntity As DataEntity)
        Inherits BaseOfficeInteropPublipostage(Of TEntity)

        Private ReadOnly _UniqueGroup As BaseOfficeGroupeDocument(Of TEntity)

        ''' <summary>
        ''' The group is set only here and never replaced, so every mode and every property below
        ''' relies on this single instance.
        ''' </summary>
        Protected Sub New(ByVal uniqueGroup As BaseOfficeGroupeDocument(Of TEntity))
            MyBase.New()
            ' Rejecting Nothing here lets the forwarding properties and OnLoadingGroupeDocuments
            ' use _UniqueGroup without checking it.
            If uniqueGroup Is Nothing Then Throw New ArgumentNullException("uniqueGroup")
            _UniqueGroup = uniqueGroup
        End Sub

        Protected ReadOnly Property UniqueGroup As BaseOfficeGroupeDocument(Of TEntity)
            Get
                Return _UniqueGroup
            End Get
        End Property

        ''' <summary>
        ''' Code, title, reprint and list visibility all come from the group, so the publipostage's
        ''' model is the group's model.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return _UniqueGroup.CodeModele
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return _UniqueGroup.Titre
            End Get
        End Property

        ''' <summary>
        ''' This replaces the base default of False with the group's value.
        ''' </summary>
        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return _UniqueGroup.HasReedition
            End Get
        End Property

        ''' <summary>
        ''' This replaces the base default of True with the group's value.
        ''' </summary>
        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                Return _UniqueGroup.ShowInList
            End Get
        End Property

        Protected Overrides Sub OnLoadingGroupeDocuments(ByVal e As LoadingGroupeDocumentsEventArgs(Of TEntity))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            ' The base is called first, so any groups it adds come before this one. The mode in e
            ' is ignored, so the same group is printed for first printings, reminders, reprints
            ' and file saving alike.
            MyBase.OnLoadingGroupeDocuments(e)
            e.Groupes.Add(_UniqueGroup)
        End Sub

    End Class

End Namespace
