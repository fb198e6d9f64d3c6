Imports GallaTor.Objets.Core

Namespace Process.Extractions
    ''' <summary>
    ''' ErrorIcon ties this contract to System.Drawing.
    ''' </summary>
    Public Interface IProcessErrors
        ReadOnly Property Errors As ProcessErrorCollection
        ReadOnly Property HasErrors As Boolean
        ReadOnly Property ErrorIcon As System.Drawing.Icon
        ReadOnly Property NombreErreurs As Integer
        ''' <summary>
        ''' Every other member is read-only, so this is the contract's only call asking for the
        ''' error state to be rebuilt.
        ''' </summary>
        Sub RefreshErrors()
    End Interface
End Namespace
