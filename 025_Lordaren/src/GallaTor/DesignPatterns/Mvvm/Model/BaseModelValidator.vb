' Validators derive from this, implement OnValidate for one model type, and callers call Validate,
' which forwards to it unchanged.
Namespace GallaTor.DesignPatterns.Mvvm.Model


    Public MustInherit Class BaseModelValidator(Of TModel As BaseModel)

#Region "Methods"

        Protected MustOverride Function OnValidate(model As TModel) As ModelValidatorResponse

#End Region

        Public Function Validate(model As TModel) As ModelValidatorResponse
            Return OnValidate(model)
        End Function

    End Class

End Namespace
