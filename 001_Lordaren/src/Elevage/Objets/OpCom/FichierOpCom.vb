Option Explicit On
Option Infer Off

Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.FastSerializer
Imports System.Drawing
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Security

Namespace Elevage.Objets.OpCom

    ''' <summary>
    ''' A weekly import file: file path, movement type, ISO week and processing status, which always
    ''' starts as NonTraite.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class FichierOpCom
        Inherits BaseEntity

#Region " Privates "

        Private _Fichier As FileInfo
        Private _TypeMvt As TypeMouvementOpCom
        Private _Semaine As Semaine
        Private _Statut As StatutFichierOpCom

#End Region

#Region " Constructors "

        Public Sub New(ByVal file As FileInfo, _
                       ByVal tMvt As TypeMouvementOpCom, _
                       ByVal sem As Semaine)

            ' Nothing is checked here. File and week must be set before serialization or
            ' IdentiteEntiteMetier is used, or those throw NullReferenceException.
            _Fichier = file
            _TypeMvt = tMvt
            _Semaine = sem
            _Statut = StatutFichierOpCom.NonTraite

        End Sub

        ''' <summary>
        ''' Charge un fichier d'import OpCom depuis un nom de fichier complet.
        ''' </summary>
        ''' <param name="fileName">Nom de fichier.</param>
        ''' <param name="tMvt">Type de mouvement OpCom.</param>
        ''' <param name="mode">Mode de recherche des fichiers OpCom.</param>
        Friend Sub New(ByVal fileName As String, _
                       ByVal tMvt As TypeMouvementOpCom, _
                       ByVal mode As FindFilesOpComMode)

            _Fichier = New FileInfo(fileName)
            _TypeMvt = tMvt

            Select Case mode

                Case FindFilesOpComMode.NonDefini

                    Throw New ArgumentException("Le mode de recherche n'est pas défini.", "mode")

                Case FindFilesOpComMode.StructureAnneeSemaine

                    ' Mode à la racine de l'OpCom du site.
                    ' On déduit la semaine du nom du répertoire parent, et son année du parent du parent
                    ' <RACINE_SITE>\<ANNEE>\<SEMAINE>
                    Dim dirSemaine As DirectoryInfo = _Fichier.GetParentDirectory(0)
                    ' Only the last four characters of the year folder name and the last two of
                    ' the week folder name are used. For example, folders "An_YYYY" and "Sem07"
                    ' give "YYYY-W07". The week folder name must therefore end with two digits.
                    Dim dirAnnee As DirectoryInfo = _Fichier.GetParentDirectory(1)
                    _Semaine = New Semaine("{0}-W{1}".ToFormatInvariant(dirAnnee.Name.Right(4), _
                                                                        dirSemaine.Name.Right(2)))

                Case Else

                    Throw New ArgumentException("La valeur {0} de mode de recherche n'est pas reconnue.".ToFormatInvariant(mode), _
                                                "mode")

            End Select

            _Statut = StatutFichierOpCom.NonTraite

        End Sub

#End Region

#Region " IDeserializationCallback & ISerializable Implementations "

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region " IFastSerializable "

        ''' <summary>
        ''' Sérialise les données propres du fichier d'import OpCom dans un <see cref="SerializationWriter"/>.
        ''' </summary>
        ''' <param name="writer">Le flux de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation (peut être <b>Nothing</b>).</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            ' Order and types must match InternalDeserializeOwnedData. The enums are stored as
            ' Int32, so renumbering them changes the meaning of existing data.
            writer.WriteOptimized(_Fichier.FullName)
            writer.WriteOptimized(CInt(_TypeMvt))
            ' The week is stored as its ISO notation and rebuilt from that string by the Semaine
            ' constructor.
            writer.WriteOptimized(_Semaine.NotationISO)
            writer.WriteOptimized(CInt(_Statut))

        End Sub

        ''' <summary>
        ''' Désérialise les données propres du fichier d'import OpCom depuis un <see cref="SerializationReader"/>.
        ''' </summary>
        ''' <param name="reader">Le flux de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation (peut être <b>Nothing</b>).</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                _Fichier = New FileInfo(.ReadOptimizedString())
                _TypeMvt = DirectCast(.ReadOptimizedInt32(), TypeMouvementOpCom)
                _Semaine = New Semaine(.ReadOptimizedString())
                _Statut = DirectCast(.ReadOptimizedInt32(), StatutFichierOpCom)

            End With

        End Sub

#End Region

#Region " BaseEntity Overrides "

        ''' <summary>
        ''' Retourne le libellé de l'objet métier est courant.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Fichier d'import OpCom"
            End Get
        End Property

        ''' <summary>
        ''' Retourne l'identité métier de l'objet métier est courant.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me.Fichier.FullName
            End Get
        End Property

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Fichier d'import OpCom.
        ''' </summary>
        Public ReadOnly Property Fichier() As System.IO.FileInfo
            Get
                Return _Fichier
            End Get
        End Property

        ''' <summary>
        ''' Fichier d'import OpCom.
        ''' </summary>
        Public ReadOnly Property FichierEllipsis() As String
            Get
                If _Fichier IsNot Nothing Then
                    Return _Fichier.ToEllipsedString(2)
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Type de mouvement OpCom (entrée ou sortie).
        ''' </summary>
        Public ReadOnly Property TypeMouvement() As TypeMouvementOpCom
            Get
                Return _TypeMvt
            End Get
        End Property

        ''' <summary>
        ''' Type de mouvement OpCom (libellé explicite).
        ''' </summary>
        Public ReadOnly Property LibelleTypeMouvement() As String
            Get
                If _TypeMvt = TypeMouvementOpCom.Entree Then
                    Return "Entrée"
                ElseIf _TypeMvt = TypeMouvementOpCom.Sortie Then
                    Return "Sortie"
                End If

                ' Any value other than Entree or Sortie gives an empty label.
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Semaine d'import.
        ''' </summary>
        Public ReadOnly Property Semaine() As Semaine
            Get
                Return _Semaine
            End Get
        End Property

        ''' <summary>
        ''' Semaine d'import (libellé explicite).
        ''' </summary>
        Public ReadOnly Property LibelleSemaine() As String
            Get
                If _Semaine Is Nothing Then
                    Return String.Empty
                End If

                ' The week number is padded to two digits: year YYYY, week 7 gives "YYYY - 07".
                Return "{0} - {1:00}".ToFormatInvariant(_Semaine.NumeroAnnee, _
                                                       _Semaine.NumeroSemaine)
            End Get
        End Property

        ''' <summary>
        ''' Statut global du fichier.
        ''' </summary>
        Public ReadOnly Property Statut() As StatutFichierOpCom
            Get
                Return _Statut
            End Get
        End Property

        Public ReadOnly Property ImageStatut() As Bitmap
            Get
                Dim statutRes As Bitmap
                ' The blank 16x16 bitmap is disposed at the end of the Using block. NonTraite and
                ' unknown statuses therefore get a copy of it, created on every read.
                Using statutBmp As New Bitmap(16, 16)

                    Select Case _Statut

                        Case StatutFichierOpCom.NonTraite
                            statutRes = New Bitmap(statutBmp)

                        Case StatutFichierOpCom.Traite
                            statutRes = My.Resources.Lordaren_Elevage_Objets_OpCom.Accept

                        Case StatutFichierOpCom.EnCours
                            statutRes = My.Resources.Lordaren_Elevage_Objets_OpCom.Hourglass

                        Case StatutFichierOpCom.EnErreur
                            statutRes = My.Resources.Lordaren_Elevage_Objets_OpCom.Exclamation

                        Case Else
                            statutRes = New Bitmap(statutBmp)

                    End Select

                End Using

                Return statutRes
            End Get
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Défini la valeur du statut à "NonTraite".
        ''' </summary>
        Public Sub ResetStatut()
            SetStatut(StatutFichierOpCom.NonTraite)
        End Sub

        ''' <summary>
        ''' Défini la valeur du statut.
        ''' </summary>
        ''' <param name="value">Nouvelle valeur du statut.</param>
        Friend Sub SetStatut(ByVal value As StatutFichierOpCom)

            ' Both names are notified because ImageStatut is derived from Statut.
            OnPropertyChanging(New String() {"Statut", "ImageStatut"})

            _Statut = value

            ' An InvalidOperationException raised while notifying is ignored; the new status is
            ' already stored at that point.
            Try
                OnPropertyChanged(New String() {"Statut", "ImageStatut"})
            Catch ex As InvalidOperationException

            End Try

        End Sub

        ''' <summary>
        ''' Archive le contenu du fichier OpCom, après son traitement.
        ''' </summary>
        ''' <returns>True si le fichier a bien été archivé, False sinon.</returns>
        Public Function Archiver() As Boolean

            ' Only a file whose status is Traite is archived; otherwise nothing is moved.
            If _Statut <> StatutFichierOpCom.Traite Then
                Return False
            End If

            Dim newFileName As String = _Fichier.FullName

            ' Remplacer l'extension actuelle par ".old"
            newFileName = Path.ChangeExtension(newFileName, ".old")

            ' Archivage du contenu
            File.Move(_Fichier.FullName, newFileName)

            ' Assigned directly, so unlike SetStatut, no change notification is raised.
            _Statut = StatutFichierOpCom.NonTraite
            Return True

        End Function

#End Region

    End Class

End Namespace
