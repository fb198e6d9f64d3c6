Namespace Elevage.Objets.References

    ''' <summary>
    ''' Extraction modes indexed by IdModeExtraction.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ModeExtractionEffectifDictionary
        Inherits Generic.Dictionary(Of String, ModeExtractionEffectif)

#Region " Structures "

        ''' <summary>
        ''' Kept private so outside code cannot create an empty dictionary; instances come only from
        ''' a query result, Load or deserialization.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal queryResult As System.Collections.Generic.IEnumerable(Of ModeExtractionEffectif))
            ' Also raised when ModeExtractionEffectifCollection.Load returns Nothing.
            If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")

            For Each o As ModeExtractionEffectif In queryResult
                ' A repeated ID makes Add throw ArgumentException, and an ID of Nothing makes it
                ' throw ArgumentNullException.
                MyBase.Add(o.IdModeExtraction, o)
            Next
        End Sub

        ''' <summary>
        ''' Runtime serialization calls this constructor when rebuilding the object, and the base
        ''' Dictionary restores the entries from info.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Only forwards to the base Dictionary, so the serialized data holds the entries exactly
        ''' as the base writes them.
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes "
        ''' <summary>
        ''' Reads the modes through ModeExtractionEffectifCollection.Load and indexes them with the
        ''' public constructor, so a duplicate ID makes Load throw rather than return a partly
        ''' filled dictionary.
        ''' </summary>
        Public Shared Function Load() As ModeExtractionEffectifDictionary
            Dim coll As ModeExtractionEffectifCollection

            coll = ModeExtractionEffectifCollection.Load()

            Return New ModeExtractionEffectifDictionary(coll)
        End Function

#End Region

    End Class
End Namespace
