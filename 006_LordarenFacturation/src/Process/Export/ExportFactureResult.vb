' Carries the outcome of an invoice export: the produced zip file and the collection of external
' third parties given at construction, both exposed read-only.
Imports Lordaren.ComptaMuse.Objets

Namespace Process.Export
    ''' <summary>
    ''' Status de l'export
    ''' </summary>
    ''' <remarks>En cas de problème sur les tiers externes, stoper l'export</remarks>
    Public NotInheritable Class ExportFactureResult

        Private _TiersExternes As TiersExterneMuseCollection
        Private _ZipFile As IO.FileInfo

        Sub New(fichierZip As IO.FileInfo, tiersPB As TiersExterneMuseCollection)
            _ZipFile = fichierZip
            _TiersExternes = tiersPB
        End Sub

        Public ReadOnly Property TiersExternes As TiersExterneMuseCollection
            Get
                Return _TiersExternes
            End Get
        End Property

        Public ReadOnly Property ZipFile As IO.FileInfo
            Get
                Return _ZipFile
            End Get
        End Property

        ''' <summary>
        ''' False both when no collection was given and when the collection is empty.
        ''' </summary>
        Public ReadOnly Property HasTiersExternes() As Boolean
            Get
                If TiersExternes Is Nothing Then
                    Return False
                Else
                    Return TiersExternes.Count > 0
                End If
            End Get
        End Property

        ''' <summary>
        ''' Success depends only on a zip file having been supplied, not on whether any external
        ''' third parties were reported.
        ''' </summary>
        Public ReadOnly Property Passed As Boolean
            Get
                Return ZipFile IsNot Nothing
            End Get
        End Property
    End Class

End Namespace
