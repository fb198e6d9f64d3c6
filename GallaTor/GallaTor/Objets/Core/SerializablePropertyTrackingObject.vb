Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Objet sérialisable (voir <see cref="SerializableObject"/>) qui notifie les changements de
    ''' ses propriétés, sans identité métier ni état par rapport à la base.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SerializablePropertyTrackingObject
        Inherits SerializableObject
        Implements INotifyPropertyChanged, INotifyPropertyChanging

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Lève PropertyChanging pour chaque nom donné, dans l'ordre.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanging(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(name))
            Next
        End Sub

        ''' <summary>
        ''' Lève PropertyChanged pour chaque nom donné, dans l'ordre.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
            Next
        End Sub

    End Class

End Namespace
