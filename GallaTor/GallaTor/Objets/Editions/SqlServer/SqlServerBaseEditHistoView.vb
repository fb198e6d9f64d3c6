Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer

Namespace GallaTor.Objets.Editions.SqlServer

    ''' <summary>
    ''' Base of the views of the edition history stored in SQL Server: one printing (rank) of one
    ''' document (<see cref="InternalEditHisto"/>). Storing or deleting the view stores the
    ''' document; derived classes give the recipient and read the view rows.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class SqlServerBaseEditHistoView
        Inherits BaseEditHistoView

        Private _EditHisto As SqlServerBaseEditHisto
        Private _Rang As Byte

#Region " Constructeurs "

        ''' <summary>View of the printing of rank <paramref name="rang"/> of <paramref name="editHisto"/>.</summary>
        Protected Sub New(ByVal editHisto As SqlServerBaseEditHisto, ByVal rang As Byte)
            MyBase.New()
            If editHisto Is Nothing Then Throw New ArgumentNullException("editHisto")
            CreateView(editHisto, rang)
            If editHisto.Id > 0 Then SetPersistentDataLoaded()
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteObject(_EditHisto)
            writer.Write(_Rang)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            _EditHisto = DirectCast(reader.ReadObject(), SqlServerBaseEditHisto)
            _Rang = reader.ReadByte()
        End Sub

#End Region

#Region " Vue "

        ''' <summary>Makes the view show the printing of rank <paramref name="rang"/> of <paramref name="editHisto"/>.</summary>
        Protected Sub CreateView(ByVal editHisto As SqlServerBaseEditHisto, ByVal rang As Byte)
            _EditHisto = editHisto
            _Rang = rang
        End Sub

        ''' <summary>The document of the history the view shows.</summary>
        Protected Friend ReadOnly Property InternalEditHisto As SqlServerBaseEditHisto
            Get
                Return _EditHisto
            End Get
        End Property

        ''' <summary>The printing the view shows, Nothing if the document has no such rank.</summary>
        Protected ReadOnly Property InternalSuivi As IEditHistoSuivi
            Get
                If _EditHisto Is Nothing Then Return Nothing
                Dim suivis As IReadOnlyList(Of IEditHistoSuivi) = _EditHisto.Suivis
                If suivis Is Nothing Then Return Nothing
                Return suivis.FirstOrDefault(Function(s) s.Rang = _Rang)
            End Get
        End Property

        ''' <summary>Identifier of the document in the history.</summary>
        Public ReadOnly Property Id As Integer
            Get
                If _EditHisto Is Nothing Then Return -1
                Return _EditHisto.Id
            End Get
        End Property

        Public ReadOnly Property ExternalLink As BaseEditLinkedObject
            Get
                If _EditHisto Is Nothing Then Return Nothing
                Return _EditHisto.ExternalLink
            End Get
        End Property

        Public Overrides ReadOnly Property Rang As Byte
            Get
                Return _Rang
            End Get
        End Property

        Public Overrides ReadOnly Property DateHeureEdition As Date
            Get
                Dim suivi As IEditHistoSuivi = InternalSuivi
                If suivi Is Nothing Then Return Date.MinValue
                Return suivi.DateHeureEdition
            End Get
        End Property

        Public Overrides ReadOnly Property Modele As BaseModeleEdition
            Get
                If _EditHisto Is Nothing Then Return Nothing
                Return _EditHisto.Modele
            End Get
        End Property

        ''' <summary>Code of the document model printed (0 without a document).</summary>
        Public ReadOnly Property CodeModele As Integer
            Get
                If _EditHisto Is Nothing Then Return 0
                Return _EditHisto.CodeModele
            End Get
        End Property

        ''' <summary>Whether the printing shown is the last one of its document.</summary>
        Public Overrides ReadOnly Property EstDernierRang As Boolean
            Get
                If _EditHisto Is Nothing OrElse _EditHisto.Suivis Is Nothing Then Return False
                Return _EditHisto.Suivis.All(Function(s) s.Rang <= _Rang)
            End Get
        End Property

        Public Overrides ReadOnly Property IsDefinedEdit As Boolean
            Get
                Return _EditHisto IsNot Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property IsDefinedSuivi As Boolean
            Get
                Return InternalSuivi IsNot Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property SuiviReponse As Boolean
            Get
                Dim suivi As IEditHistoSuivi = InternalSuivi
                Return suivi IsNot Nothing AndAlso suivi.SuiviReponse
            End Get
        End Property

        Public Overrides ReadOnly Property CodeReponse As String
            Get
                Dim suivi As IEditHistoSuivi = InternalSuivi
                If suivi Is Nothing Then Return String.Empty
                Return suivi.CodeReponse
            End Get
        End Property

        ''' <summary>
        ''' Records the answer <paramref name="codeReponse"/> on the printing shown; the view is then
        ''' to be stored (it stores its document).
        ''' </summary>
        Friend Sub EnregistreReponse(ByVal codeReponse As String)
            Dim suivi As IEditHistoSuivi = InternalSuivi
            If suivi Is Nothing Then Return
            OnPropertyChanging("CodeReponse")
            suivi.CodeReponse = codeReponse
            suivi.DateReponse = Date.Now
            OnPropertyChanged("CodeReponse")
        End Sub

#End Region

    End Class

End Namespace
