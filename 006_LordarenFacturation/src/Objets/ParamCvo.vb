Imports GallaTor.Extensions

Namespace Objets
''' <summary>
''' Classe permettant accéder aux données et paramètres 
''' nécessaires lors d'exports de facturation CVO
''' </summary>
Public Class ParamCvo

#Region " Constructeur de l'objet "
    ''' <summary>
    ''' Construction de l'objet
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reads every setting at once and throws InvalidOperationException on the first invalid one.
    ''' No instance is returned with an unknown place or an over-long line.
    ''' </summary>
    Public Shared Function NewInstance() As ParamCvo
        Dim obj As New ParamCvo
        With obj
            .SuffixeFactCie = InterServices.Objets.RefParamDivers.GetTexteParam("SUFFIXE_FACT_CIE")
            .UserFactCie = InterServices.Objets.RefParamDivers.GetTexteParam("USER_FACT_CIE")

            Dim placeMention As String = InterServices.Objets.RefParamDivers.GetTexteParam("MENTION_ATM_PLACE")
            ' Only "CE" (header) and "CP" (footer) are accepted. Any other value, empty included,
            ' throws with the value quoted in the message.
            Select Case placeMention
                Case "CE" : .MentionAtmPlace = Lordaren.Facturation.Process.Export.TypeLigneExportBellemex.Entete
                Case "CP" : .MentionAtmPlace = Lordaren.Facturation.Process.Export.TypeLigneExportBellemex.Pied
                Case Else : Throw New InvalidOperationException(
                    "Le paramètre général de place de la mention obligatoire A.T.M <'{0}'> n'est pas valide. Veuillez le corriger dans les paramètres généraux.".ToFormatInvariant(
                    placeMention))
            End Select
            .DateDebutQualiac = InterServices.Objets.RefParamDivers.GetDateParam("DT_QUALIAC_DEMARRAGE").Value

            .MentionAtmNbLigne = InterServices.Objets.RefParamDivers.GetNombreParam("MENTION_ATM_NB_LIG").Value
            ' Created even when there is no notice, so callers can enumerate it without a null
            ' test. A count of zero or less leaves it empty.
            .MentionAtm = New Dictionary(Of Integer, String)
            If .HasMentionAtm Then
                ' Keys run from 1 to the count and match the parameter suffix: a count of 3 reads
                ' MENTION_ATM_L1 to MENTION_ATM_L3.
                For i As Integer = 1 To .MentionAtmNbLigne
                    Dim libLigne As String = InterServices.Objets.RefParamDivers.GetTexteParam("MENTION_ATM_L{0}".ToFormatInvariant(i))

                    ' Each line is limited to 50 characters. One longer line aborts the whole
                    ' load.
                    If libLigne.Length > 50 Then
                        Throw New InvalidOperationException(
                            "Le commentaire de mention A.T.M issus du paramètre <MENTION_ATM_L{0}> a une longeur de {1} caractères, ce qui dépasse la limite fixée à 50 caratères maximum. Veuillez corriger ce commentaire dans les paramètres généraux.".ToFormatInvariant(
                            i, libLigne.Length))
                    End If
                    .MentionAtm.Add(i, libLigne)
                Next
            End If
        End With
        Return obj
    End Function

    Public SuffixeFactCie As String
    Public UserFactCie As String

    Public MentionAtmPlace As Process.Export.TypeLigneExportBellemex

    ''' <summary>
    ''' Indique si la date de début de facturation dans 
    '''  les exports bellemex au format Qualiac est défini
    ''' </summary>
    ''' <remarks />
    Public DateDebutQualiac As Date

    ''' <summary>
    ''' Nombre de lignes d'exports contenant la mention A.T.M à ajouter dans 
    ''' les export bellemex. Cette valeur est à zéro s'il n'y a pas de mention A.T.M
    ''' à ajouter.
    ''' </summary>
    ''' <remarks />
    Public MentionAtmNbLigne As Integer

    ''' <summary>
    ''' Indique si des lignes d'exports contenant la mention A.T.M 
    ''' doivent être ajoutées dans les export bellemex.
    ''' </summary>
    ''' <remarks />
    Public ReadOnly Property HasMentionAtm As Boolean
        Get
            Return (Me.MentionAtmNbLigne > 0)
        End Get
    End Property

    ''' <summary>
    ''' Liste contenant le libelle des lignes de mention ATM.
    ''' </summary>
    ''' <remarks />
    Public MentionAtm As Dictionary(Of Integer, String)
#End Region

End Class
End Namespace
