Imports System.Diagnostics
Imports GallaTor.Objets.Core

Namespace Objets
''' <summary>Objet contenant les informations envoyées lors d'un évènement de modification d'une adhésion.</summary>
<DebuggerStepThrough()> _
Public NotInheritable Class AdhesionPrelAutoUpdatedEventArgs
   Inherits EventArgs
#Region "Constructeurs"
   ''' <summary>Construit un nouvel objet AdhesionPrelAutoUpdatedEventArgs</summary>
   ''' <param name="current">Adhésion mise à jour concernée par l'évènement.</param>
   ''' <param name="action">Action réalisée sur l'objet concerné par l'évènement.</param>
   Public Sub New(ByVal current As AdhesionPrelAuto, ByVal action As ActionRealiseSurObjet)
      ' The reference is kept as is, with no copy and no null check, so handlers see later changes
      ' to the enrolment.
      _CurrentAdhesionPrelAuto = current
      _Action = action
   End Sub
#End Region

#Region "Accesseurs"
   ''' <summary>Accesseur en lecture seule sur l'adhésion actuelle concernée par l'action.</summary>
   ''' <value>Un <see cref="AdhesionPrelAuto" />.</value>
   Public ReadOnly Property CurrentAdhesionPrelAuto As AdhesionPrelAuto
      Get
         Return _CurrentAdhesionPrelAuto
      End Get
   End Property

   ''' <summary>Accesseur en lecture seule sur l'action réalisée sur l'objet.</summary>
   ''' <value>Une valeur de type <see cref="ActionRealiseSurObjet" />.</value>
   Public ReadOnly Property Action As ActionRealiseSurObjet
      Get
         ' The action is fixed at construction and cannot change afterwards.
         Return _Action
      End Get
   End Property
#End Region

#Region "Stockage des données"
   Private _CurrentAdhesionPrelAuto As AdhesionPrelAuto
   Private _Action As ActionRealiseSurObjet
#End Region
End Class
End Namespace
