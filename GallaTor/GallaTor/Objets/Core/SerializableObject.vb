Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.FastSerializer

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Objet dont l'état passe par le sérialiseur rapide : chaque niveau de la hiérarchie écrit ses
    ''' propres champs dans InternalSerializeOwnedData après ceux de sa base, et les relit dans le
    ''' même ordre dans InternalDeserializeOwnedData. La sérialisation standard (ISerializable) ne
    ''' transporte qu'un tableau d'octets, produit par ces deux méthodes.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SerializableObject
        Implements ISerializable, IDeserializationCallback

        Private Const OwnedDataKey As String = "OwnedData"

        ' Etat reçu par le constructeur de désérialisation, relu une fois l'objet construit.
        <NonSerialized()>
        Private _PendingData As Byte()
        <NonSerialized()>
        Private _PendingContext As Object

#Region " Constructeurs "
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Reçoit l'état écrit par <see cref="GetObjectData"/>. Les classes dérivées sérialisables
        ''' doivent déclarer ce constructeur et le chaîner. Les champs sont relus à la fin de la
        ''' désérialisation (OnDeserialization), une fois tous les constructeurs exécutés : les
        ''' initialiseurs de champs des classes dérivées n'écrasent donc pas les valeurs relues.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            If info Is Nothing Then Throw New ArgumentNullException("info")
            _PendingData = DirectCast(info.GetValue(OwnedDataKey, GetType(Byte())), Byte())
            _PendingContext = context.Context
        End Sub

        ''' <summary>
        ''' Relit l'état reçu par le constructeur de désérialisation. Sans effet ensuite.
        ''' </summary>
        Protected Sub OnDeserialization(ByVal sender As Object) Implements IDeserializationCallback.OnDeserialization
            If _PendingData Is Nothing Then Return
            Dim data() As Byte = _PendingData
            _PendingData = Nothing
            Using reader As New SerializationReader(data)
                reader.Context = _PendingContext
                _PendingContext = Nothing
                InternalDeserializeOwnedData(reader, reader.Context)
            End Using
        End Sub
#End Region

#Region " Sérialisation "
        <SecurityCritical()>
        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            If info Is Nothing Then Throw New ArgumentNullException("info")
            Using writer As New SerializationWriter()
                writer.Context = context.Context
                InternalSerializeOwnedData(writer, writer.Context)
                info.AddValue(OwnedDataKey, writer.ToArray())
            End Using
        End Sub

        ''' <summary>
        ''' Ecrit les champs propres à la classe. Une surcharge appelle d'abord la base.
        ''' </summary>
        Protected Overridable Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
        End Sub

        ''' <summary>
        ''' Relit les champs propres à la classe, dans l'ordre de leur écriture.
        ''' </summary>
        Protected Overridable Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
        End Sub

#End Region

#Region " Copie "
        ''' <summary>
        ''' Copie profonde : l'état sérialisé de l'instance est relu par le constructeur de
        ''' désérialisation d'une nouvelle instance du même type.
        ''' </summary>
        ''' <summary>Copie profonde typée (voir <see cref="CopyCore()"/>).</summary>
        Protected Function CopyCore(Of T As SerializableObject)() As T
            Return DirectCast(CopyCore(), T)
        End Function

        Protected Overridable Function CopyCore() As SerializableObject
            Dim context As New StreamingContext(StreamingContextStates.Clone)
            Dim info As New SerializationInfo(Me.GetType(), New FormatterConverter())
            GetObjectData(info, context)
            Dim copy As SerializableObject
            Try
                copy = DirectCast(Activator.CreateInstance(Me.GetType(), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic,
                                                           Nothing, New Object() {info, context}, Nothing), SerializableObject)
            Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
                Throw ex.InnerException
            End Try
            copy.OnDeserialization(Me)
            Return copy
        End Function
#End Region

    End Class

End Namespace
