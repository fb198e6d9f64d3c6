Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

Namespace GallaTor.Xml

    ''' <summary>
    ''' An XML document embedded as a resource of an assembly, read when the object is created.
    ''' The resource is found by its full name or by the end of its name (the file name given).
    ''' <see cref="XmlDocument"/> is Nothing when the assembly has no such resource.
    ''' </summary>
    Public MustInherit Class BaseXmlRessourceFile

        Private ReadOnly _Assembly As Assembly
        Private ReadOnly _RessourceName As String
        Private _XmlDocument As XDocument

        Protected Sub New(ByVal ass As Assembly, ByVal ressourceName As String)
            If ass Is Nothing Then Throw New ArgumentNullException("ass")
            If String.IsNullOrEmpty(ressourceName) Then Throw New ArgumentNullException("ressourceName")
            _Assembly = ass
            _RessourceName = ressourceName
            _XmlDocument = LoadDocument()
        End Sub

        ''' <summary>Name of the resource, as given.</summary>
        Public ReadOnly Property RessourceName As String
            Get
                Return _RessourceName
            End Get
        End Property

        ''' <summary>The XML document read from the resource.</summary>
        Protected ReadOnly Property XmlDocument As XDocument
            Get
                Return _XmlDocument
            End Get
        End Property

        ''' <summary>Reads the document from the resource again.</summary>
        Protected Sub ResetXmlDocument()
            _XmlDocument = LoadDocument()
        End Sub

        Private Function LoadDocument() As XDocument
            Dim fullName As String = _Assembly.GetManifestResourceNames().FirstOrDefault(
                Function(n) String.Equals(n, _RessourceName, StringComparison.OrdinalIgnoreCase) OrElse
                            n.EndsWith("." & _RessourceName, StringComparison.OrdinalIgnoreCase))
            If fullName Is Nothing Then Return Nothing
            Using stream As Stream = _Assembly.GetManifestResourceStream(fullName)
                Return XDocument.Load(stream)
            End Using
        End Function

    End Class

End Namespace
