Imports GallaTor.Objets.Core

Imports Lordaren.Progs.Objets.Security

Public MustInherit Class LordarenExcelWorkbook

    Protected Shared ReadOnly Property ModeleDirectory As String
        Get
            ' Throws NullReferenceException when the thread principal is not a LordarenUser,
            ' because CurrentUser is then Nothing.
            Return CurrentUser.ModeleDirectory
        End Get
    End Property

    Protected Shared ReadOnly Property CurrentUser As LordarenUser
        Get
            Return TryCast(Threading.Thread.CurrentPrincipal, LordarenUser)
        End Get
    End Property
End Class
