' Defines the elevage edition model, which adds a document type, an organisme code and a set of
' years to the base edition model, along with its collection. The three values are copied from an
' IElevageCapaciteEdition when the model is built and are exposed read-only through that same
' interface. With the fast serializer they are written after the base data and read back in the
' same fixed order.
Imports GallaTor.Objets.Editions
Imports System.Runtime.Serialization
Imports GallaTor.Objets.References
Imports GallaTor.FastSerializer

Namespace Elevage.Editions
    ''' <summary>
    ''' Modèle d'édition de l'Élevage
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ElevageModeleEdition
        Inherits BaseModeleEdition
        Implements IElevageCapaciteEdition

#Region " CHAMPS PRIVES "
        ''' <summary>
        ''' Written only by the capacity constructor and by InternalDeserializeOwnedData; nothing
        ''' else in the class changes them.
        ''' </summary>
        Private _TypeDocument As TypeDocEdit
        Private _CodeOrganisme As String
        Private _Annees As AnneeCollection
#End Region

#Region " CONSTRUCTEUR "
        ''' <summary>
        ''' Constructeur d'un modèle d'édition appliquant une capacité particulière
        ''' </summary>
        ''' <param name="capaciteModele">capacité de modèle</param>
        Public Sub New(ByVal capaciteModele As IElevageCapaciteEdition)
            ' VB requires MyBase.New to be the first statement, so the base receives the capacity
            ' before the null check below runs.
            MyBase.New(CType(capaciteModele, ICapaciteEdition))
            If capaciteModele Is Nothing Then Throw New ArgumentNullException("capaciteModele")
            With capaciteModele
                _TypeDocument = .TypeDocument
                _CodeOrganisme = .CodeOrganisme
                _Annees = .Annees
            End With
        End Sub

        ''' <summary>
        ''' Sets none of the three fields itself; inside this class they are restored only by
        ''' InternalDeserializeOwnedData.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " PROTECTED METHODS "
#Region " Serialization "
        <Security.SecurityCritical()> _
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Assert, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#End Region

#Region " METHODES INTERNES "
#Region " SerializedData "
        ''' <summary>
        ''' Writes the base data first, then TypeDocument as an Int32, then CodeOrganisme, then
        ''' Annees. InternalDeserializeOwnedData must read them back in this exact order with
        ''' matching types, or every later value is misread.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData( _
                ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData( _
                writer, context)
            writer.WriteOptimized(CInt(_TypeDocument))
            writer.WriteOptimized(_CodeOrganisme)
            writer.WriteObject(_Annees)
        End Sub
        Protected Overrides Sub InternalDeserializeOwnedData( _
                ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData( _
                reader, context)
            With reader
                ' The integer is cast back to TypeDocEdit without any check that it names a
                ' defined member.
                _TypeDocument = CType(.ReadOptimizedInt32(), TypeDocEdit)
                _CodeOrganisme = .ReadOptimizedString
                _Annees = CType(.ReadObject, AnneeCollection)
            End With
        End Sub

#End Region

#End Region

#Region " Propriétés "
        Public Overloads ReadOnly Property TypeDocument() As TypeDocEdit Implements IElevageCapaciteEdition.TypeDocument
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me._TypeDocument
            End Get
        End Property

        Public Overloads ReadOnly Property CodeOrganisme() As String Implements IElevageCapaciteEdition.CodeOrganisme
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me._CodeOrganisme
            End Get
        End Property

        Public Overloads ReadOnly Property Annees() As AnneeCollection Implements IElevageCapaciteEdition.Annees
            <System.Diagnostics.DebuggerStepThrough()> Get
                Return Me._Annees
            End Get
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Collection de modèles d'Elevage
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ElevageModeleEditionCollection
        Inherits BaseModeleEditionCollection(Of ElevageModeleEdition)

#Region " CONSTRUCTEURS "
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Builds the collection from an existing sequence of models, such as the result of a LINQ
        ''' query.
        ''' </summary>
        Public Sub New(ByVal queryResult As IEnumerable(Of ElevageModeleEdition))
            MyBase.New(queryResult)
        End Sub
#End Region

    End Class

End Namespace
