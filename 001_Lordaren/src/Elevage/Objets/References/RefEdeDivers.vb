' Defines a generic reference entry keyed by a code and a value, plus a collection of the entries
' for one code. Entities are built from rows returned by stored procedures: one entry by code and
' value, or all entries of a code through the collection's InternalLoad. LoadOnly and LoadExclude
' filter in memory: they load the whole list for the code, index it by value in a private
' dictionary, then keep or drop the requested values. The entity declares no fields of its own;
' code, value, label and order are stored through the base class setters.
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.References
<Serializable()> _
Public Class RefEdeDivers
    Inherits GallaTor.Objets.References.BaseRefDivers
    Implements ICopyable(Of RefEdeDivers)

#Region " Constructeur "

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Used by Load with position 1 for the single row returned by ReadData.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, _
                    ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Builds an entry in memory from its code, value and label, without reading the database.
    ''' </summary>
    Public Sub New(ByVal codeRef As String, _
                   ByVal valRef As String, _
                   ByVal libRef As String)
        MyBase.New(codeRef, valRef, libRef)
    End Sub

    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                      ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                                       ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Public Function Copy() As RefEdeDivers Implements ICopyable(Of RefEdeDivers).Copy
        Return DirectCast(CopyCore(), RefEdeDivers)
    End Function

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Retourne le DataRow complémentaire nécessaire à la mise à jour de l'Entité.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
        Get
            ' Re-reads the stored row using the current code and value, which together form the
            ' key of the entry.
            Return ReadData(CodeRef, ValRef)
        End Get
    End Property

#End Region

#Region " Méthodes "

#Region " Structures d'Entité "

    ''' <summary>
    ''' The text columns go through ToString, so a DBNull becomes an empty string. A null Ordre
    ''' becomes 0, and a non-null Ordre that cannot be converted makes CInt throw.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, _
                                                  ByVal rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        Me.SetCodeRef(dRow("CodeRef").ToString())
        Me.SetValeurRef(dRow("ValRef").ToString())
        Me.SetLibelleRef(dRow("LibRef").ToString())
        If Not dRow.IsNull("Ordre") Then
            Me.SetOrdre(CInt(dRow("Ordre")))
        Else
            Me.SetOrdre(0)
        End If
    End Sub

#End Region

#Region " Informations d'Entité "

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Références diverses (EDE)"
        End Get
    End Property

#End Region

#Region " Data "

    ''' <summary>
    ''' Procède à la lecture des données persistantes pour une Entité RefDivers dont les données membres sont renseignées.
    ''' </summary>
    Private Shared Function ReadData(ByVal codeRef As String, _
                                     ByVal valRef As String) As DataRow
        ' Création du Worker d'accès aux données
        Dim itemDataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        ' Obtention du DataRow des données ré-chargées
        Return itemDataWorker.GetDataRow(CommandType.StoredProcedure, "ref.sp_get_REF_DIVERS", _
                                         New SqlParameter("@CodeRef", codeRef), _
                                         New SqlParameter("@ValRef", valRef))
    End Function

#End Region

#Region " Chargements "

    ''' <summary>
    ''' Shadows hides the base class's Load of the same name. The method returns Nothing when no row
    ''' matches the code and value pair.
    ''' </summary>
    Protected Shared Shadows Function Load(ByVal codeRef As String, _
                                           ByVal valRef As String) As RefEdeDivers

        ' Création d'un DataTable et chargement des enregistrements...
        Dim dRow As DataRow = ReadData(codeRef, valRef)
        ' Création de l'Entité à partir du DataRow et retour de ce nouvel objet
        If dRow IsNot Nothing Then
            Return New RefEdeDivers(dRow, 1)
        Else
            Return Nothing
        End If

    End Function

#End Region

#End Region

End Class


''' <summary>
''' Collection of the entries for a single code. It has no update support and derives directly from
''' the core entity collection.
''' </summary>
<Serializable()> _
Public NotInheritable Class RefEdeDiversCollection
    Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of RefEdeDivers)

#Region " Structures "

    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                    ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                                       ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Méthodes "

#Region " Chargements "

    Public Shared Function NewInstance() As RefEdeDiversCollection
        Return New RefEdeDiversCollection()
    End Function

    Public Shared Function NewInstance(ByVal queryResult As Generic.IEnumerable(Of RefEdeDivers)) As RefEdeDiversCollection
        Dim coll As RefEdeDiversCollection = NewInstance()
        coll.InitializeCollection(queryResult)
        Return coll
    End Function

    Public Shared Function Load(ByVal codeRef As String) As RefEdeDiversCollection
        Return InternalLoad(codeRef, Nothing)
    End Function

    Public Shared Function Load(ByVal codeRef As String, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefEdeDiversCollection
        Return InternalLoad(codeRef, handler)
    End Function

    ''' <summary>
    ''' Returns Nothing when no value is given or when the code has no entries. Otherwise, entries
    ''' follow the order of the requested values, unknown values are skipped and a repeated value is
    ''' added twice. Example: with stored values A, B and C, a request for "B", "X", "A" returns B
    ''' then A.
    ''' </summary>
    Public Shared Function LoadOnly(ByVal codeRef As String, _
                                    ByVal ParamArray sOnlyValRef As String()) As RefEdeDiversCollection
        If sOnlyValRef Is Nothing OrElse _
           sOnlyValRef.Length = 0 Then Return Nothing
        Dim dico As RefEdeDiversDictionary = RefEdeDiversDictionary.Load(codeRef)
        If dico Is Nothing OrElse dico.Count = 0 Then Return Nothing
        Dim coll As RefEdeDiversCollection = RefEdeDiversCollection.NewInstance()
        For Each sVal As String In sOnlyValRef
            If dico.ContainsKey(sVal) Then coll.Add(dico.Item(sVal))
        Next
        Return coll
    End Function

    ''' <summary>
    ''' With no exclusions the result is a plain Load, which may be an empty collection. Once
    ''' exclusions are given, a code with no entries returns Nothing instead.
    ''' </summary>
    Public Shared Function LoadExclude(ByVal codeRef As String, _
                                       ByVal ParamArray sExcludeValRef As String()) As RefEdeDiversCollection
        If sExcludeValRef Is Nothing OrElse _
           sExcludeValRef.Length = 0 Then Return RefEdeDiversCollection.Load(codeRef)
        Dim dico As RefEdeDiversDictionary = RefEdeDiversDictionary.Load(codeRef)
        If dico Is Nothing OrElse dico.Count = 0 Then Return Nothing
        For Each sVal As String In sExcludeValRef
            ' Removing a value that is not present does nothing. Example: stored values A, B and
            ' C, excluding "B" and "Z", leave A and C, in the order the dictionary enumerates its
            ' Values.
            dico.Remove(sVal)
        Next
        Return RefEdeDiversCollection.NewInstance(dico.Values)
    End Function

    Private Shared Function InternalLoad(ByVal codeRef As String, _
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefEdeDiversCollection
        Dim coll As RefEdeDiversCollection

        ' création du Worker de Data
        Dim itemDataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        coll = NewInstance()

        ' connexion des évènements de Data au processus de chargement des Entités liées...
        ConnectDataProcessingEvents(coll, itemDataWorker, handler)

        'appel de la méthode de lecture des données...
        Dim dt As DataTable = itemDataWorker.GetDataTable(handler, CommandType.StoredProcedure, _
                                                          "ref.sp_getcol_REF_DIVERS", _
                                                          New SqlParameter("@CodeRef", codeRef))
        If dt Is Nothing Then
            coll = Nothing
        Else
            ' Remplissage de la collection depuis le DataTable
            coll.Fill(True, dt)
        End If

        ' déconnexion des évènements de Data au processus de chargement des Entités liées...
        DisconnectDataProcessingEvents(coll, itemDataWorker, handler)

        Return coll
    End Function

#End Region

#End Region

#Region " Members "

    ''' <summary>
    ''' Objet permettant de limiter les données persistantes à charger pour un Ref. Divers.
    ''' </summary>
    <Serializable()> _
    Private NotInheritable Class RefEdeDiversDictionary
        Inherits Generic.Dictionary(Of String, RefEdeDivers)

#Region " Structures "

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Keys are each entry's ValRef, using the default case-sensitive string comparison.
        ''' Dictionary.Add throws if two loaded entries share the same ValRef.
        ''' </summary>
        Public Sub New(ByVal queryResult As System.Collections.Generic.IEnumerable(Of RefEdeDivers))
            For Each o As RefEdeDivers In queryResult
                MyBase.Add(o.ValRef, o)
            Next
        End Sub

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Chargements "

        ''' <summary>
        ''' Propagates Nothing from the collection load. An empty collection gives an empty
        ''' dictionary, which both LoadOnly and LoadExclude treat as no data.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal codeRef As String) As RefEdeDiversDictionary
            ' Chargement des couples Id + caption => structure Dictionary
            Dim coll As RefEdeDiversCollection = RefEdeDiversCollection.Load(codeRef)
            If coll Is Nothing Then Return Nothing
            Return New RefEdeDiversDictionary(coll)
        End Function

#End Region

    End Class

#End Region

End Class
End Namespace
