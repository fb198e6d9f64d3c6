Imports GallaTor.Extensions
Namespace Objets
''' <summary>
''' Exception déclanchée lorsqu'un lot de facturation contient plusieurs catégories de prestation ayant des préfixes BELLEMEX différents.
''' </summary>
Public Class AmbigusBellemexPrefixException
   Inherits Exception

   ''' <summary>
   ''' Constructeur d'une nouvelle instance de la classe <see cref="AmbigusBellemexPrefixException"/>.
   ''' </summary>
   Public Sub New()
      MyBase.New()
   End Sub
   ''' <summary>
   ''' Constructeur d'une nouvelle instance de la classe <see cref="AmbigusBellemexPrefixException"/>.
   ''' </summary>
   ''' <param name="message">Message décrivant l'erreur.</param>
   Public Sub New(message As String)
      MyBase.New(message)
   End Sub
   ''' <summary>
   ''' Constructeur d'une nouvelle instance de la classe <see cref="AmbigusBellemexPrefixException"/>.
   ''' </summary>
   ''' <param name="message">Message décrivant l'erreur.</param>
   ''' <param name="inner">Exception interne ayant provoqué cette exception.</param>
   Public Sub New(message As String, inner As Exception)
      MyBase.New(message, inner)
   End Sub

   ''' <summary>
   ''' Friend, so only this assembly raises it; lot must not be Nothing because its label is read to
   ''' build the message.
   ''' </summary>
   Friend Sub New(lot As IExportableFacturation)
      ' The {0} placeholder is filled with the lot's full label, and the message asks for the
      ' lot's invoices to be split.
      MyBase.New("Le lot {0} contient plusieurs catégories de prestation n'ayant pas le même préfixe BELLEMEX. Il faut scinder les factures de ce lot pour que le prefixe BELLEMEX soit unique pour l'ensemble du lot.".ToFormatInvariant(lot.LibelleCompletLot))
   End Sub

End Class
End Namespace
