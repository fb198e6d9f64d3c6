Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization
Imports Lordaren.Elevage.Objets.References

Namespace Elevage.Objets.DictionarySpecialized
    ''' <summary>
    ''' Dictionnaire des données divers pour ELEVAGE. 
    ''' </summary>
    <System.Serializable()>
    Public MustInherit Class BaseEdeDiversDictionary
        Inherits Dictionary(Of String, RefEdeDivers)

        ''' <summary>
        ''' Code of the reference list to load. It is kept so ReloadFromDatabase reloads the same
        ''' list that the constructor loaded.
        ''' </summary>
        Private ReadOnly _Code As String

#Region " Constructors "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="BaseEdeDiversDictionary" /> class. 
        ''' </summary>
        ''' <param name="code">code des données à charger.</param>
        Protected Sub New(ByVal code As String)
            MyBase.New()
            _Code = code
            For Each item As RefEdeDivers In RefEdeDiversCollection.Load(_Code)
                ' Entries are keyed by ValRef. Dictionary.Add throws on a duplicate or Nothing
                ' key, so the list for a code must have unique, non-null ValRef values.
                Add(item.ValRef, item)
            Next
        End Sub

        ''' <summary>
        ''' Prevents a default instance of the <see cref="BaseEdeDiversDictionary" /> class from being created. 
        ''' <para>Used for deserialization. </para>
        ''' </summary>
        ''' <param name="info">The object that holds the serialized object data.</param>
        ''' <param name="context">The <see cref="System.Runtime.Serialization.StreamingContext" /> that contains contextual information about the source or destination.</param>
        ''' <remarks>Do not use explicitly except by deserialization routines.</remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            _Code = info.GetString("Code")
        End Sub
#End Region

#Region " GetObjectData "

        ''' <summary>
        ''' Populates a <see cref="SerializationInfo"/> with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The <see cref="SerializationInfo"/> to populate with data.</param>
        ''' <param name="context">The destination (see <see cref="StreamingContext"/>) for this serialization.</param>
        ''' <remarks>Do not use explicitly except by deserialization routines.</remarks>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Code", _Code)
        End Sub

#End Region

#Region " Methodes "

        ''' <summary>
        ''' Relit à partir de la base de données.
        ''' </summary>
        Public Sub ReloadFromDatabase()
            ' Cleared first so entries deleted in the database do not survive the reload. The same
            ' duplicate-key rule as in the constructor applies.
            Clear()
            For Each item As RefEdeDivers In RefEdeDiversCollection.Load(_Code)
                Add(item.ValRef, item)
            Next
        End Sub

#End Region
    End Class
End Namespace
