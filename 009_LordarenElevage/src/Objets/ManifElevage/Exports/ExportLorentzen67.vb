' Declares an export of the animals of an event for a catalogue produced in Word. It registers
' itself under TypeExportManifestation.CatalogueLorentzen67 with a label and a description. It
' enables only the Word route, with the .doc extension and filter, and proposes a default file
' name before the save dialog. ProcessExportWord receives the chosen group and target file and
' checks that both are present.
Namespace Objets.ManifElevage.Exports

    ''' <summary>
    ''' Declares no fields, so its serialization members only forward to the base.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ExportLorentzen67 : Inherits BaseExportManifElevage

#Region " Constructeurs "

        Public Sub New()
            MyBase.New(TypeExportManifestation.CatalogueLorentzen67, _
                       "67 - Liste des animaux pour catalogue (Lorentzen) sous Word", _
                       "Liste des bovins par section pour réaliser le catalogue de Lorentzen sous Word.")
        End Sub

#Region " Code spécifique à la sérialisation "

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

#End Region

#End Region

#Region " Accesseurs "

        ''' <summary>
        ''' This is the only export route enabled, and among the export methods only
        ''' ProcessExportWord is overridden.
        ''' </summary>
        Public Overrides ReadOnly Property CanExportWord() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportExcel() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportOther() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property FileExtension() As String
            Get
                Return "doc"
            End Get
        End Property

        Public Overrides ReadOnly Property Filter() As String
            Get
                Return "Document Word (*.doc)|*.doc"
            End Get
        End Property

        Public Overrides ReadOnly Property DialogTitle() As String
            Get
                Return "Enregistrer le catalogue des animaux pour Lorentzen sous ..."
            End Get
        End Property

#End Region

#Region " Fonctions "

        Protected Overrides Sub OnShowSaveFileDialog(ByVal e As ExportManifestationSaveDialogEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' Placed in the arguments before the base call so the base handler uses it as the
            ' proposed name.
            e.NomFichier = "Catalogue des animaux pour Lorentzen.doc"

            MyBase.OnShowSaveFileDialog(e)
        End Sub

        ''' <summary>
        ''' Both arguments are required; a missing one raises an ArgumentNullException that names
        ''' it.
        ''' </summary>
        Protected Overrides Sub ProcessExportWord(ByVal grp As Groupe, ByVal fichier As System.IO.FileInfo)
            If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
            If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")

        End Sub

#End Region

    End Class

End Namespace
