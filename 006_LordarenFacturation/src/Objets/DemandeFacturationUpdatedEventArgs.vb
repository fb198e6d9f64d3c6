#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports System
Imports System.Diagnostics
Imports GallaTor.Objets.Core

#End Region

Namespace Objets

    ''' <summary>
    ''' Arguments passés par l'événement 'DemandeFacturationUpdated'
    ''' </summary>
    <DebuggerStepThrough()> _
    Public NotInheritable Class DemandeFacturationUpdatedEventArgs
        Inherits EventArgs

#Region " Fields "

        ''' <summary>
        ''' Récupère une copie de la dernière demande de facturation mise à jour.
        ''' </summary>
        Private _CurrentDemandeFacturation As DemandeFacturation

        ''' <summary>
        ''' Récupère l'action qui a été réalisée sur l'objet.
        ''' </summary>
        Private _Action As ActionRealiseSurObjet

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="currentDemandeFacturation">Instance d'une <see cref="DemandeFacturation"/></param>
        ''' <param name="action">Instance d'une <see cref="ActionRealiseSurObjet"/></param>
        Public Sub New(ByVal currentDemandeFacturation As DemandeFacturation, ByVal action As ActionRealiseSurObjet)

            ' The null check must come before Copy is called on the argument.
            MyBase.New()
            If (currentDemandeFacturation Is Nothing) Then _
                Throw New ArgumentNullException("currentDemandeFacturation")
            ' Stores the value returned by Copy rather than the reference passed in.
            Me._CurrentDemandeFacturation = currentDemandeFacturation.Copy()
            Me._Action = action

        End Sub

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' <para>Récupère une copie de la dernière demande de facturation mise à jour.</para>
        ''' </summary>
        Public ReadOnly Property CurrentDemandeFacturation() As DemandeFacturation
            Get
                ' Each call returns the same stored instance, not a new copy.
                Return Me._CurrentDemandeFacturation
            End Get
        End Property

        ''' <summary>
        ''' <para>Récupère l'action qui a été réalisée sur l'objet.</para>
        ''' </summary>
        Public ReadOnly Property Action() As ActionRealiseSurObjet
            Get
                Return Me._Action
            End Get
        End Property

#End Region

    End Class

End Namespace
