Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Extensions

Namespace Elevage.Objets.OpCom

    ''' <summary>
    ''' Objet metier representant un mouvement d'animal dans le details dans les fichiers de declaration des Op'Com.
    ''' </summary>
    <Serializable>
    Public NotInheritable Class MvtOpCom

        Inherits GallaTor.Objets.Core.BaseEntity

#Region "Public"

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe <see cref="MvtOpCom"/>.
        ''' </summary>
        ''' <param name="opCom"> Identifiant de l'Op'Com. </param>
        ''' <param name="client"> Identifiant du client. </param>
        ''' <param name="dtMvt"> Date du mouvement. </param>
        ''' <param name="bov"> Identifiant du bovin. </param>
        Public Sub New(ByVal opCom As IdentifiantCheptel, ByVal client As IdentifiantCheptel, ByVal denominationClient As String, ByVal dtMvt As Date, ByVal typeMvt As TypeMouvementOpCom, ByVal bov As IdentifiantBovin, ByVal cr As IdentifiantCheptel)

            ' Values are stored as given, without checks, so Nothing is accepted for every
            ' identifier. They are read-only afterwards and change only through deserialization.
            _OpCom = opCom
            _Client = client
            _DenominationClient = denominationClient
            _DateMouvement = dtMvt
            _TypeMouvement = typeMvt
            _Bovin = bov
            _CentreRassemblement = cr

        End Sub

        ''' <summary>
        ''' This type adds no fields of its own here. Its data is written by
        ''' InternalSerializeOwnedData.
        ''' </summary>
        <Security.SecurityCritical>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region "Protected"

        ''' <summary>
        ''' Sérialise les informations propres de cette instance de classe.
        ''' </summary>
        ''' <param name="writer"> Objet qui sérialise effectivement. </param>
        ''' <param name="context"> Contexte de sérialisation. </param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            ' Base data goes first on the write side, and it is read first on the read side too.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The fields are written in a fixed order, and InternalDeserializeOwnedData must read
            ' them back in exactly the same order and with matching types. A new field has to go
            ' at the same position on both sides, and data written with the old layout will not
            ' read back correctly.
            writer.WriteObject(_OpCom)
            writer.WriteObject(_Client)
            ' WriteOptimized(String) pairs with ReadOptimizedString, and WriteOptimized(Date)
            ' pairs with ReadOptimizedDateTime. Changing one type without the other corrupts every
            ' field read after it.
            writer.WriteOptimized(_DenominationClient)
            writer.WriteOptimized(_DateMouvement)
            ' The movement type is stored as its Int32 value. Renumbering TypeMouvementOpCom
            ' changes the meaning of data that is already stored.
            writer.WriteOptimized(CInt(_TypeMouvement))
            writer.WriteObject(_Bovin)
            writer.WriteObject(_CentreRassemblement)


        End Sub

        ''' <summary>
        ''' Désérialise les informations propres de cette instance de classe.
        ''' </summary>
        ''' <param name="reader"> Objet qui désérialise effectivement. </param>
        ''' <param name="context"> Contexte de désérialisation. </param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                ' This order must match the one in InternalSerializeOwnedData field for field.
                _OpCom = CType(.ReadObject(), IdentifiantCheptel)
                _Client = CType(.ReadObject(), IdentifiantCheptel)
                _DenominationClient = .ReadOptimizedString()
                _DateMouvement = .ReadOptimizedDateTime()
                _TypeMouvement = CType(.ReadOptimizedInt32(), TypeMouvementOpCom)
                _Bovin = CType(.ReadObject(), IdentifiantBovin)
                _CentreRassemblement = CType(.ReadObject(), IdentifiantCheptel)

            End With

        End Sub

#End Region

#Region "Private"

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe <see cref="MvtOpCom"/>.
        ''' </summary>
        ''' <param name="info"> Informations de sérialisation. </param>
        ''' <param name="context"> Contexte de sérialisation. </param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            ' The serializer reaches this constructor by reflection even though it is private.
            MyBase.New(info, context)

        End Sub

#End Region

#Region "Public"

        Private _OpCom As IdentifiantCheptel

        ''' <summary>
        ''' Identifiant de l'Op'Com.
        ''' </summary>
        Public ReadOnly Property OpCom() As IdentifiantCheptel
            Get
                Return _OpCom
            End Get
        End Property

        ''' <summary>
        ''' Renvoie le libellé formaté de l'Op'Com.
        ''' </summary>
        Public ReadOnly Property OpComFormatted() As String
            Get

                ' A missing identifier gives an empty string instead of an exception, so display
                ' code can bind to it without checks.
                Return If(_OpCom Is Nothing, String.Empty, _OpCom.IdentifiantTiersFormatted)

            End Get
        End Property

        Private _Client As IdentifiantCheptel

        ''' <summary>
        ''' Identifiant du client.
        ''' </summary>
        Public ReadOnly Property Client() As IdentifiantCheptel
            Get
                Return _Client
            End Get
        End Property

        ''' <summary>
        ''' Renvoie le libellé formaté du client.
        ''' </summary>
        Public ReadOnly Property ClientFormatted() As String
            Get

                Return If(_Client Is Nothing, String.Empty, _Client.IdentifiantTiersFormatted)

            End Get
        End Property

        Private _DenominationClient As String

        ''' <summary>
        ''' Dénomination du client.
        ''' </summary>
        Public ReadOnly Property DenominationClient() As String
            Get
                Return _DenominationClient
            End Get
        End Property

        Private _DateMouvement As Date

        ''' <summary>
        ''' Renvoie la date du mouvement.
        ''' </summary>
        Public ReadOnly Property DateMouvement() As Date
            Get
                Return _DateMouvement
            End Get
        End Property

        Private _TypeMouvement As TypeMouvementOpCom

        ''' <summary>
        ''' Renvoie le type de mouvement d'Op'Com.
        ''' </summary>
        Public ReadOnly Property TypeMouvement() As TypeMouvementOpCom
            Get
                Return _TypeMouvement
            End Get
        End Property

        ''' <summary>
        ''' Renvoie le libellé du type de mouvement.
        ''' </summary>
        Public ReadOnly Property LibelleTypeMouvement() As String
            Get

                ' Any value other than Entree or Sortie, including a default value, gives an empty
                ' label.
                If _TypeMouvement = TypeMouvementOpCom.Entree Then

                    Return "Entrée"

                ElseIf _TypeMouvement = TypeMouvementOpCom.Sortie Then

                    Return "Sortie"

                Else

                    Return String.Empty

                End If

            End Get
        End Property

        Private _Bovin As IdentifiantBovin

        ''' <summary>
        ''' Identifiant du bovin.
        ''' </summary>
        Public ReadOnly Property Bovin() As IdentifiantBovin
            Get
                Return _Bovin
            End Get
        End Property

        ''' <summary>
        ''' Renvoie le libellé formaté du bovin.
        ''' </summary>
        Public ReadOnly Property BovinFormatted() As String
            Get
                ' Bovin may be Nothing, and the label is then empty.
                Return If(_Bovin Is Nothing, String.Empty, _Bovin.IdentifiantBovinFormatted)

            End Get
        End Property

        Private _CentreRassemblement As IdentifiantCheptel

        ''' <summary>
        ''' Identifiant du centre de rassemblement.
        ''' </summary>
        Public ReadOnly Property CentreRassemblement() As IdentifiantCheptel
            Get
                Return _CentreRassemblement
            End Get
        End Property

        ''' <summary>
        ''' Renvoie le libellé formaté du centre de rassemblement.
        ''' </summary>
        Public ReadOnly Property CentreRassemblementFormatted() As String
            Get
                Return If(_CentreRassemblement Is Nothing, String.Empty, _CentreRassemblement.IdentifiantTiersFormatted)

            End Get
        End Property

        ''' <summary>
        ''' Renvoie l'indication du type de l'entité.
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get

                ' A fixed label is returned for every instance, whatever its data.
                Return "Mouvement OpCom"

            End Get
        End Property

        ''' <summary>
        ''' Renvoie l'identité de l'entité.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get

                ' The date part uses the current culture's short date format, even though the
                ' surrounding format is invariant. The type is written as its enum name. The
                ' animal and the client name are not part of the identity, so movements that
                ' differ only by those share the same identity string.
                Return "{0}-{1}-{2}-{3}-{4}".ToFormatInvariant(OpComFormatted, ClientFormatted, _DateMouvement.ToShortDateString(), _TypeMouvement, CentreRassemblementFormatted)

            End Get
        End Property

#End Region

#Region "Private"

#End Region

    End Class

End Namespace
