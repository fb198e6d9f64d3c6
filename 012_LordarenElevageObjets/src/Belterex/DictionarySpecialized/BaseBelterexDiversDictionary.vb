' Base for lookup tables of RefBelterexDivers entries keyed by ValRef, filled from the database
' for the category code that the subclass supplies. The constructor stores the code and loads at
' once, and ReloadFromDatabase empties and refills. Serialization stores the code under "_Code"
' alongside the dictionary contents, and the deserializing constructor restores both without
' querying the database.
Namespace Belterex.DictionarySpecialized

<Serializable()> _
Public MustInherit Class BaseBelterexDiversDictionary
    Inherits Dictionary(Of String, RefBelterexDivers)

    Private ReadOnly _Code As String

    Protected Sub New(ByVal code As String)
        Me._Code = code
        Me.LoadFromDatabase()
    End Sub

    Protected Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.New(info, context)
        Me._Code = info.GetString("_Code")
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
        info.AddValue("_Code", Me._Code)
    End Sub

    Private Sub LoadFromDatabase()
        Dim col As RefBelterexDiversCollection

        col = RefBelterexDiversCollection.Load(Me._Code)

        For Each item As RefBelterexDivers In col
            ' Add throws ArgumentException if two entries share a ValRef, so the data for a code
            ' must have unique ValRef values.
            Me.Add(item.ValRef, item)
        Next
    End Sub

    Public Sub ReloadFromDatabase()
        ' Entries are cleared before the load, so a failing load leaves the dictionary empty or
        ' partly filled.
        Me.Clear()
        Me.LoadFromDatabase()
    End Sub

End Class

End Namespace
