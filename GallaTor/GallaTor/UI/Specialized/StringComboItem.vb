Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>A combo entry whose id is a String.</summary>
    Public Class StringComboItem
        Inherits ComboItem(Of String, String)

        ''' <summary>
        ''' No model object is passed here; StringComboItemCollection.Add always calls the
        ''' three-argument form instead.
        ''' </summary>
        Public Sub New(ByVal id As String, ByVal description As String)
            MyBase.New(id, description)
        End Sub

        ''' <summary>
        ''' StringComboItemCollection.Add reaches this with a Nothing model when its optional
        ''' argument is left out.
        ''' </summary>
        Public Sub New(ByVal id As String, ByVal description As String, ByVal model As Object)
            MyBase.New(id, description, model)
        End Sub

    End Class

End Namespace
