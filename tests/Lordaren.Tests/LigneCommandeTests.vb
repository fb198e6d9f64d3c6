Imports GallaTor.Common

Public Class LigneCommandeTests

    ''' <summary>
    ''' Test subclass that records each argument the base class hands to DecodeArgument as
    ''' "index=argument", so the test can check both order and position.
    ''' </summary>
    Private NotInheritable Class LigneCommande
        Inherits BaseLigneCommande

        Public ReadOnly Decoded As New List(Of String)

        Public Sub New(ParamArray args() As String)
            MyBase.New(args)
        End Sub

        Protected Overrides Sub DecodeArgument(index As Integer, argument As String)
            ' Called from the base constructor, before this class's own fields are set.
            If Decoded Is Nothing Then Return
            Decoded.Add(index & "=" & argument)
        End Sub

        ''' <summary>
        ''' Runs the base class's argument processing again after construction, once Decoded exists,
        ''' so every argument is recorded this time.
        ''' </summary>
        Public Sub Decode()
            ProcessArguments()
        End Sub
    End Class

    <Fact>
    Public Sub EachArgumentIsDecodedWithItsPosition()
        Dim ligne As New LigneCommande("/P:MajIC", "/M", "/E:a@b.example;c@d.example")
        ligne.Decode()

        Assert.True(ligne.Initialized)
        Assert.Equal({"0=/P:MajIC", "1=/M", "2=/E:a@b.example;c@d.example"}, ligne.Decoded)
        ' A line built with no arguments is not initialised.
        Assert.False(New LigneCommande().Initialized)
    End Sub

End Class
