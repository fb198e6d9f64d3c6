Imports CB = GallaTor
Imports CW = GallaTor.Winforms
Imports CBK = GallaTor.Winforms.Krypton
Imports CF = ComponentFactory.Krypton.Toolkit
Imports C = Lordaren.Core
Imports CC = Lordaren.Core.UI

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports U = GallaTor.Extensions

Namespace Controls

    ''' <summary>
    ''' Grid icon set filled in its constructor with the Lordaren images, each keyed by a
    ''' LordarenIcons value.
    ''' </summary>
    Public Class LordarenDatagridViewIconSet
        Inherits CBK.Controls.DataGridViewIconSet

#Region "Constructeurs"

        ''' <summary>
        ''' Each resource property loads through ResourceManager.GetObject when read, and a missing
        ''' resource yields Nothing.
        ''' </summary>
        Public Sub New()

            'Les images ci-dessous sont importées depuis les ressources de Lordaren.Krypton :
            'elle concernent des icônes construites pour Lordaren mais qui sont susceptibles d'être
            'utilisables dans d'autres logiciels non-Lordaren.

            MyBase.AddImage(CC.LordarenIcons.Bovins, Lordaren_Winforms_Krypton_Controls.Bovin)
            MyBase.AddImage(CC.LordarenIcons.Ovins, Lordaren_Winforms_Krypton_Controls.Mouton)
            MyBase.AddImage(CC.LordarenIcons.Caprins, Lordaren_Winforms_Krypton_Controls.Caprin)
            ' Cochon is an Icon resource, not a Bitmap, hence AddIcon. Changing the resource type
            ' means switching the call too.
            MyBase.AddIcon(CC.LordarenIcons.Porcins, Lordaren_Winforms_Krypton_Controls.Cochon)
            MyBase.AddImage(CC.LordarenIcons.Volailles, Lordaren_Winforms_Krypton_Controls.Volaille)

            ' This is also an Icon resource, so AddIcon is used as for Cochon.
            MyBase.AddIcon(CC.LordarenIcons.FlagRouge, Lordaren_Winforms_Krypton_Controls.flag_red)
            MyBase.AddImage(CC.LordarenIcons.Enveloppe, Lordaren_Winforms_Krypton_Controls.Enveloppe)
            MyBase.AddImage(CC.LordarenIcons.Etoile, Lordaren_Winforms_Krypton_Controls.Etoile)
            MyBase.AddImage(CC.LordarenIcons.Telephone, Lordaren_Winforms_Krypton_Controls.Telephone)
            MyBase.AddImage(CC.LordarenIcons.LogoCA, Lordaren_Winforms_Krypton_Controls.LogoCA)
            MyBase.AddImage(CC.LordarenIcons.Ignorer, Lordaren_Winforms_Krypton_Controls.Ignore_Red)

        End Sub

#End Region

    End Class

End Namespace
