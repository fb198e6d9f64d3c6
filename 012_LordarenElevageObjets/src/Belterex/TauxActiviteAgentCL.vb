' Holds one activity-rate record for an agent and a start date, labelled "Taux d'activité d'un
' agent CL". A record is read by its key through belterex.sp_get_CL_RFTXACTI_Id, or by a search
' date through belterex.sp_get_CL_RFTXACTI_OclAgentDtRech. The rate is kept as read and divided by
' 100 only in TauxActivite. The agent number also yields a sector number. Through that sector,
' Secteur supplies the controller names and the agent number used when reloading.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient


Namespace Belterex

    ''' <summary>
    ''' Read-only entity whose fields change only through FillEntityFromDataRow or deserialization.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TauxActiviteAgentCL
        Inherits GallaTor.Objets.Core.DataEntity
        Implements ICopyable(Of TauxActiviteAgentCL)


#Region " Private data members "

        ''' <summary>
        ''' Rate as stored in the row; TauxActivite divides it by 100 on every read.
        ''' </summary>
        Private _TxActi As Double

        Private _NumOcl As String

        Private _DateDeb As Date

        ''' <summary>
        ''' Date.MinValue when the row has no end date.
        ''' </summary>
        Private _DateFin As Date

        ''' <summary>
        ''' Agent number as read; NumeroSecteur derives the sector number from it.
        ''' </summary>
        Private _NAgent As String

        Private _DMAJ As Date

#End Region 'Private data members

#Region " Constructors "

        Private Sub New(ByVal dRow As System.Data.DataRow, _
                        ByVal rowPosition As Integer)
            MyBase.new(dRow, rowPosition)

        End Sub 'New

#End Region 'Constructors

#Region " NonClonable entities "

        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

        End Sub 'New

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                                  ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub 'GetObjectData


#End Region 'NonClonable entities

#Region " FastSerializable support "

        ''' <summary>
        ''' Writes the base data first, then the fields in a fixed order mirrored by
        ''' InternalDeserializeOwnedData. The rate uses plain Write, so it must be read with
        ''' ReadDouble rather than an optimized reader.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
                                                           ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .Write(_TxActi)
                .WriteOptimized(_NumOcl)
                .WriteOptimized(_DateDeb)
                .WriteOptimized(_DateFin)
                .WriteOptimized(_NAgent)
                .WriteOptimized(_DMAJ)

            End With
        End Sub 'InternalSerializeOwnedData

        ''' <summary>
        ''' Reads back in the order written above; changing one side alone shifts every later value.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, _
                                                             ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                _TxActi = .ReadDouble()
                _NumOcl = .ReadOptimizedString()
                _DateDeb = .ReadOptimizedDateTime()
                _DateFin = .ReadOptimizedDateTime()
                _NAgent = .ReadOptimizedString()
                _DMAJ = .ReadOptimizedDateTime()

            End With

        End Sub 'InternalDeserializeOwnedData

#End Region 'FastSerializable support

#Region " Cloning support "

        Public Shadows Function Copy() As TauxActiviteAgentCL Implements ICopyable(Of TauxActiviteAgentCL).Copy

            Return DirectCast(MyBase.CopyCore(), TauxActiviteAgentCL)

        End Function 'Copy

#End Region 'Cloning support

#Region " Business methods "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Joins the agent number and the start date. ToShortDateString follows the current
                ' culture, so the label varies between cultures.
                Return ("{0}-{1}").ToFormatInvariant(_NAgent, _DateDeb.ToShortDateString)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Taux d'activité d'un agent CL"
            End Get
        End Property

        ''' <summary>
        ''' TXACTI, DATEDEB and DMAJ are read without null tests; only DATEFIN maps a null to
        ''' Date.MinValue.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, _
                                                      ByVal rowPosition As Integer)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' Champs principaux
            _TxActi = CType(dRow.Item("TXACTI"), Double)
            _NumOcl = dRow.Item("NUMOCL").ToString
            _DateDeb = dRow.Item("DATEDEB")
            _DateFin = If(Not dRow.IsNull("DATEFIN"), CType(dRow.Item("DATEFIN"), Date), Date.MinValue)
            _NAgent = dRow.Item("NAGENT").ToString
            _DMAJ = CType(dRow.Item("DMAJ"), Date)

        End Sub 'FillEntityFromDataRow

        ''' <summary>
        ''' Rebuilds the key from properties. The sector comes from Secteur.GetSecteur on the
        ''' derived sector number, and ReadData then takes the agent number from that Secteur rather
        ''' than from _NAgent.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(NumeroOcl, Secteur, DateDebut)
            End Get
        End Property

#Region " Public properties "

        ''' <summary>
        ''' Divides the stored value by 100, so a stored 80 gives 0.8.
        ''' </summary>
        Public ReadOnly Property TauxActivite() As Double

            Get
                Return _TxActi / 100
            End Get
        End Property

        Public ReadOnly Property NumeroOcl() As String

            Get
                Return _NumOcl
            End Get
        End Property

        Public ReadOnly Property DateDebut() As Date

            Get
                Return _DateDeb
            End Get
        End Property

        Public ReadOnly Property DateFin() As Date

            Get
                Return _DateFin
            End Get
        End Property

        Public ReadOnly Property NumeroControleur() As String
            Get
                Return _NAgent

            End Get
        End Property

        ''' <summary>
        ''' Accepts two lengths. A 3-character value is returned as is, and a 5-character one yields
        ''' its last three characters, so "12345" gives "345". Nothing, empty or any other length
        ''' gives an empty string.
        ''' </summary>
        Public ReadOnly Property NumeroSecteur() As String
            Get
                If String.IsNullOrEmpty(_NAgent) Then
                    Return String.Empty
                End If
                If _NAgent.Length = 3 Then
                    Return _NAgent
                End If
                If _NAgent.Length <> 5 Then
                    Return String.Empty
                End If

                ' Déduction du numéro de secteur
                ' à partir du numéro de contrôleur
                Return _NAgent.Substring(2, 3)
            End Get
        End Property

        ''' <summary>
        ''' Looks the sector up on every read. NomControleur and NomControleurComplet each read it
        ''' once and return an empty string when it is Nothing.
        ''' </summary>
        Public ReadOnly Property Secteur() As Secteur
            Get
                Return Secteur.GetSecteur(NumeroSecteur)

            End Get
        End Property

        Public ReadOnly Property NomControleur() As String
            Get
                Dim sect As Secteur = Secteur
                If sect IsNot Nothing Then
                    Return sect.NomControleur
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property NomControleurComplet() As String
            Get
                Dim sect As Secteur = Secteur
                If sect IsNot Nothing Then
                    Return sect.NomControleurComplet
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property DateMaj() As Date

            Get
                Return _DMAJ
            End Get
        End Property


#End Region 'Public properties

#End Region 'Business methods

#Region " Data access "

        ''' <summary>
        ''' Takes the agent number from the Secteur argument's NumeroControleur, so that argument
        ''' must not be Nothing.
        ''' </summary>
        Private Shared Function ReadData(ByVal numOcl As String, ByVal nAgent As Secteur, ByVal dtDebut As Date) As System.Data.DataRow

            Dim d As SqlServerWorker = BelterexDataWorker.NewInstance()

            Return d.GetDataRow(System.Data.CommandType.StoredProcedure, _
                                           "belterex.sp_get_CL_RFTXACTI_Id", _
                                           New Microsoft.Data.SqlClient.SqlParameter("@NUMOCL", numOcl), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@NAGENT", nAgent.NumeroControleur), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@DATEDEB", dtDebut) _
                                                                                    )
        End Function 'ReadData


#Region " Load methods "

        ''' <summary>
        ''' Rejects a Nothing sector and returns Nothing when no row matches the OCL number, agent
        ''' and start date.
        ''' </summary>
        Public Shared Function Load(ByVal numOcl As String, ByVal nAgent As Secteur, ByVal dtDebut As Date) As TauxActiviteAgentCL

            If nAgent Is Nothing Then
                Throw New ArgumentNullException("nAgent")
            End If

            Dim record As System.Data.DataRow = ReadData(numOcl, nAgent, dtDebut)

            If record IsNot Nothing Then
                Return New TauxActiviteAgentCL(record, 1)
            Else
                Return Nothing
            End If

        End Function 'Load

        ''' <summary>
        ''' Same check and result as Load, but queries by a search date through a different
        ''' procedure, using its own worker instead of ReadData.
        ''' </summary>
        Public Shared Function LoadDateRech(ByVal numOcl As String, ByVal nAgent As Secteur, ByVal dtRech As Date) As TauxActiviteAgentCL

            If nAgent Is Nothing Then
                Throw New ArgumentNullException("nAgent")
            End If

            Dim d As SqlServerWorker = BelterexDataWorker.NewInstance()

            Dim record As System.Data.DataRow = d.GetDataRow(System.Data.CommandType.StoredProcedure, _
                                           "belterex.sp_get_CL_RFTXACTI_OclAgentDtRech", _
                                           New Microsoft.Data.SqlClient.SqlParameter("@NUMOCL", numOcl), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@NAGENT", nAgent.NumeroControleur), _
                                           New Microsoft.Data.SqlClient.SqlParameter("@DtRech", dtRech) _
                                                                                    )
            If record IsNot Nothing Then
                Return New TauxActiviteAgentCL(record, 1)
            Else
                Return Nothing
            End If

        End Function 'LoadDateRech

#End Region 'Load methods

#End Region 'Data access

    End Class 'TauxActiviteAgentCL

End Namespace
