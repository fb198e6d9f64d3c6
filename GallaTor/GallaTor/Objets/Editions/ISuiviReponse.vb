Namespace GallaTor.Objets.Editions

    ''' <summary>A publipostage whose printed documents wait for an answer that is recorded.</summary>
    Public Interface ISuiviReponse

        ''' <summary>Searches the printed documents still waiting for an answer.</summary>
        Sub RechercheNonReponse(ByVal dept As GallaTor.Objets.References.Departement)

        ''' <summary>Records the answer <paramref name="codeReponse"/> for the selected documents.</summary>
        Sub EnregistreReponse(ByVal codeReponse As String)

    End Interface

End Namespace
