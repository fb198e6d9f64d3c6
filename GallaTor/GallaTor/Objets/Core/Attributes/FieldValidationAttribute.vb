Namespace GallaTor.Objets.Core.Attributes

    ''' <summary>
    ''' Règles de saisie d'une propriété : obligatoire ou non, longueurs minimale et maximale
    ''' (0 : sans limite) et motif (expression régulière) à respecter.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
    Public NotInheritable Class FieldValidationAttribute
        Inherits Attribute

        Private ReadOnly _IsRequired As Boolean
        Private ReadOnly _MinLength As Integer
        Private ReadOnly _MaxLength As Integer

        Public Sub New(ByVal isRequired As Boolean)
            Me.New(isRequired, 0, 0)
        End Sub

        Public Sub New(ByVal isRequired As Boolean, ByVal minLength As Integer, ByVal maxLength As Integer)
            _IsRequired = isRequired
            _MinLength = minLength
            _MaxLength = maxLength
        End Sub

        Public ReadOnly Property IsRequired As Boolean
            Get
                Return _IsRequired
            End Get
        End Property

        Public ReadOnly Property MinLength As Integer
            Get
                Return _MinLength
            End Get
        End Property

        Public ReadOnly Property MaxLength As Integer
            Get
                Return _MaxLength
            End Get
        End Property

        ''' <summary>Motif (expression régulière) que la valeur saisie doit respecter.</summary>
        Public Property Pattern As String

    End Class

End Namespace
