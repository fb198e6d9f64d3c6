Imports System.ComponentModel

Namespace GallaTor.UI.Core

    ''' <summary>
    ''' The entries of a combo list, in the order they are added; a bindable list that combos
    ''' take as their data source.
    ''' </summary>
    Public Class ComboItemCollection(Of TId, TDescription, TItem As ComboItem(Of TId, TDescription))
        Inherits BindingList(Of TItem)

        ''' <summary>
        ''' <paramref name="raiseListChangedEvents"/> says whether the list notifies each change
        ''' to the controls bound to it.
        ''' </summary>
        Public Sub New(ByVal raiseListChangedEvents As Boolean)
            MyBase.New()
            Me.RaiseListChangedEvents = raiseListChangedEvents
        End Sub

    End Class

End Namespace
