Imports System.Reflection

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' The catalogue of the document models of an application: every concrete publipostage
    ''' class derived from one of the base classes given (generic classes are compared by their
    ''' definition) is created once with its parameterless constructor, and the model built from it
    ''' (<see cref="InstancierModele"/>) is kept by code. The classes are looked for in the
    ''' assembly given and, when asked, in the loaded assemblies that reference it.
    ''' </summary>
    Public MustInherit Class BaseEditionsCatalogue(Of T As BaseModeleEdition)

        Private ReadOnly _Assembly As Assembly
        Private ReadOnly _SearchReferencingAssemblies As Boolean
        Private ReadOnly _BaseTypes As Type()
        ' Replaced as a whole by each build, so a reader never sees a build half done.
        Private _Dictionary As New Dictionary(Of Integer, T)
        ' Number of assemblies loaded in the domain when the models were last built.
        Private _LoadedAssemblyCount As Integer
        Private ReadOnly _LoadLock As New Object

        Protected Sub New(ByVal publipostagesAssembly As Assembly, ByVal searchReferencingAssemblies As Boolean, ByVal ParamArray baseTypes() As Type)
            If publipostagesAssembly Is Nothing Then Throw New ArgumentNullException("publipostagesAssembly")
            _Assembly = publipostagesAssembly
            _SearchReferencingAssemblies = searchReferencingAssemblies
            _BaseTypes = If(baseTypes, New Type() {}).Where(Function(t) t IsNot Nothing).Select(Function(t) If(t.IsGenericType, t.GetGenericTypeDefinition(), t)).ToArray()
        End Sub

        ''' <summary>The model of the documents printed by <paramref name="publipostage"/>.</summary>
        Protected MustOverride Function InstancierModele(ByVal publipostage As Object) As T

        ''' <summary>
        ''' The models loaded, by code. When referencing assemblies are searched, the models are
        ''' built again once more assemblies are loaded: a site's publipostages count as soon as its
        ''' assembly is loaded, whenever the catalogue was first built.
        ''' </summary>
        Protected ReadOnly Property Dictionary As Dictionary(Of Integer, T)
            Get
                If _SearchReferencingAssemblies AndAlso _LoadedAssemblyCount <> AppDomain.CurrentDomain.GetAssemblies().Length Then
                    SyncLock _LoadLock
                        If _LoadedAssemblyCount <> AppDomain.CurrentDomain.GetAssemblies().Length Then InternalLoadEditions()
                    End SyncLock
                End If
                Return _Dictionary
            End Get
        End Property

        ''' <summary>Full name of the assembly the catalogue was built for.</summary>
        Public ReadOnly Property AssemblyFullName As String
            Get
                Return _Assembly.FullName
            End Get
        End Property

        ''' <summary>The model of code <paramref name="idModele"/>, Nothing if there is none.</summary>
        Public Function GetEdition(ByVal idModele As Integer) As T
            Dim value As T = Nothing
            If Dictionary.TryGetValue(idModele, value) Then Return value
            Return Nothing
        End Function

        ''' <summary>(Re)builds the models from the publipostage classes found.</summary>
        Protected Sub InternalLoadEditions()
            Dim modeles As New Dictionary(Of Integer, T)
            Dim assemblyCount As Integer = AppDomain.CurrentDomain.GetAssemblies().Length
            For Each publipostageType As Type In FindPublipostageTypes()
                Dim publipostage As Object = Activator.CreateInstance(publipostageType)
                Try
                    Dim modele As T = InstancierModele(publipostage)
                    If modele IsNot Nothing AndAlso Not modeles.ContainsKey(modele.CodeModele) Then
                        modeles.Add(modele.CodeModele, modele)
                    End If
                Finally
                    Dim disposable As IDisposable = TryCast(publipostage, IDisposable)
                    If disposable IsNot Nothing Then disposable.Dispose()
                End Try
            Next
            _Dictionary = modeles
            _LoadedAssemblyCount = assemblyCount
        End Sub

        Private Function FindPublipostageTypes() As IEnumerable(Of Type)
            Dim assemblies As New List(Of Assembly) From {_Assembly}
            If _SearchReferencingAssemblies Then
                Dim name As String = _Assembly.GetName().Name
                For Each loaded As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                    If loaded IsNot _Assembly AndAlso Not loaded.IsDynamic AndAlso
                       loaded.GetReferencedAssemblies().Any(Function(r) String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)) Then
                        assemblies.Add(loaded)
                    End If
                Next
            End If
            Dim result As New List(Of Type)
            For Each asm As Assembly In assemblies
                Dim types As Type()
                Try
                    types = asm.GetTypes()
                Catch ex As ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                End Try
                For Each candidate As Type In types
                    If IsPublipostageType(candidate) Then result.Add(candidate)
                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' A type whose base class cannot be loaded (under Mono, a WPF window: Mono has no WPF) is
        ''' no publipostage.
        ''' </summary>
        Private Function IsPublipostageType(ByVal candidate As Type) As Boolean
            Try
                Return candidate.IsClass AndAlso Not candidate.IsAbstract AndAlso Not candidate.ContainsGenericParameters AndAlso
                       candidate.GetConstructor(Type.EmptyTypes) IsNot Nothing AndAlso DerivesFromBaseType(candidate)
            Catch ex As TypeLoadException
                Return False
            End Try
        End Function

        Private Function DerivesFromBaseType(ByVal candidate As Type) As Boolean
            Dim current As Type = candidate.BaseType
            While current IsNot Nothing
                Dim definition As Type = If(current.IsGenericType, current.GetGenericTypeDefinition(), current)
                If _BaseTypes.Contains(definition) Then Return True
                current = current.BaseType
            End While
            Return False
        End Function

    End Class

End Namespace
