Imports GallaTor.Extensions
Imports GallaTor.Objets.Core

Namespace GallaTor.DesignPatterns.Mvvm.Model


    ''' <summary>
    ''' Modèle de base que ce truc là, hein ?
    ''' </summary>
    Public MustInherit Class BaseModel

#Region "Properties"

        ''' <summary>
        ''' Recomputed by the constructor, SetValue, Delete and MarkLoadedFromDB, so it always
        ''' reflects the last of these calls.
        ''' </summary>
        Public ReadOnly Property DataState As DataState
            Get
                Return _DataState
            End Get
        End Property

        ' On gère un niveau de stockage par dictionnaire, ce qui nous permet le stockage générique :
        Private ReadOnly _InnerData As New Dictionary(Of String, Object)
        Private _DataState As DataState
        Private _IsLoadedFromDB As Boolean = False
        Private _LastDatabaseHash As Integer = 0
        Private _IsMarkedAsDeleted As Boolean = False

        ''' <summary>
        ''' True for Added, Deleted and Modified alike, so a new model is dirty from the moment it
        ''' is built.
        ''' </summary>
        Public ReadOnly Property IsDirty As Boolean
            Get
                If _DataState = DataState.Pristine Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Nothing is loaded yet, so every new model starts as Added until MarkLoadedFromDB is
        ''' called.
        ''' </summary>
        Protected Sub New()
            ' On évalue l'état de l'enregistrement que l'on vient de créer :
            EvaluateStatus()

        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' The first write of a key adds it and later writes replace it. An empty key throws.
        ''' </summary>
        Protected Sub SetValue(key As String, value As Object)
            If String.IsNullOrEmpty(key) Then Throw New ArgumentNullException("key")

            If _InnerData.ContainsKey(key) Then
                _InnerData(key) = value
            Else
                _InnerData.Add(key, value)
            End If

            ' On évalue l'état de l'objet à partir des données internes :
            EvaluateStatus()

        End Sub

        ''' <summary>
        ''' Renvoie la valeur stockée au niveau du dictionnaire interne, identifiée par
        ''' la clé dans ce dictionnaire.
        ''' </summary>
        ''' <param name="key"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetValue(key As String) As Object
            ' A key that was never set throws ArgumentException rather than returning Nothing, so
            ' values must be set before they are read.
            If String.IsNullOrEmpty(key) Then Throw New ArgumentNullException("key")

            If _InnerData.ContainsKey(key) Then
                Return _InnerData(key)
            Else
                Throw New ArgumentException(ToFormatInvariant("Auncune entrée n'a été définie pour la clé <{0}> au niveau du dictionnaire interne de l'objet <{1}>.",
                                                              key,
                                                              Me.GetType.ToString()))
            End If
        End Function

        Protected Friend MustOverride Sub SetPrimaryKeyValue(pkValue As Object)

        Public Sub Delete()

            ' Has an effect only on a model loaded from the database. On a new model the state
            ' stays Added, because that check comes first in EvaluateStatus.
            _IsMarkedAsDeleted = True
            EvaluateStatus()

        End Sub

        ''' <summary>
        ''' Marque l'objet comme étant chargé depuis la base de données
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend Sub MarkLoadedFromDB()
            _IsLoadedFromDB = True
            ' This hash is the reference for Modified. Setting a value back to the loaded one
            ' returns the state to Pristine.
            _LastDatabaseHash = GetInnerDataValueHashCode()
            EvaluateStatus()
        End Sub

        ''' <summary>
        ''' The order of the checks sets the priority: Added wins over Deleted, and Deleted wins
        ''' over Modified.
        ''' </summary>
        Private Sub EvaluateStatus()

            If _IsLoadedFromDB = False Then
                _DataState = DataState.Added
                Return
            End If

            If _IsMarkedAsDeleted Then
                _DataState = DataState.Deleted
                Return
            End If

            Dim innerDataValueHash As Integer = GetInnerDataValueHashCode()
            If _LastDatabaseHash <> innerDataValueHash Then
                _DataState = DataState.Modified
                Return
            End If

            _DataState = DataState.Pristine

        End Sub

        Private Function GetInnerDataValueHashCode() As Integer

            If _InnerData Is Nothing Then Return 0

            If _InnerData.Count = 0 Then Return _InnerData.GetHashCode()

            ' The dictionary's own hash is fixed for this instance, so only the values can change
            ' the result. Keys and values are combined in key order, so the result does not
            ' depend on the enumeration order and each value is tied to its key.
            Dim baseHash As Long = _InnerData.GetHashCode()

            For Each key As String In _InnerData.Keys.OrderBy(Function(k) k, StringComparer.Ordinal)

                Dim value As Object = _InnerData(key)
                Dim valueHash As Integer = If(value Is Nothing, 0, value.GetHashCode())
                baseHash = (baseHash * 31 + key.GetHashCode()) Mod Integer.MaxValue
                baseHash = (baseHash * 31 + valueHash) Mod Integer.MaxValue

            Next

            Return CInt(baseHash)

        End Function

#End Region

    End Class

End Namespace
