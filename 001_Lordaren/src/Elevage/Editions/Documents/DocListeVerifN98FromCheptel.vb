' Variant of the N98 stock list where the entity written is the herd itself. The herd is passed
' straight to the shared helper, which sets it on the report.
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Core

Namespace Elevage.Editions.Documents
    Public NotInheritable Class DocListeVerifN98FromCheptel
        Inherits BaseDocListeVerifN98(Of Cheptel)

#Region " Constructeurs "

        Public Sub New(ByVal nombreExemplaires As Integer)

            MyBase.New(nombreExemplaires)

        End Sub

#End Region ' Constructeurs

#Region " Méthodes "

        Protected Overrides Sub OnEtatBeginWriteData(e As EtatWriteDataEventArgs(Of Cheptel))

            If e Is Nothing Then Throw New ArgumentNullException("e")

            MyBase.OnEtatBeginWriteData(e)
            ' A herd with no available N98 stock cancels the write; the event is marked handled
            ' either way.
            If BaseDocListeVerifN98(Of Cheptel).InternalEtatBeginWriteData(e.DataEntity, e.Etat) = False Then e.Cancel = True
            e.Handled = True

        End Sub

#End Region ' Méthodes

    End Class
End Namespace
