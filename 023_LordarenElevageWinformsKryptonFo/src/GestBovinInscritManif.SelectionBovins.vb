' Handles the cattle section of a partial form class. A change of the dairy-performance type
' refreshes the performance shown for the current BovinPresente row. The select-all and
' select-none events update _ColBovin and then have the base form recount its elements.
Imports Lordaren.Elevage.Objets.ManifElevage
Imports GallaTor.Objets.Core
Imports GallaTor.Affichage
Imports Lordaren.Elevage.Winforms.Krypton.Widgets

Partial Public NotInheritable Class GestBovinInscritManif
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Requise par le Concepteur Windows Forms

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


#Region "Bovin"



    Private Sub cmbTypePerfLaitiere_ValueChanged(ByVal sender As Object, _
                                                 ByVal e As EventArgs) _
                 Handles cmbTypePerfLaitiere.ValueChanged
        ' Commits any pending edit so that Current returns the row with its latest values.
        dBindBovin.EndEdit()
        Dim bov_Selected As BovinPresente = dBindBovin.Current

        ' Current is Nothing when the binding list is empty or has no position, so nothing is
        ' refreshed then.
        If bov_Selected IsNot Nothing Then
            dBindBovin.EndEdit()
            MajAfficheBovinPerformance(bov_Selected)
        End If
    End Sub


    Private Sub multiSelBovins_SelectAll(ByVal sender As Object, _
                                         ByVal e As EventArgs) _
                    Handles multiSelBovins.SelectAll
        _ColBovin.SelectAll()
        ' The recount runs after the selection changes so that it reflects the new state.
        MyBase.CompteElements()
    End Sub


    Private Sub multiSelBovins_SelectNone(ByVal sender As Object, _
                                          ByVal e As EventArgs) _
                    Handles multiSelBovins.SelectNone
        _ColBovin.SelectNone()
        MyBase.CompteElements()
    End Sub


#End Region


End Class
