' Indexes the reference rows of one parameter code by their value, so a row can be found directly
' from its value. Load fetches the rows through RefSigDiversCollection.Load and passes them to the
' public constructor, which adds each entity under its ValParam.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports System.Collections.Generic
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Belterex


    <Serializable()> _
    Public NotInheritable Class RefSigDiversDictionary
        Inherits Dictionary(Of String, RefSigDivers)

#Region "Constructeurs"
        Private Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' A Nothing sequence raises ArgumentNullException, and this also happens when the
        ''' collection load returns Nothing. Dictionary.Add throws ArgumentException if two entities
        ''' share the same ValParam.
        ''' </summary>
        Public Sub New(ByVal queryResult As IEnumerable(Of RefSigDivers))
            If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")
            ' The enumerator is disposed in Finally, even when Add throws partway through.
            Dim e As IEnumerator(Of RefSigDivers) = Nothing
            Try
                e = queryResult.GetEnumerator()
                While e.MoveNext()
                    Dim m As RefSigDivers = e.Current
                    Me.Add(m.ValParam, m)
                End While
            Finally
                If e IsNot Nothing Then e.Dispose()
            End Try
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Serialization"
        <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Chargement"
        Public Shared Function Load(ByVal codeParam As String) As RefSigDiversDictionary
            Dim refSigDiversCol As RefSigDiversCollection = RefSigDiversCollection.Load(codeParam)
            Return New RefSigDiversDictionary(refSigDiversCol)
        End Function
#End Region

    End Class


End Namespace
