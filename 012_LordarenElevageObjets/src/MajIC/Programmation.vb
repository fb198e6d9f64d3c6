Imports System.Runtime.Serialization

Imports GallaTor.Error
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Imports Lordaren.Belterex.Data
Imports GallaTor.FastSerializer
Imports GallaTor.UI.Core
Imports Microsoft.Data.SqlClient

Namespace MajIC

    ''' <summary>Classe métier représentant une Programmation MAJIC</summary>
    <Serializable()> _
    Public NotInheritable Class Programmation
        Inherits BelterexUpdatableDataEntity
        Implements ICopyable(Of Programmation)

#Region " Attributs privés "

        ''' <summary>
        ''' No own key is read from the row. Reading and reloading go by the triple of element code,
        ''' program code and user name.
        ''' </summary>
        Private _CdProg As String
        Private _CdElement As Integer
        Private _NomUtilisateur As String

#End Region

#Region " Constructeurs "

        ''' <summary>Constructeur par défaut</summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>Constructeur avec spécification des valeurs initiales</summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>Constructeur de désérialisation</summary>
        Private Sub New _
            (ByVal info As System.Runtime.Serialization.SerializationInfo, _
             ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " GetObjectData "

        ''' <summary>Sérialisation</summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData _
         (ByVal info As System.Runtime.Serialization.SerializationInfo, _
          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        ''' <summary>Sauvegarder des données propres à cette classe avec un serialiseur rapide</summary>
        Protected Overrides Sub InternalSerializeOwnedData _
            (ByVal writer As SerializationWriter, ByVal context As Object)

            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            'Serialisation des infos de la super-classe
            MyBase.InternalSerializeOwnedData(writer, context)

            'Serialisation des infos de cette classe
            With writer
                ' The write order must match InternalDeserializeOwnedData field for field, or
                ' every value read after a mismatch shifts.
                .WriteOptimized(_CdProg)
                .WriteOptimized(_CdElement)
                .WriteOptimized(_NomUtilisateur)
                ' The lazy-load flag and the loaded Element are stored, so a deserialized copy
                ' does not query again.
                .Write(_Loaded_Element)
                .WriteObject(_Element)

            End With

        End Sub


        ''' <summary>Restaurer des données avec un désérialiseur rapide</summary>
        Protected Overrides Sub InternalDeserializeOwnedData _
            (ByVal reader As SerializationReader, ByVal context As Object)

            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If

            'Désérialisation des données de la super-classe
            MyBase.InternalDeserializeOwnedData(reader, context)

            'Désérialisation des données de cette classe
            With reader
                _CdProg = .ReadOptimizedString()
                _CdElement = .ReadOptimizedInt32()
                _NomUtilisateur = .ReadOptimizedString()
                _Loaded_Element = .ReadBoolean()
                _Element = CType(.ReadObject(), Element)

            End With

        End Sub

#End Region

#Region " Implémentation ICopyable "

        ''' <summary>Copier un objet</summary>
        Public Shadows Function Copy() As Programmation Implements ICopyable(Of Programmation).Copy
            'Utilisation de la méthode de clonage par défaut
            Return CType(CopyCore(), Programmation)
        End Function

#End Region

#Region " Propriétés "

        ''' <summary>Code de l'élément associé à cette programmation</summary>
        Public Property CodeElement() As Integer
            Get
                Return (_CdElement)
            End Get
            Set(ByVal value As Integer)
                ' Events fire only on a real change, Changing before assignment and Changed after.
                ' The other setters follow the same pattern.
                If (Not Object.Equals(_CdElement, value)) Then
                    OnPropertyChanging("CodeElement")
                    _CdElement = value
                    _Element = Nothing
                    _Loaded_Element = False
                    OnPropertyChanged("CodeElement")
                End If
            End Set
        End Property

        ''' <summary>Identifiant du programme</summary>
        Public Property CodeProgramme() As String
            Get
                Return (_CdProg)
            End Get
            Set(ByVal value As String)
                If (Not Object.Equals(_CdProg, value)) Then
                    OnPropertyChanging("CodeProgramme")
                    _CdProg = value
                    OnPropertyChanged("CodeProgramme")
                End If
            End Set
        End Property

        ''' <summary>Nom de l'utilisateur programmant, ou "[vide]" si aucun.</summary>
        Public Property NomUtilisateur() As String
            Get
                Return (_NomUtilisateur)
            End Get
            Set(ByVal value As String)
                If (Not Object.Equals(_NomUtilisateur, value)) Then
                    OnPropertyChanging("NomUtilisateur")
                    _NomUtilisateur = value
                    OnPropertyChanged("NomUtilisateur")
                End If
            End Set
        End Property

#End Region

#Region " Propriétés liées "

        ''' <summary>Element associé à cette programmation.</summary>
        Public ReadOnly Property Element() As Element
            Get
                LoadRelatedElement()
                Return (_Element)
            End Get
        End Property
        Private _Loaded_Element As Boolean
        Private _Element As Element
        ''' <summary>Chargement différé de l'Element lié</summary>
        Private Sub LoadRelatedElement()
            If (Not _Loaded_Element) Then
                ' The cache is keyed by the flag, which setting CodeElement clears so Element is
                ' refreshed. When nothing is found the flag stays False and the next access queries
                ' again.
                _Element = Element.Load(_CdElement)
                If (Not _Element Is Nothing) Then
                    _Loaded_Element = True
                End If
            End If
        End Sub

#End Region

#Region " Chargement "

        ''' <summary>Lecture des données dans la base avec un DataReader</summary>
        Private Shared Function ReadData _
            (ByVal cdElement As Integer, ByVal cdProg As String, ByVal nomUtil As String) As DataRow
            'Demander le chargement de cet objet à la couche Data, exploitant ADO.NET
            Dim dr As DataRow = BelterexDataWorker.NewInstance().GetDataRow _
                (CommandType.StoredProcedure, _
                 "progs.sp_get_MAJIC_PROG", _
                 New SqlParameter("@CdElement", cdElement), New SqlParameter("@CdProg", cdProg), New SqlParameter("@NomUtil", nomUtil))
            Return (dr)
        End Function

        ''' <summary>Créer et charger l'objet métier représentant une entité </summary>
        Public Shared Function Load(ByVal cdElement As Integer, ByVal cdProg As String, ByVal nomUtil As String) As Programmation
            ' A Nothing or empty name is replaced by "[vide]" before the lookup, so the stored
            ' procedure receives that placeholder.
            If (String.IsNullOrEmpty(nomUtil)) Then
                nomUtil = "[vide]"
            End If
            Dim dr As DataRow = ReadData(cdElement, cdProg, nomUtil)
            If (dr Is Nothing) Then
                Return (Nothing)
            Else
                Return (New Programmation(dr, 1))
            End If
        End Function

        ''' <summary>Relire la ligne de données de cette entité</summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Passes the name as stored, without the "[vide]" substitution done in Load. A
                ' NULL NomUtil is held as an empty string.
                Return ReadData(CodeElement, CodeProgramme, NomUtilisateur)
            End Get
        End Property


#End Region

#Region " Sauvegarde "

        ''' <summary>Sauvegarder en base cette entité métier</summary>
        ''' <returns>True si l'entité a pu être sauvegardée</returns>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean

            ' procedure de mise a jour (création,nodification, suppression)
            Dim pMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
            ' Declared widths are 1 character for the mode, 2 for the program code and 20 for the
            ' user name. Longer strings are cut to these sizes when sent.
            Dim pCdProg As New SqlParameter("@CdProg", SqlDbType.Char, 2)
            Dim pCdElement As New SqlParameter("@CdElement", SqlDbType.Int)
            Dim pNomUtil As New SqlParameter("@NomUtil", SqlDbType.VarChar, 20)

            pMode.Value = FillParameter(mode)
            pCdProg.Value = FillParameter(CodeProgramme)
            pCdElement.Value = FillParameter(CodeElement)
            pNomUtil.Value = FillParameter(NomUtilisateur)

            ' Execute la commande avec l'enumerable de ligne
            Dim qr As QueryResult = ExecuteNonQuery _
                (CommandType.StoredProcedure, "progs.Action_MAJIC_PROG", pMode, pCdElement, pCdProg, pNomUtil)
            ' Whether the save succeeded is decided from the query result, which this method
            ' returns unchanged.
            Return (ProcessEntityWithUpdateResults(qr))

        End Function

#End Region

#Region " Affichage "

        ''' <summary>Remplir cette classe d'affaire à partir d'un DataRow (Appelée dans Load et dans Reload)</summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            'Valider les paramètres
            If (dRow Is Nothing) Then
                Throw (New ArgumentNullException("dRow"))
            End If

            'Charger les attributs à partir des valeurs de la ligne
            _CdProg = dRow.Item("CdProg").ToString
            ' A DBNull CdProg becomes an empty string through ToString, which validation then
            ' refuses. A DBNull CdElement makes CInt throw.
            _CdElement = CInt(dRow.Item("CdElement"))
            _NomUtilisateur = If(Not dRow.IsNull("NomUtil"), dRow.Item("NomUtil").ToString(), String.Empty)

            ' Both are cleared so Element reloads for this row's CdElement on next access.
            _Element = Nothing
            _Loaded_Element = False

        End Sub

#End Region

#Region " ValidationDonnees "

        ''' <summary>Valider les données de cet objet métier avant la Sauvegarde</summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            MyBase.OnValidating(e)

            'Valider les paramètres
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            ' The first failed rule shows one warning and stops validation.
            If (String.IsNullOrEmpty(_CdProg) = True) Then ' le code programme est obligatoire
                UserMessage.MessageWarning _
                    (WarnTitleSaisieIncomplete, _
                     "Le code du programme est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If (_CdElement = 0) Then
                UserMessage.MessageWarning _
                (WarnTitleSaisieIncomplete, _
                 "Le code de l'élément rattaché est obligatoire !")
                e.Validated = False
            End If


        End Sub

#End Region

#Region " Représentation textuelle "

        ''' <summary>Identification unique de cette entité</summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' For example, program "P1" with element 42 gives "P1 - Elt:42".
                Return ("{0} - Elt:{1}".ToFormatInvariant(_CdProg, _CdElement.ToNumberInvariantString))
            End Get
        End Property

        ''' <summary>Libellé du Type de l'objet affiché dans cet EntitéMétier</summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return ("Programmation MAJIC")
            End Get
        End Property

#End Region

    End Class

End Namespace
