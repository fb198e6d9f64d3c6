' Maps years to prestations, filling an unbroken run of years with one shared prestation. The
' one-year Fill overload extends the run up to Annee.CurrentAnnee and hands off to the two-year
' overload, which does all the checking and inserting. The serialization constructor lets
' instances of this class, which is marked Serializable, be rebuilt.
Option Explicit On
Option Strict On
Imports GallaTor
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets

Namespace Forms.Commandes

  ''' <summary>
  ''' Prestation associée à chaque année
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class MajCommandeInitDictionary
    Inherits Generic.Dictionary(Of Annee, Prestation)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Deserializing a Dictionary subclass calls this constructor, and the base constructor
    ''' restores the stored entries.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                    ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.new(info, context)
    End Sub

#Region "Initialisation des prestations par année"
    ''' <summary>
    ''' Initialisation des prestations
    ''' à partir de l'année indiquée jusqu'à l'année en cours incluse
    ''' </summary>
    Public Sub Fill(ByVal anDebut As Annee, ByVal prest As Prestation)
      Fill(anDebut, Annee.CurrentAnnee, prest)
    End Sub

    ''' <summary>
    ''' Initialisation des prestations
    ''' entre deux années
    ''' </summary>
    Public Sub Fill(ByVal anDebut As Annee, ByVal anFin As Annee, ByVal prest As Prestation)
      If anDebut Is Nothing Then Throw New ArgumentNullException("anDebut")
      If anFin Is Nothing Then Throw New ArgumentNullException("anFin")
      If prest Is Nothing Then Throw New ArgumentNullException("prest")

      ' Equal start and end years pass this check and produce a single entry.
      If (anDebut) > anFin Then Throw New InvalidOperationException( _
      "L'année de début de la fonction Fill() ne peut être supérieure à l'année de fin !")
      Dim an As Annee = anDebut
      ' Do...Loop Until runs the body before testing, so a range such as 2020 to 2022 adds 2020,
      ' 2021 and 2022. Dictionary.Add throws if an equal key is already present, so overlapping
      ' Fill calls fail partway through, keeping the years added before the clash.
      Do
        Me.Add(an, prest)
        an += 1
      Loop Until an > anFin
    End Sub
#End Region

  End Class
End Namespace
