Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Base of the views of the edition history: one row per printed document with the
    ''' recipient it was sent to. Derived classes read the row and name the recipient.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseEditHistoView
        Inherits DataEntity
        Implements IEditHistoView

#Region " Constructeurs "

        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Destinataire "

        ''' <summary>Name of the recipient.</summary>
        Public MustOverride ReadOnly Property DenominationTiers() As String

        ''' <summary>Short name of the recipient.</summary>
        Public MustOverride ReadOnly Property DenominationCourteTiers() As String

        ''' <summary>Town of the recipient.</summary>
        Public MustOverride ReadOnly Property CommuneTiers() As String

        ''' <summary>Identifier of the recipient.</summary>
        Public MustOverride ReadOnly Property IdentifiantTiers() As String

#End Region

    End Class

End Namespace
