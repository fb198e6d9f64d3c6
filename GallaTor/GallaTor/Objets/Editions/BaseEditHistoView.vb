Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Base of the views of the edition history: one row per printed document with the
    ''' recipient it was sent to. Derived classes read the row and name the recipient.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseEditHistoView
        Inherits UpdatableDataEntity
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

        ''' <summary>Rank of the printing in the history.</summary>
        Public MustOverride ReadOnly Property Rang As Byte Implements IEditHistoView.Rang

        ''' <summary>When the document was printed.</summary>
        Public MustOverride ReadOnly Property DateHeureEdition As Date Implements IEditHistoView.DateHeureEdition

        ''' <summary>Model the document was printed from.</summary>
        Public MustOverride ReadOnly Property Modele As BaseModeleEdition

        ''' <summary>Whether this printing is the last one (highest rank) of its document.</summary>
        Public MustOverride ReadOnly Property EstDernierRang As Boolean

        ''' <summary>Whether the printed document is known.</summary>
        Public MustOverride ReadOnly Property IsDefinedEdit As Boolean

        ''' <summary>Whether the follow-up of this printing is known.</summary>
        Public MustOverride ReadOnly Property IsDefinedSuivi As Boolean

        ''' <summary>Whether this printing waits for an answer.</summary>
        Public MustOverride ReadOnly Property SuiviReponse As Boolean

        ''' <summary>Code of the answer received ("OK", "RE" ...), empty while none.</summary>
        Public MustOverride ReadOnly Property CodeReponse As String

    End Class

End Namespace
