' Builds one shared collection of every active export option, on first request and under a lock.
' The scan covers the executing assembly and each loaded assembly that references it. It
' instantiates every sealed subclass of BaseExportManifElevage and keeps the active ones keyed by
' IdExport, so the collection is ordered by ascending id. The public NewInstance returns that same
' instance on every call. An argument, not-supported or ambiguous-match error during the scan
' shows a message and leaves an empty collection, which is then cached like any other result.
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Security

Namespace Objets.ManifElevage
    ''' <summary>
    ''' Collection des options d'exportation multiples en série
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ExportManifElevageCollection
        Inherits BaseEntityCollection(Of BaseExportManifElevage)

        ''' <summary>
        ''' After the first build this instance is never rebuilt, so assemblies loaded afterwards
        ''' are never scanned.
        ''' </summary>
        Private Shared _Instance As ExportManifElevageCollection
        Private Shared ReadOnly _Mylock As New Object

        ''' <summary>
        ''' Constructeur privé par défaut : on ne peut pas l'appeler.
        ''' On utilise une méthode Factory
        ''' </summary>
        Private Sub New()

        End Sub

        ''' <summary>
        ''' Constructeur privé utilisé lors de la désérialisation.
        ''' </summary>
        ''' <param name="info">Information de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#Region "Serialisation"
        ''' <summary>
        ''' Sérialisation des données de la collection
        ''' </summary>
        ''' <param name="info">Serialization Info</param>
        ''' <param name="context">Streaming context</param>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub
#End Region

#Region "Shared Factories"
        ''' <summary>
        ''' Méthode Factory pour l'obtention d'instances de la classe
        ''' </summary>
        ''' <returns>une nouvelle collection d'entités</returns>
        Public Overloads Shared Function NewInstance() As ExportManifElevageCollection

            ' The lock ensures that concurrent first calls build the collection only once.
            SyncLock _Mylock

                If _Instance Is Nothing Then
                    ' SortedDictionary values enumerate in ascending key order. For example,
                    ' exports with IdExport 3, 1 and 2 appear in the order 1, 2, 3.
                    _Instance = NewInstance(LoadExports.Values)
                End If

                Return _Instance

            End SyncLock

        End Function

        Private Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BaseExportManifElevage)) As ExportManifElevageCollection
            Dim myNewInstance As New ExportManifElevageCollection
            myNewInstance.InitializeCollection(queryResult)
            Return myNewInstance
        End Function

        Private Shared Function LoadExports() As SortedDictionary(Of Integer, BaseExportManifElevage)

            Dim result As New SortedDictionary(Of Integer, BaseExportManifElevage)

            Dim exportType As BaseExportManifElevage
            Dim isExportType As Boolean
            ' FullName includes version, culture and public key token, so only assemblies
            ' referencing exactly this build are matched below.
            Dim assemblyName As String = Assembly.GetExecutingAssembly.FullName

            Try
                Dim assemblies As New List(Of String) From {assemblyName}

                ' Only assemblies already loaded into the current AppDomain are examined.
                For Each currAssembly As Assembly In AppDomain.CurrentDomain.GetAssemblies
                    For Each currAssemblyName As AssemblyName In currAssembly.GetReferencedAssemblies
                        If currAssemblyName.FullName = assemblyName Then
                            assemblies.Add(currAssembly.FullName)
                        End If
                    Next
                Next

                For Each assemblyNameItem As String In assemblies
                    For Each currType As Type In Assembly.Load(assemblyNameItem).GetTypes()

                        ' Le test d'objet valide : si la méthode CreateInstance retourne quelque
                        ' chose, alors c'est que le type est devenu utilisable
                        ' Ce code est inspiré de SiteMap de Microsoft (Reflector)
                        isExportType = False
                        ' A type qualifies only if it derives from BaseExportManifElevage and is
                        ' sealed; abstract or open intermediate classes are skipped.
                        If currType.IsSubClassOfType(GetType(BaseExportManifElevage)) _
                        And currType.IsSealed Then
                            isExportType = True
                        End If

                        If isExportType Then
                            Dim newEntity As Object = currType.CreateInstance

                            ' This InvalidOperationException is not one of the caught types, so it
                            ' propagates out of NewInstance and no instance is cached.
                            If newEntity Is Nothing Then
                                Throw New InvalidOperationException( _
                                                "Le type <{0}> n'a pa pu être chargé en vue de récupération de ses caractéristiques d'extraction." _
                                                .ToFormatInvariant(currType.FullName))
                            End If
                            exportType = DirectCast(newEntity, BaseExportManifElevage)

                            If exportType.Active Then
                                ' SortedDictionary.Add throws ArgumentException on a duplicate
                                ' key. If two active exports share an IdExport, the catch below
                                ' discards every export found so far.
                                result.Add(exportType.IdExport, exportType)
                            End If

                        End If
                    Next
                Next

            Catch argex As ArgumentException
                ' The empty dictionary replaces any partial result, and NewInstance caches the
                ' empty collection for the rest of the process.
                result = New SortedDictionary(Of Integer, BaseExportManifElevage)
                UserMessage.MessageException(argex)
            Catch notSuppEx As NotSupportedException
                result = New SortedDictionary(Of Integer, BaseExportManifElevage)
                UserMessage.MessageException(notSuppEx)
            Catch anbex As System.Reflection.AmbiguousMatchException
                result = New SortedDictionary(Of Integer, BaseExportManifElevage)
                UserMessage.MessageException(anbex)
            End Try

            Return result

        End Function

#End Region

    End Class

End Namespace
