Namespace GallaTor.Objets.References

    ''' <summary>A global parameter that the program needs has no value.</summary>
    <Serializable()>
    Public Class ParamDiversNotSetException
        Inherits Exception

        Public Sub New(ByVal codeParam As String, ByVal typeValeur As TypeValeurParam)
            MyBase.New(String.Format(Globalization.CultureInfo.CurrentCulture, "Le paramètre global '{0}' (valeur de type {1}) n'est pas renseigné.", codeParam, typeValeur))
        End Sub

    End Class

End Namespace
