' Serves as the base for view models: it raises PropertyChanged through OnPropertyChanged, keeps
' the IsNew and IsDirty flags, holds a per-instance table of commands by key, and tracks a busy
' flag. Derived classes register commands with AddCommand and fetch them with GetCommand. Because
' a missing key throws, CommandExists lets them check first. StartProcessing and StopProcessing
' toggle IsProcessing and notify only when its value actually changes.
Imports System.ComponentModel

Namespace GallaTor.DesignPatterns.Mvvm.ViewModel


    Public MustInherit Class BaseViewModel
        Implements INotifyPropertyChanged

#Region "Implementation de INotifyPropertyChanged"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Membres privés"
        Private _IsNew As Boolean
        Private _IsDirty As Boolean
        Private ReadOnly _Commands As New Dictionary(Of String, Windows.Input.ICommand)
#End Region

#Region "Constructors"
        Protected Sub New()

        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Neither IsNew nor IsDirty raises PropertyChanged when assigned, so a derived class that
        ''' binds them to a view must call OnPropertyChanged itself.
        ''' </summary>
        Public Overridable Property IsNew As Boolean
            Get
                Return _IsNew
            End Get
            Protected Set(value As Boolean)
                _IsNew = value
            End Set
        End Property

        Public Overridable Property IsDirty As Boolean
            Get
                Return _IsDirty
            End Get
            Set(value As Boolean)
                _IsDirty = value
            End Set
        End Property

#End Region

#Region "Methods"
        Protected Overridable Sub OnPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        Public Overridable Sub Dispose()
            'Rien ici
        End Sub

#End Region

#Region "Commands"

        ''' <summary>
        ''' Keys are unique per view model: a second registration under the same key throws
        ''' ArgumentException and doesn't replace the command. A Nothing key is rejected by the
        ''' dictionary itself.
        ''' </summary>
        Protected Sub AddCommand(key As String, command As Windows.Input.ICommand)
            If command Is Nothing Then Throw New ArgumentNullException("command")

            If _Commands.ContainsKey(key) Then
                Throw New ArgumentException(String.Format("Une commande identifiée par la clé '{0}' existe déjà pour ce ViewModel", key), "key")
            Else
                _Commands.Add(key, command)
            End If
        End Sub

        ''' <summary>
        ''' An unknown key throws ArgumentException instead of returning Nothing, so call
        ''' CommandExists first when the key may be absent.
        ''' </summary>
        Protected Function GetCommand(key As String) As Windows.Input.ICommand
            If _Commands.ContainsKey(key) Then
                Return _Commands(key)
            Else
                Throw New ArgumentException(String.Format("Aucune commande identifiée par la clé '{0}' n'a été définie pour ce ViewModel", key), "key")
            End If
        End Function

        Protected Function CommandExists(key As String) As Boolean
            Return _Commands.ContainsKey(key)
        End Function

#End Region

#Region "Gestion de l'état de traitement"

        Private _IsProcessing As Boolean = False
        Public Property IsProcessing As Boolean
            Get
                Return _IsProcessing

            End Get
            Private Set(value As Boolean)
                _IsProcessing = value
            End Set
        End Property

        ''' <summary>
        ''' Calling this while already processing changes nothing and raises no event, so nested
        ''' calls aren't counted and a single StopProcessing clears the flag.
        ''' </summary>
        Protected Sub StartProcessing()
            If IsProcessing = False Then
                IsProcessing = True
                OnPropertyChanged("IsProcessing")
            End If
        End Sub

        Protected Sub StopProcessing()
            If IsProcessing = True Then
                IsProcessing = False
                OnPropertyChanged("IsProcessing")
            End If
        End Sub

#End Region

    End Class

End Namespace
