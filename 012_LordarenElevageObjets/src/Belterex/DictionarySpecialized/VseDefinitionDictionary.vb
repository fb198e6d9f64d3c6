' Builds a lookup of field layouts for a fixed-width VSE record, keyed by field code, and picks
' which fields to add from the VSE code and, for ENTR and SORT, from the CdcBdni value. The
' constructor adds the common header fields first, then the body fields for the chosen code, then
' the common footer fields. Header keys start with E, body keys with C and footer keys with F, so
' the three groups never collide. Any code or CdcBdni value without a branch makes the constructor
' throw NotImplementedException, so no partly filled dictionary reaches a caller. A private
' serialization constructor lets the Serializable subclass be rebuilt through the dictionary's own
' deserialization.
Imports Lordaren.Elevage.Objets.Belterex
Imports System.Runtime.Serialization
Imports GallaTor.Extensions
Imports System.Security

Namespace Belterex.DictionarySpecialized

    ''' <summary>
    ''' Dictionnaire de définitions des champs d'un VSE BDNI
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class VseDefinitionDictionary
        Inherits Generic.Dictionary(Of String, VseDefinition)

        ''' <summary>
        ''' Dictionary.Add throws ArgumentException on a repeated key, so each Add_ method below may
        ''' run at most once per instance, and the Select runs exactly one body method. cdc is read
        ''' only for ENTR and SORT; for FICH any value, including NonDefini, is accepted.
        ''' </summary>
        Public Sub New(ByVal codeVse As String, ByVal cdc As CdcBdni)
            MyBase.New()
            Select Case codeVse
                Case "ENTR"
                    Add_Entete()
                    Add_ENTR(cdc)
                    Add_Pied()

                Case "FICH"
                    Add_Entete()
                    Add_FICH()
                    Add_Pied()

                Case "SORT"
                    Add_Entete()
                    Add_SORT(cdc)
                    Add_Pied()

                ' Any other code ends here, including Nothing, which matches none of the three
                ' literals; the message embeds the rejected code through the {0} placeholder.
                Case Else
                    Throw New NotImplementedException(
                        "Le code de VSE '{0}' n'est pas implémenté dans ce programme pour le moment.".ToFormatInvariant(codeVse))
            End Select
        End Sub

        ''' <summary>
        ''' Deserialization of a Dictionary(Of TKey, TValue) subclass calls this constructor, and
        ''' the base constructor keeps info so the entries can be restored afterwards. Without it,
        ''' deserializing this Serializable class fails.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Rempli l'entête de tout VSE.
        ''' </summary>
        Private Sub Add_Entete()
            ' Each header entry's two numbers bound a span whose width, end minus start plus one,
            ' equals the length in its format code. For example, E3 runs from 3 to 10, eight
            ' positions, for A8, and E12 runs from 61 to 61, one position, for N1. Positions 1 to
            ' 2, 26 and 51 to 60 have no entry, and header fields pass no PrerequisVse values.
            Add("E3", New VseDefinition("E3", 3, 10, "Code émetteur", "A8"))
            Add("E4", New VseDefinition("E4", 11, 18, "Code récepteur", "A8"))
            Add("E5", New VseDefinition("E5", 19, 21, "Type de VSE", "A3"))
            Add("E6", New VseDefinition("E6", 22, 25, "Code de VSE", "A4"))
            Add("E8", New VseDefinition("E8", 27, 34, "Code demandeur / créateur", "VA8"))
            Add("E9", New VseDefinition("E9", 35, 42, "Référence de la demande", "N8"))
            Add("E10", New VseDefinition("E10", 43, 50, "Code destinataire", "VA8"))
            Add("E12", New VseDefinition("E12", 61, 61, "Type de traitement", "N1"))
            Add("E13", New VseDefinition("E13", 62, 62, "Degré d'urgence de la réponse", "A1"))
        End Sub

        ''' <summary>
        ''' Rempli le pied de tout VSE (contient les infos techniques stockées
        ''' par les systèmes émetteurs/récepteurs).
        ''' </summary>
        Private Sub Add_Pied()
            ' The footer starts at 231, after every body layout in this class has ended (the
            ' longest ends at 192), and F5 sits at 256. F2 spans 239 to 244, six positions for
            ' HHMMSS, and positions 248 to 255 have no entry.
            Add("F1", New VseDefinition("F1", 231, 238, "Date de création du VSE", "D"))
            Add("F2", New VseDefinition("F2", 239, 244, "Heure de création du VSE", "HHMMSS"))
            Add("F3", New VseDefinition("F3", 245, 247, "Numéro de version de VSE", "VA3"))
            Add("F5", New VseDefinition("F5", 256, 256, "Fin de VSE", "A1"))
        End Sub

        ''' <summary>
        ''' Both layouts use the same keys C1 to C11 at positions 63 to 183 but differ after that
        ''' and in the prerequisite arguments: LLBdni passes three PrerequisVse values per field,
        ''' while LdetLL passes one. NonDefini and any other value throw, so a caller must choose a
        ''' supported layout before building an ENTR dictionary.
        ''' </summary>
        Private Sub Add_ENTR(ByVal cdc As CdcBdni)
            Select Case cdc
                Case CdcBdni.LLBdni
                    Add("C1", New VseDefinition("C1", 63, 64, "Code pays du bovin", "A2", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C2", New VseDefinition("C2", 65, 76, "Numéro national du bovin", "VA12", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C3", New VseDefinition("C3", 77, 78, "Code résultat", "A2", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C4", New VseDefinition("C4", 79, 86, "Date d'entrée", "DI", PrerequisVse.Obligatoire, PrerequisVse.Ignore, PrerequisVse.Obligatoire))
                    Add("C5", New VseDefinition("C5", 87, 87, "Cause d'entrée", "A1", PrerequisVse.Obligatoire, PrerequisVse.Ignore, PrerequisVse.Obligatoire))
                    Add("C6", New VseDefinition("C6", 88, 89, "Code pays de l'exploitation notifiant", "A2", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C7", New VseDefinition("C7", 90, 101, "Numéro de l'exploitation notifiant", "VA12", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    ' C8 to C10 are the only Conditionnel fields in this layout, set in the first
                    ' and third prerequisite positions, with Ignore in the second.
                    Add("C8", New VseDefinition("C8", 102, 103, "Code pays de l'exploitation de provenance", "A2", PrerequisVse.Conditionnel, PrerequisVse.Ignore, PrerequisVse.Conditionnel))
                    Add("C9", New VseDefinition("C9", 104, 115, "Numéro de l'exploitation de provenance", "VA12", PrerequisVse.Conditionnel, PrerequisVse.Ignore, PrerequisVse.Conditionnel))
                    ' C10 spans 116 to 175, sixty positions for VA60, and is the widest field in
                    ' every ENTR and SORT layout.
                    Add("C10", New VseDefinition("C10", 116, 175, "Provenance : non et coordonnés", "VA60", PrerequisVse.Conditionnel, PrerequisVse.Ignore, PrerequisVse.Conditionnel))
                    Add("C11", New VseDefinition("C11", 176, 183, "Ancienne date d'entrée", "DI", PrerequisVse.Ignore, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    ' C12 fills position 184 with an empty format string and Ignore in all three
                    ' positions. In the LdetLL layout the same key and position hold an N1 field,
                    ' so code reading C12 must not assume that a format is present.
                    Add("C12", New VseDefinition("C12", 184, 184, "Ignoré tronçon LL - BDNI", "", PrerequisVse.Ignore, PrerequisVse.Ignore, PrerequisVse.Ignore))
                    ' C13 exists only in this ENTR layout: 185 to 192 is eight positions with
                    ' format D, like footer F1, which leaves 193 to 230 without an entry before
                    ' the footer.
                    Add("C13", New VseDefinition("C13", 185, 192, "Date de réception de la notification par le MOIPG", "D", PrerequisVse.Obligatoire, PrerequisVse.Ignore, PrerequisVse.Ignore))

                ' The keys and spans match LLBdni for C1 to C11, but each field gets a single
                ' PrerequisVse argument, and C11 is Ignore here, whereas it is Obligatoire in two
                ' of the three positions above.
                Case CdcBdni.LdetLL
                    Add("C1", New VseDefinition("C1", 63, 64, "Code pays du bovin", "A2", PrerequisVse.Obligatoire))
                    Add("C2", New VseDefinition("C2", 65, 76, "Numéro national du bovin", "VA12", PrerequisVse.Obligatoire))
                    Add("C3", New VseDefinition("C3", 77, 78, "Code résultat", "A2", PrerequisVse.Obligatoire))
                    Add("C4", New VseDefinition("C4", 79, 86, "Date d'entrée", "DI", PrerequisVse.Obligatoire))
                    Add("C5", New VseDefinition("C5", 87, 87, "Cause d'entrée", "A1", PrerequisVse.Obligatoire))
                    Add("C6", New VseDefinition("C6", 88, 89, "Code pays de l'exploitation notifiant", "A2", PrerequisVse.Obligatoire))
                    Add("C7", New VseDefinition("C7", 90, 101, "Numéro de l'exploitation notifiant", "VA12", PrerequisVse.Obligatoire))
                    Add("C8", New VseDefinition("C8", 102, 103, "Code pays de l'exploitation de provenance", "A2", PrerequisVse.Conditionnel))
                    Add("C9", New VseDefinition("C9", 104, 115, "Numéro de l'exploitation de provenance", "VA12", PrerequisVse.Conditionnel))
                    Add("C10", New VseDefinition("C10", 116, 175, "Provenance : non et coordonnés", "VA60", PrerequisVse.Conditionnel))
                    Add("C11", New VseDefinition("C11", 176, 183, "Ancienne date d'entrée", "DI", PrerequisVse.Ignore))
                    ' The LdetLL ENTR body ends at 184, so this layout has no C13, and reading
                    ' that key through the indexer throws KeyNotFoundException.
                    Add("C12", New VseDefinition("C12", 184, 184, "Demande de passeport", "N1", PrerequisVse.Obligatoire))

                ' NonDefini gets its own message, separate from Case Else below, which names a
                ' missing choice rather than an unsupported one.
                Case CdcBdni.NonDefini
                    Throw New NotImplementedException("Aucun type de cahier des charges n'est défini pour la génération d'un VSE 'ENTR'.")

                Case Else
                    ' Any other CdcBdni value ends here, including an integer cast to the enum
                    ' that it does not define; the message formats cdc together with Enum.GetName,
                    ' which returns Nothing for such an undefined value.
                    Throw New NotImplementedException(
                        "Le type de cahier des charges '{0} - {1}' n'est pas implémenté pour le VSE 'ENTR' pour le moment.".ToFormatInvariant(cdc, [Enum].GetName(GetType(CdcBdni), cdc)))
            End Select
        End Sub

        ''' <summary>
        ''' FICH has one layout whatever cdc is. Each field passes eight PrerequisVse values, all
        ''' NonDefini except the fifth, which is Obligatoire or Ignore, and, for C7 only, the
        ''' fourth, which is Ignore. The fields run without gaps from 63 to 133: C1 at 63 to 78 is
        ''' sixteen positions for VA16, and C3 to C7 take six positions each for N6.
        ''' </summary>
        Private Sub Add_FICH()
            Add("C1", New VseDefinition("C1", 63, 78, "Numéro du fichier émis", "VA16", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Obligatoire, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            Add("C2", New VseDefinition("C2", 79, 94, "Numéro du fichier d'origine", "VA16", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Ignore, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            Add("C3", New VseDefinition("C3", 95, 100, "Nombre d'enregistrements du fichier transmis", "N6", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Obligatoire, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            Add("C4", New VseDefinition("C4", 101, 106, "Nombre d'enregistrements traités", "N6", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Ignore, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            Add("C5", New VseDefinition("C5", 107, 112, "Nombre d'enregistrements en erreur", "N6", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Ignore, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            Add("C6", New VseDefinition("C6", 113, 118, "Nombre d'enregistrements corrects", "N6", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Ignore, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            Add("C7", New VseDefinition("C7", 119, 124, "Nombre d'autres VSE dans le fichier en retour", "N6", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Ignore, PrerequisVse.Obligatoire, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            Add("C8", New VseDefinition("C8", 125, 125, "Envoi d'un fichier préalable", "N1", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Obligatoire, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
            ' C9 repeats the label of header E8 but under another key and span (126 to 133, A8
            ' rather than VA8), so both entries exist side by side.
            Add("C9", New VseDefinition("C9", 126, 133, "Code demandeur / créateur", "A8", PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.Ignore, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini))
        End Sub

        ''' <summary>
        ''' SORT follows ENTR field for field up to C11, with destination in place of provenance.
        ''' With LLBdni, the reception date is C12 at 184 to 191 instead of C13 at 185 to 192, and
        ''' the LdetLL layout stops at C11 with no one-digit C12.
        ''' </summary>
        Private Sub Add_SORT(ByVal cdc As CdcBdni)
            Select Case cdc
                Case CdcBdni.LLBdni
                    Add("C1", New VseDefinition("C1", 63, 64, "Code pays du bovin", "A2", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C2", New VseDefinition("C2", 65, 76, "Numéro national du bovin", "VA12", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C3", New VseDefinition("C3", 77, 78, "Code résultat", "A2", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C4", New VseDefinition("C4", 79, 86, "Date de sortie", "DI", PrerequisVse.Obligatoire, PrerequisVse.Ignore, PrerequisVse.Obligatoire))
                    Add("C5", New VseDefinition("C5", 87, 87, "Cause de sortie", "A1", PrerequisVse.Obligatoire, PrerequisVse.Ignore, PrerequisVse.Obligatoire))
                    Add("C6", New VseDefinition("C6", 88, 89, "Code pays de l'exploitation notifiant", "A2", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C7", New VseDefinition("C7", 90, 101, "Numéro de l'exploitation notifiant", "VA12", PrerequisVse.Obligatoire, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    Add("C8", New VseDefinition("C8", 102, 103, "Code pays de l'exploitation de destination", "A2", PrerequisVse.Conditionnel, PrerequisVse.Ignore, PrerequisVse.Conditionnel))
                    Add("C9", New VseDefinition("C9", 104, 115, "Numéro de l'exploitation de destination", "VA12", PrerequisVse.Conditionnel, PrerequisVse.Ignore, PrerequisVse.Conditionnel))
                    Add("C10", New VseDefinition("C10", 116, 175, "Destination : non et coordonnés", "VA60", PrerequisVse.Conditionnel, PrerequisVse.Ignore, PrerequisVse.Conditionnel))
                    Add("C11", New VseDefinition("C11", 176, 183, "Ancienne date de sortie", "DI", PrerequisVse.Ignore, PrerequisVse.Obligatoire, PrerequisVse.Obligatoire))
                    ' C12 spans 184 to 191, eight positions for format D, and is the last body
                    ' field for SORT with LLBdni.
                    Add("C12", New VseDefinition("C12", 184, 191, "Date de réception de la notification par le MOIPG", "D", PrerequisVse.Obligatoire, PrerequisVse.Ignore, PrerequisVse.Ignore))

                Case CdcBdni.LdetLL
                    Add("C1", New VseDefinition("C1", 63, 64, "Code pays du bovin", "A2", PrerequisVse.Obligatoire))
                    Add("C2", New VseDefinition("C2", 65, 76, "Numéro national du bovin", "VA12", PrerequisVse.Obligatoire))
                    Add("C3", New VseDefinition("C3", 77, 78, "Code résultat", "A2", PrerequisVse.Obligatoire))
                    Add("C4", New VseDefinition("C4", 79, 86, "Date de sortie", "DI", PrerequisVse.Obligatoire))
                    Add("C5", New VseDefinition("C5", 87, 87, "Cause de sortie", "A1", PrerequisVse.Obligatoire))
                    Add("C6", New VseDefinition("C6", 88, 89, "Code pays de l'exploitation notifiant", "A2", PrerequisVse.Obligatoire))
                    Add("C7", New VseDefinition("C7", 90, 101, "Numéro de l'exploitation notifiant", "VA12", PrerequisVse.Obligatoire))
                    Add("C8", New VseDefinition("C8", 102, 103, "Code pays de l'exploitation de destination", "A2", PrerequisVse.Conditionnel))
                    Add("C9", New VseDefinition("C9", 104, 115, "Numéro de l'exploitation de destination", "VA12", PrerequisVse.Conditionnel))
                    Add("C10", New VseDefinition("C10", 116, 175, "Destination : non et coordonnés", "VA60", PrerequisVse.Conditionnel))
                    ' The LdetLL SORT body ends at 183, so C12 is absent and looking it up throws
                    ' KeyNotFoundException.
                    Add("C11", New VseDefinition("C11", 176, 183, "Ancienne date de sortie", "DI", PrerequisVse.Ignore))

                ' As in Add_ENTR, NonDefini and unlisted values throw before any body field is
                ' added. The header fields are already in this instance by then, but the failing
                ' constructor never returns it.
                Case CdcBdni.NonDefini
                    Throw New NotImplementedException("Aucun type de cahier des charges n'est défini pour la génération d'un VSE 'SORT'.")

                Case Else
                    Throw New NotImplementedException(
                        "Le type de cahier des charges '{0} - {1}' n'est pas implémenté pour le VSE 'SORT' pour le moment.".ToFormatInvariant(cdc, [Enum].GetName(GetType(CdcBdni), cdc)))
            End Select
        End Sub

    End Class

End Namespace
