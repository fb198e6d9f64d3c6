' Represents one read-only row of the circulation document inventory view, loaded by source and
' unique id through a stored procedure. Load reads the row and passes it to the private
' constructor, which leads to FillEntityFromDataRow; that method keeps the key, source, year,
' organisme and order number, then lets the base class read the rest. ReloadDataRow reruns the
' same query with the stored source and id. Saving is refused, since both the update worker and
' the save method throw NotSupportedException. Validation warns and fails when the document count
' is zero.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.References
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Objets

  Public NotInheritable Class InventaireDocCirc
    Inherits BaseMvtDocCirc

#Region " Ctor "

    ' Objet non modifiable
    Public Sub New()
      MyBase.New()
    End Sub

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      MyBase.New(dRow, rowPosition)
    End Sub

#End Region

#Region " Properties "

    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        ' Reloading repeats the single-row query with the source and id already held, so both must
        ' have been set by an earlier fill.
        Return InventaireDocCirc.ReadData(Me.SourceMvtDocCirc, Me.UniqueId)
      End Get
    End Property

    Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
      Get
        'Aucune sauvegarde
        Throw New NotSupportedException()
      End Get
    End Property

#End Region

#Region " Méthodes d'accès aux données "

    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
      'Aucune sauvegarde.
      Throw New NotSupportedException()
    End Function

    Private _SourceMvtDocCirc As SourceMvtDocCirc

    Private _Annee As Annee

    Private _Organisme As Organisme

    Private _NumCommande As Short

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

      ' Attention, relecture des données depuis V_INVENTAIRE_DOC_CIRC nécessaire.
      Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("UniqueId")))
      ' The column is converted to Int32 and then cast to the enum; the cast does not check the
      ' value, so an unmapped number is kept and later shows as the error label.
      Me._SourceMvtDocCirc = CType(CInt(dRow("SourceMvt")), SourceMvtDocCirc)
      ' Null year and organisme columns leave the fields as Nothing and a null order number
      ' becomes 0; in this class these three feed only the order label.
      Me._Annee = If(dRow.IsNull("CdAnnee"), Nothing, New Annee(dRow("CdAnnee").ToString()))
      Me._Organisme = If(dRow.IsNull("CdOrganisme"), Nothing, Organisme.GetOrganisme(dRow("CdOrganisme").ToString()))
      Me._NumCommande = If(dRow.IsNull("NumCommande"), CShort(0), CShort(dRow("NumCommande")))

      MyBase.FillEntityFromDataRow(dRow, rowPosition)
    End Sub

#End Region

#Region " Methods de validation "

    Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")

      MyBase.OnValidating(e)

      ' Only an exact zero count fails: the warning is shown and Validated is set to False, and
      ' nothing here sets it back to True.
      If (Me.NombreDocuments = 0D) Then
        ' ATTENTION : si le nombre de documents de circulation est nul,
        '  cela signifie qu'ils ont été oubliés lors de la rentrée en stock par exemple.
        '  Les avertissements ci-dessous permettent de corriger le problème par la suite.
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, _
                                   "Le nombre de documents de circulation doit différent de zéro !")
        e.Validated = False
      End If
    End Sub

#End Region

#Region " Properties "

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
      Get
        Return Me.UniqueId.ToString()
      End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Mouvement de document de circulation"
      End Get
    End Property

    Public ReadOnly Property SourceMvtDocCirc() As SourceMvtDocCirc
      Get
        Return Me._SourceMvtDocCirc
      End Get
    End Property

    Public ReadOnly Property LibelleSourceMvtDocCirc() As String
      Get
        Dim libelle As String
        Select Case Me.SourceMvtDocCirc
          Case SourceMvtDocCirc.TableMvtDocCirc
            libelle = "Saisie directe"
          Case SourceMvtDocCirc.Commande
            ' The order label is built from the organisme, year and order number read at fill
            ' time, which may be Nothing or 0 when those columns were null.
            libelle = "Commande " & Commande.BuildNumeroCommandeComplet(Me._Organisme, Me._Annee, Me._NumCommande)
          Case Else
            ' Any other source value, such as an unmapped number from the row, shows this marker
            ' instead of throwing.
            libelle = "## ERROR ##"
        End Select
        Return libelle
      End Get
    End Property

#End Region

#Region " Chargement Des données "

    Private Overloads Shared Function ReadData(ByVal source As SourceMvtDocCirc, _
                                               ByVal uniqueId As Integer) As DataRow
      ' The view row is identified by the pair of source and unique id, both passed as
      ' stored-procedure parameters.
      Dim params() As SqlParameter = { _
                                      New SqlParameter("@SourceMvt", source), _
                                      New SqlParameter("@UniqueId", uniqueId) _
                                     }
      Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                              "dbo.sp_get_V_INVENTAIRE_DOC_CIRC", _
                                                              params)
    End Function

    Public Shared Shadows Function Load(ByVal source As SourceMvtDocCirc, _
                                        ByVal uniqueId As Integer) As InventaireDocCirc
      ' Ids of zero or below return Nothing without querying the database, and so does a query
      ' that finds no row.
      If (uniqueId <= 0) Then Return Nothing

      Dim row As DataRow = ReadData(source, uniqueId)
      If (row Is Nothing) Then
        Return Nothing
      Else
        ' The row is built with position 1, as it is the only row read.
        Return New InventaireDocCirc(row, 1)
      End If
    End Function

#End Region

  End Class

End Namespace
