' Keeps one GroupeTva per VAT sector, keyed by that sector id, so articles can be totalled by
' sector. AddArticle either adds an article into the group already held for its sector or starts a
' new group from it.
Imports System.Runtime.Serialization
Imports System.Security

Namespace Objets

  ''' <summary>
  ''' Dictionnaire de <see cref="GroupeTva"/>
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class GroupeTvaDictionary
    Inherits Dictionary(Of Integer, GroupeTva)

#Region " Ctor "

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal queryResult As IEnumerable(Of GroupeTva))
      'vérifications
      If queryResult Is Nothing Then
        Throw New ArgumentNullException("queryResult")
      End If
      ' initialisation
      For Each grp As GroupeTva In queryResult
        ' Each group is keyed by its own sector id; Dictionary.Add throws ArgumentException if two
        ' groups in the sequence share a sector, and a Nothing item fails as soon as its id is
        ' read.
        MyBase.Add(grp.IdSecteurTva, grp)
      Next
    End Sub

#Region " Sérialisation "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#End Region

#Region " Methods "

    Public Sub AddArticle(ByVal art As BaseArticle)

      If art Is Nothing Then Throw New ArgumentNullException("art")

      If Me.ContainsKey(art.TarifArticleCodeIdSecteurTva) Then
        Dim grp As GroupeTva = Me.Item(art.TarifArticleCodeIdSecteurTva)
        ' The + operator adds into the stored instance itself, so the write-back below stores the
        ' same reference; a sector holding HT 40 becomes HT 60 after an article with net HT 20.
        grp += art
        Me.Item(art.TarifArticleCodeIdSecteurTva) = grp
      Else
        Me.Add(art.TarifArticleCodeIdSecteurTva, New GroupeTva(art))
      End If


    End Sub

#End Region

  End Class

End Namespace
