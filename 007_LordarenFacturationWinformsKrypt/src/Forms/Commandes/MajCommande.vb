' Partial form class that declares the private state, the layout constants and the CommandeUpdated
' event for MajCommande, and releases its designer component container on disposal. It inherits
' BaseForm and exposes CommandeUpdated through the IMajCommandeForm interface.
#Region " Imports "

Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UIHelpers
Imports GallaTor.Winforms
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Core.Validation.Validators
Imports Lordaren.Facturation.Factories
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.Core
Imports Lordaren.Facturation.ObjetsWrapper
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Winforms.Krypton.Helpers
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.ModeleCommande
Imports Lordaren.Facturation.Winforms.Krypton.Template
Imports Lordaren.Facturation.Winforms.Krypton.Factories
Imports Lordaren.Facturation.Validation.Validators

#End Region

Namespace Forms.Commandes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<Global.System.CodeDom.Compiler.GeneratedCode("WinformsDesigner", "1.0.0.0")>
Partial Public NotInheritable Class MajCommande
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCommandeForm

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on explicit disposal, not during finalization, and only
        ' when it exists, since it stays Nothing if the designer created no components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is always disposed, whichever branch ran above.
        MyBase.Dispose(disposing)
    End Sub

#Region " Déclarations des membres privés "

    Private _Mode As GallaTor.Objets.Core.ModeMajObjet

    Private _InitAnnee As GallaTor.Objets.References.Annee

    Private _InitCommande As Commande

    ''' <summary>
    ''' Being ReadOnly, this field can be assigned only in an initializer or a constructor of this
    ''' class.
    ''' </summary>
    Private ReadOnly _InitBon As BonCommande

    Private _Prestations As MajCommandeInitDictionary

    Private _IsProcessing_Reset As Boolean
    Private _ResetExecutedOnActivated As Boolean

    Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

    ''' <summary>
    ''' Const values are shared by every instance and cannot change at run time.
    ''' </summary>
    Private Const _L_TxtNb As Integer = 46
    Private Const _L_LblPU As Integer = 76
    Private Const _L_LblEgal As Integer = 14
    Private Const _L_LblTot As Integer = 85
    Private Const _L_LblDet As Integer = 80

#End Region

    ''' <summary>
    ''' Because of Implements, code holding the form through IMajCommandeForm subscribes to this
    ''' same event.
    ''' </summary>
    Public Event CommandeUpdated As EventHandler(Of CommandeUpdatedEventArgs) Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCommandeForm.CommandeUpdated

    ''' <summary>
    ''' Date is a value type, so this holds its default value rather than Nothing until it is
    ''' assigned.
    ''' </summary>
    Private _OldDate As Date

    Private _DetenteurChangedRunning As Boolean
End Class
End Namespace
