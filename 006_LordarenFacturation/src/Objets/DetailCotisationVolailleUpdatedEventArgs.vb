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
    ''' Arguments passés par l'événement 'DetailCotisationVolailleUpdated'
    ''' </summary>
    <DebuggerStepThrough()> _
      Public NotInheritable Class DetailCotisationVolailleUpdatedEventArgs
        Inherits EventArgs

#Region " Fields "

        ''' <summary>
        ''' Récupère une copie du dernier détail de cotisation volaille mise à jour.
        ''' </summary>
        Private _CurrentDetailCotisationVolaille As DetailCotisationVolaille

        ''' <summary>
        ''' Récupère l'action qui a été réalisée sur l'objet.
        ''' </summary>
        Private _Action As ActionRealiseSurObjet

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="current">Instance d'un <see cref="DetailCotisationVolaille"/></param>
        ''' <param name="action">Instance d'une <see cref="ActionRealiseSurObjet"/></param>
        Public Sub New(ByVal current As DetailCotisationVolaille, ByVal action As ActionRealiseSurObjet)

            MyBase.New()
            ' The null check must come before Copy is called on the argument.
            If (current Is Nothing) Then _
                Throw New ArgumentNullException("current")
            ' Stores the value returned by Copy rather than the reference passed in.
            Me._CurrentDetailCotisationVolaille = current.Copy()
            Me._Action = action

        End Sub

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' <para>Récupère une copie du dernier détail de cotisation volaille mise à jour.</para>
        ''' </summary>
        Public ReadOnly Property CurrentDetailCotisationVolaille() As DetailCotisationVolaille
            Get
                ' Each call returns the same stored instance, not a new copy.
                Return Me._CurrentDetailCotisationVolaille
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
