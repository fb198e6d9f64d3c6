Namespace GallaTor.UI.Core

    ''' <summary>The columns a grid generates, in order.</summary>
    Public Class DataFieldInfoCollection
        Inherits System.Collections.ObjectModel.Collection(Of DataFieldInfo)

        ''' <summary>
        ''' This is the short form: the colour style is None and there are no list items. Add("Nom",
        ''' 120, "Nom") gives a column that is not frozen, is read-only, sorts automatically and
        ''' shows text.
        ''' </summary>
        Public Overloads Sub Add(ByVal headerText As String, ByVal width As Integer, ByVal dataPropertyName As String,
                                 Optional ByVal frozen As Boolean = False, Optional ByVal [readOnly] As Boolean = True,
                                 Optional ByVal sortMode As FieldSortMode = FieldSortMode.Automatic,
                                 Optional ByVal visualType As FieldVisualType = FieldVisualType.Text)
            Add(New DataFieldInfo(headerText, width, dataPropertyName, frozen, [readOnly], sortMode, FieldColorStyle.None, visualType, Nothing))
        End Sub

        ''' <summary>
        ''' This is the full form, where every setting is given, including the colour style; it
        ''' still has no list items.
        ''' </summary>
        Public Overloads Sub Add(ByVal headerText As String, ByVal width As Integer, ByVal dataPropertyName As String, ByVal frozen As Boolean, ByVal [readOnly] As Boolean,
                                 ByVal sortMode As FieldSortMode, ByVal colorStyle As FieldColorStyle, ByVal visualType As FieldVisualType)
            Add(New DataFieldInfo(headerText, width, dataPropertyName, frozen, [readOnly], sortMode, colorStyle, visualType, Nothing))
        End Sub

        ''' <summary>A drop-down column whose values are the given combo items.</summary>
        Public Overloads Sub Add(ByVal headerText As String, ByVal width As Integer, ByVal dataPropertyName As String, ByVal frozen As Boolean, ByVal [readOnly] As Boolean,
                                 ByVal sortMode As FieldSortMode, ByVal colorStyle As FieldColorStyle, ByVal listItems As IEnumerable)
            ' Drop-down columns always get the Text visual type; the list items supply the values
            ' the column shows.
            Add(New DataFieldInfo(headerText, width, dataPropertyName, frozen, [readOnly], sortMode, colorStyle, FieldVisualType.Text, listItems))
        End Sub

        ''' <summary>A drop-down column without color style whose values are the given combo items.</summary>
        Public Overloads Sub Add(ByVal headerText As String, ByVal width As Integer, ByVal dataPropertyName As String, ByVal frozen As Boolean, ByVal [readOnly] As Boolean,
                                 ByVal sortMode As FieldSortMode, ByVal listItems As IEnumerable)
            ' Forwards to the overload above with FieldColorStyle.None. The IEnumerable parameter
            ' separates it from the short form, which takes a visual type in that position.
            Add(headerText, width, dataPropertyName, frozen, [readOnly], sortMode, FieldColorStyle.None, listItems)
        End Sub

    End Class

End Namespace
