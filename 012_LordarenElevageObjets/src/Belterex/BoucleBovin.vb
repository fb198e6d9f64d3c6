Imports Microsoft.Data.SqlClient

Namespace Belterex

    ''' <summary>
    ''' Représente une ligne du fichier SKB dans la tables des Boucles
    ''' </summary>
    <Serializable()>
    Public Class BoucleBovin
        Inherits GallaTor.Objets.Core.DataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of BoucleBovin)

#Region " Déclaration(s) "
        Private _CodUtil As UtilisationBoucleBovin
        Private _TDaUtil As DateTime
        Private _NuCom As Integer
        Private _NuCompRendu As Integer
        Private _NuEnt As String
        Private _TypeBou As String
        Private _Cheptel As IdentifiantCheptel
        Private _Bovin As IdentifiantBovin
        Private _NuSerie As String
        Private _NuTrav As String
        Private _CodReb As String
        Private _TDComm As DateTime
        Private _TDLivr As DateTime
        Private _TDRetour As DateTime
        Private _NuComFab As String
        Private _DtAttribution As DateTime
        Private _Departement As String
        Private _CodRetour As String
        Private _Electro As String
        Private _CodeFab As String
        Private _CodeEspece As String
        Private _TypePdt As String
        Private _RepPdt1 As String
        Private _RepPdt2 As String
        Private _TypeBoucle As String

#End Region

#Region " Constructeur(s) "
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Serialization "
        <Security.SecurityCritical()>
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The write order here must match the read order in InternalDeserializeOwnedData field by
        ''' field. Adding a field means adding it at the same position in both methods, and older
        ''' streams then no longer line up.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The enum is stored as its Int32 value. Renumbering members of UtilisationBoucleBovin
            ' changes what previously written streams read back as.
            writer.WriteOptimized(CInt(_CodUtil))
            writer.WriteOptimized(_TDaUtil)
            writer.WriteOptimized(_NuCom)
            writer.WriteOptimized(_NuCompRendu)
            writer.WriteOptimized(_NuEnt)
            writer.WriteOptimized(_TypeBou)
            writer.WriteObject(_Cheptel)
            writer.WriteObject(_Bovin)
            writer.WriteOptimized(_NuSerie)
            writer.WriteOptimized(_NuTrav)
            writer.WriteOptimized(_CodReb)
            writer.WriteOptimized(_TDComm)
            writer.WriteOptimized(_TDLivr)
            writer.WriteOptimized(_TDRetour)
            writer.WriteOptimized(_NuComFab)
            writer.WriteOptimized(_DtAttribution)
            writer.WriteOptimized(_Departement)
            writer.WriteOptimized(_CodRetour)
            writer.WriteOptimized(_Electro)
            writer.WriteOptimized(_CodeFab)
            writer.WriteOptimized(_CodeEspece)
            writer.WriteOptimized(_TypePdt)
            writer.WriteOptimized(_RepPdt1)
            writer.WriteOptimized(_RepPdt2)
            writer.WriteOptimized(_TypeBoucle)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Must mirror the write sequence in InternalSerializeOwnedData, including the
                ' Int32 form of the enum and the two objects read with ReadObject.
                _CodUtil = CType(.ReadOptimizedInt32, UtilisationBoucleBovin)
                _TDaUtil = .ReadOptimizedDateTime
                _NuCom = .ReadOptimizedInt32
                _NuCompRendu = .ReadOptimizedInt32
                _NuEnt = .ReadOptimizedString
                _TypeBou = .ReadOptimizedString
                _Cheptel = .ReadObject()
                _Bovin = .ReadObject()
                _NuSerie = .ReadOptimizedString
                _NuTrav = .ReadOptimizedString
                _CodReb = .ReadOptimizedString
                _TDComm = .ReadOptimizedDateTime
                _TDLivr = .ReadOptimizedDateTime
                _TDRetour = .ReadOptimizedDateTime
                _NuComFab = .ReadOptimizedString
                _DtAttribution = .ReadOptimizedDateTime
                _Departement = .ReadOptimizedString
                _CodRetour = .ReadOptimizedString
                _Electro = .ReadOptimizedString
                _CodeFab = .ReadOptimizedString
                _CodeEspece = .ReadOptimizedString
                _TypePdt = .ReadOptimizedString
                _RepPdt1 = .ReadOptimizedString
                _RepPdt2 = .ReadOptimizedString
                _TypeBoucle = .ReadOptimizedString
            End With
        End Sub

#End Region

#Region " Méthodes "
        Public Function Copy() As BoucleBovin Implements GallaTor.Objets.Core.ICopyable(Of BoucleBovin).Copy
            Return CType(CopyCore(), BoucleBovin)
        End Function
#End Region

#Region " Membres de GallaTor.Core.IEntiteMetier "
        ''' <summary>
        ''' Spécifie l'identité de l'entité métier
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' A tag that is not attached to an animal has an empty identity.
                If Bovin IsNot Nothing Then
                    Return _Bovin.ToString
                Else
                    Return String.Empty
                End If

            End Get
        End Property

        ''' <summary>
        ''' Spécifie le type d'entité métier
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Boucles bovines"
                End Get
        End Property
#End Region

#Region " Membres de DataEntity "
        ''' <summary>
        ''' Maps one row of the tag table onto the fields. Every column named here must exist in the
        ''' table, even when its value is null.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' A null CodUtil becomes the enum value 0, whether or not UtilisationBoucleBovin
            ' declares a member with that value.
            _CodUtil = CType(If(Not dRow.IsNull("CodUtil"), CInt(dRow.Item("CodUtil")), 0), UtilisationBoucleBovin)
            ' Date.MinValue stands for "no date" in every date field of this entity. Callers
            ' should test against it rather than against a null value.
            _TDaUtil = If(Not dRow.IsNull("TDaUtil"), CDate(dRow.Item("TDaUtil")), Date.MinValue)
            _NuCom = If(Not dRow.IsNull("NuCom"), CInt(dRow.Item("NuCom")), 0)
            _NuCompRendu = If(Not dRow.IsNull("NuCompRendu"), CInt(dRow.Item("NuCompRendu")), 0)
            _NuEnt = If(Not dRow.IsNull("NuEnt"), dRow.Item("NuEnt").ToString(), String.Empty)
            _TypeBou = If(Not dRow.IsNull("TypeBou"), dRow.Item("TypeBou").ToString(), String.Empty)
            ' The herd number is always built with the country code "FR".
            _Cheptel = If(Not dRow.IsNull("Cheptel"), New IdentifiantCheptel("FR", dRow.Item("Cheptel").ToString), Nothing)
            ' The animal's country code and number are kept in locals, and the identifier is built
            ' only at the end. This is because the default country code depends on _TypeBou, which
            ' is set in between.
            Dim Cpb As String = If(Not dRow.IsNull("CpBovin"), dRow.Item("CpBovin").ToString(), String.Empty)
            Dim NB As String = If(Not dRow.IsNull("Bovin"), dRow.Item("Bovin").ToString(), String.Empty)
            _NuSerie = If(Not dRow.IsNull("NuSerie"), dRow.Item("NuSerie").ToString(), String.Empty)
            _NuTrav = If(Not dRow.IsNull("NuTrav"), dRow.Item("NuTrav").ToString(), String.Empty)
            _CodReb = If(Not dRow.IsNull("CodReb"), dRow.Item("CodReb").ToString(), String.Empty)
            _TDComm = If(Not dRow.IsNull("TDComm"), CDate(dRow.Item("TDComm")), Date.MinValue)
            _TDLivr = If(Not dRow.IsNull("TDLivr"), CDate(dRow.Item("TDLivr")), Date.MinValue)
            _TDRetour = If(Not dRow.IsNull("TDRetour"), CDate(dRow.Item("TDRetour")), Date.MinValue)
            _NuComFab = If(Not dRow.IsNull("NuComFab"), dRow.Item("NuComFab").ToString(), String.Empty)
            ' The TDAttribution column feeds _DtAttribution, and so the DateAttribution property.
            _DtAttribution = If(Not dRow.IsNull("TDAttribution"), CDate(dRow.Item("TDAttribution")), Date.MinValue)
            ' No IsNull test here. A null value still gives an empty string, because
            ' DBNull.ToString returns String.Empty.
            _Departement = dRow.Item("Departement").ToString()
            _CodRetour = If(Not dRow.IsNull("CodRetour"), dRow.Item("CodRetour").ToString(), String.Empty)
            _Electro = If(Not dRow.IsNull("Electro"), dRow.Item("Electro").ToString(), String.Empty)
            _CodeFab = If(Not dRow.IsNull("CodeFab"), dRow.Item("CodeFab").ToString(), String.Empty)
            _CodeEspece = If(Not dRow.IsNull("CodeEspece"), dRow.Item("CodeEspece").ToString(), String.Empty)
            ' The column is named TypPdt, not TypePdt.
            _TypePdt = If(Not dRow.IsNull("TypPdt"), dRow.Item("TypPdt").ToString(), String.Empty)
            _RepPdt1 = If(Not dRow.IsNull("RepPdt1"), dRow.Item("RepPdt1").ToString(), String.Empty)
            _RepPdt2 = If(Not dRow.IsNull("RepPdt2"), dRow.Item("RepPdt2").ToString(), String.Empty)
            _TypeBoucle = If(Not dRow.IsNull("TypeBoucle"), dRow.Item("TypeBoucle").ToString(), String.Empty)
            'cas Pyrénées
            If String.IsNullOrEmpty(Cpb) Then
                ' Only tag type "4" gets the default country code "FR". Any other type keeps an
                ' empty country code.
                Cpb = If(_TypeBou = "4", "FR", String.Empty)
            End If
            ' An identifier is built only when there is a number, and an empty country code does
            ' not prevent it. Example: CpBovin null, TypeBou "4" and Bovin "1234" give
            ' IdentifiantBovin("FR", "1234").
            _Bovin = If(String.IsNullOrEmpty(NB), Nothing, New IdentifiantBovin(Cpb, NB))

        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' A single tag row cannot be reloaded. Return Nothing only satisfies the property
                ' signature.
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property
#End Region

#Region " Propriétés "
        Public ReadOnly Property CodeUtilisation() As UtilisationBoucleBovin
            Get
                Return _CodUtil
            End Get
        End Property

        Public ReadOnly Property DateUtilisation() As Date
            Get
                Return _TDaUtil
            End Get
        End Property

        Public ReadOnly Property NumeroCommande() As Integer
            Get
                Return _NuCom
            End Get
        End Property

        Public ReadOnly Property NumeroCompteRendu() As Integer
            Get
                Return _NuCompRendu
            End Get
        End Property

        Public ReadOnly Property NumeroEntite() As String
            Get
                Return _NuEnt
            End Get
        End Property

        Public ReadOnly Property TypeBoucle() As String
            Get
                Return _TypeBou
            End Get
        End Property

        ''' <summary>
        ''' Holder herd read from the Cheptel column, always with the "FR" country code.
        ''' </summary>
        Public ReadOnly Property NumeroCheptelDet() As IdentifiantCheptel
            Get
                Return _Cheptel
            End Get
        End Property

        Public ReadOnly Property Bovin() As IdentifiantBovin
            Get
                Return _Bovin
            End Get
        End Property

        Public ReadOnly Property NumeroSerie() As String
            Get
                Return _NuSerie
            End Get
        End Property

        Public ReadOnly Property NumeroTravail() As String
            Get
                Return _NuTrav
            End Get
        End Property

        Public ReadOnly Property CodeRebouclage() As String
            Get
                Return _CodReb
            End Get
        End Property

        Public ReadOnly Property DateCommande() As DateTime
            Get
                Return _TDComm
            End Get
        End Property

        Public ReadOnly Property DateLivraison() As DateTime
            Get
                Return _TDLivr
            End Get
        End Property

        Public ReadOnly Property DateRetour() As DateTime
            Get
                Return _TDRetour
            End Get
        End Property

        Public ReadOnly Property NumeroCommandeFabricant() As String
            Get
                Return _NuComFab
            End Get
        End Property

        Public ReadOnly Property DateAttribution() As DateTime
            Get
                Return _DtAttribution
            End Get
        End Property

        Public ReadOnly Property Departement() As String
            Get
                Return _Departement
            End Get
        End Property

        Public ReadOnly Property CodeRetour() As String
            Get
                Return _CodRetour
            End Get
        End Property

        Public ReadOnly Property TypeElectronique() As String
            Get
                Return _Electro
            End Get
        End Property

        Public ReadOnly Property CodeFabricant() As String
            Get
                Return _CodeFab
            End Get
        End Property

        Public ReadOnly Property CodeEspece() As String
            Get
                Return _CodeEspece
            End Get
        End Property

        Public ReadOnly Property TypeProduit() As String
            Get
                Return _TypePdt
            End Get
        End Property

        Public ReadOnly Property RepereProduit1() As String
            Get
                Return _RepPdt1
            End Get
        End Property

        Public ReadOnly Property RepereProduit2() As String
            Get
                Return _RepPdt2
            End Get
        End Property

        ''' <summary>
        ''' Not the same value as TypeBoucle. That property returns the TypeBou column, while this
        ''' one returns the separate TypeBoucle column.
        ''' </summary>
        Public ReadOnly Property TypeRepere() As String
            Get
                Return _TypeBoucle
            End Get
        End Property
#End Region

#Region " Objets associés "
        ''' <summary>
        ''' Charge l'objet Cheptel livrés par ce lot
        ''' </summary>
        Public ReadOnly Property CheptelDetenteur() As Cheptel
            Get
                ' Each read of this property loads the herd again, and nothing is cached here.
                Return Cheptel.Load(_Cheptel)
            End Get
        End Property
#End Region

#Region " Propriétés Statiques "
        ''' <summary>
        ''' Shared by every instance in the process. Once set, it keeps its value until the process
        ''' ends.
        ''' </summary>
        Private Shared _DtFicSkb As Date
        ''' <summary>
        ''' Renvoie la date du dernier fichier SKB chargé.
        ''' </summary>
        Public Shared ReadOnly Property DateChargementFichier() As Date
            Get
                ' The query only runs while the field still holds Date.MinValue, which is what
                ' Nothing means for a Date. After the first successful read, later loads of the
                ' tag file are not seen by this property.
                If _DtFicSkb = Nothing Then
                    ' The maximum is taken over the whole table, not per herd. DirectCast needs
                    ' the scalar result to be a Date.
                    Dim valeur As Object = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance.ExecuteScalar(System.Data.CommandType.Text, "SELECT MAX(TDaUtil) FROM belterex.SKB;")
                    If valeur IsNot Nothing AndAlso Not Convert.IsDBNull(valeur) Then _DtFicSkb = DirectCast(valeur, Date)
                End If
                Return _DtFicSkb
            End Get
        End Property

#End Region
    End Class


    ''' <summary>
    ''' Représente une collection d'éléments <see cref="BoucleBovin"/>
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BoucleBovinCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of BoucleBovin)

#Region " Constructeurs "
        ''' <summary>
        ''' Private so that instances only come from NewInstance or from deserialization.
        ''' </summary>
        Private Sub New()
        End Sub

        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Serialization "
        <Security.SecurityCritical()>
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region " Fabrique "
        Public Shared Function NewInstance() As BoucleBovinCollection
            Return New BoucleBovinCollection
        End Function

        ''' <summary>
        ''' Wraps an existing sequence of entities, for example the result of a query over another
        ''' collection, in a new collection.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BoucleBovin)) As BoucleBovinCollection
            Dim Result As BoucleBovinCollection = NewInstance()
            Result.InitializeCollection(queryResult)
            Return Result
        End Function
#End Region

#Region " Chargeurs de données "
        ''' <summary>
        ''' Charge la liste des boucles avec lectrochip livrées à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="chept">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="typeElectro">Correspond au type de puce électronique. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        Public Shared Function LoadElec(ByVal chept As Cheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal typeElectro As String) As BoucleBovinCollection
            ' Only chept itself is checked. Its NumeroCheptel must also be set, because
            ' LoadListeElec reads its Numero without a test.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return LoadListeElec(chept.NumeroCheptel, dtMin, dtMax, typeBoucle, typeElectro, Nothing)
        End Function
        ''' <summary>
        ''' Charge la liste des boucles avec lectrochip livrés à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="chept">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="typeElectro">Correspond au type de puce électronique. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="handler">Objet EventHandler au traitement de données</param>
        Public Shared Function LoadElec(ByVal chept As Cheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal typeElectro As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BoucleBovinCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return LoadListeElec(chept.NumeroCheptel, dtMin, dtMax, typeBoucle, typeElectro, handler)
        End Function

        ''' <summary>
        ''' Charge la liste des boucles avec lectrochip livrés à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="numeroCheptel">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="typeElectro">Correspond au type de puce électronique. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        Public Shared Function LoadElec(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal typeElectro As String) As BoucleBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadListeElec(numeroCheptel, dtMin, dtMax, typeBoucle, typeElectro, Nothing)
        End Function
        ''' <summary>
        ''' Charge la liste des boucles avec lectrochip livrés à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="numeroCheptel">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="typeElectro">Correspond au type de puce électronique. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="handler">Objet EventHandler au traitement de données</param>
        Public Shared Function LoadElec(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal typeElectro As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BoucleBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadListeElec(numeroCheptel, dtMin, dtMax, typeBoucle, typeElectro, handler)
        End Function

        ''' <summary>
        ''' Charge la liste des boucles conventionnelles livrées à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="chept">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        Public Shared Function LoadConv(ByVal chept As Cheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String) As BoucleBovinCollection
            ' Only chept itself is checked. Its NumeroCheptel must also be set, because
            ' LoadListeConv reads its Numero without a test.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return LoadListeConv(chept.NumeroCheptel, dtMin, dtMax, typeBoucle, Nothing)
        End Function

        ''' <summary>
        ''' Charge la liste des boucles conventionnelles livrées à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="chept">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="handler">Objet EventHandler au traitement de données</param>
        Public Shared Function LoadConv(ByVal chept As Cheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BoucleBovinCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return LoadListeConv(chept.NumeroCheptel, dtMin, dtMax, typeBoucle, handler)
        End Function

        ''' <summary>
        ''' Charge la liste des boucles conventionnelles livrées à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="numeroCheptel">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        Public Shared Function LoadConv(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String) As BoucleBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadListeConv(numeroCheptel, dtMin, dtMax, typeBoucle, Nothing)
        End Function

        ''' <summary>
        ''' Charge la liste des boucles conventionnelles livrées à un cheptel sur une période donnée.
        ''' </summary>
        ''' <param name="numeroCheptel">Correspond au cheptel à lire.</param>
        ''' <param name="dtMin">Correspond à la date minimum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées avant la dtMax sont lues.</param>
        ''' <param name="dtMax">Correspond à la date maximum à lire. Si la valeur est <see cref="Date.MinValue"/>, toutes les entrées après la dtMin sont lues.</param>
        ''' <param name="typeBoucle">Correspond à la situation d'attribution à lire. Si la valeur est <b>String.Empty</b> ou <b>Nothing</b>, toutes les entrées sont lues.</param>
        ''' <param name="handler">Objet EventHandler au traitement de données</param>
        Public Shared Function LoadConv(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BoucleBovinCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadListeConv(numeroCheptel, dtMin, dtMax, typeBoucle, handler)
        End Function

#Region "Private"
        ''' <summary>
        ''' Shared body of the four LoadElec overloads. Each public overload has already rejected a
        ''' missing herd, and the handler may be Nothing.
        ''' </summary>
        Private Shared Function LoadListeElec(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal typeElectro As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BoucleBovinCollection

            Dim dw As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance()
            Dim result As BoucleBovinCollection = NewInstance()
            ' Events are connected before the query so the handler receives notifications during
            ' GetDataTable and Fill. They are disconnected after the collection is filled.
            ConnectDataProcessingEvents(result, dw, handler)

            ' An empty or Nothing filter is sent as "%", the value that stands for the documented
            ' case where every entry is read. Both filters are handled the same way.
            If String.IsNullOrEmpty(typeBoucle) Then typeBoucle = "%"
            If String.IsNullOrEmpty(typeElectro) Then typeElectro = "%"
            ' Only the Numero part of the herd identifier is sent. The dates are passed unchanged,
            ' including Date.MinValue.
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_SKB_ForListe_Elec",
                                                   New SqlParameter("@DtMin", dtMin),
                                                   New SqlParameter("@DtMax", dtMax),
                                                   New SqlParameter("@Cheptel", numeroCheptel.Numero),
                                                   New SqlParameter("@TypeBou", typeBoucle),
                                                   New SqlParameter("@Electro", typeElectro))
            ' When no table comes back, the method returns Nothing rather than an empty
            ' collection, so callers must test for Nothing.
            If dt Is Nothing Then
                result = Nothing
            Else
                result.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(result, dw, handler)
            Return result
        End Function

        ''' <summary>
        ''' Same steps as LoadListeElec, but against the conventional tag procedure and with no
        ''' electronic type filter.
        ''' </summary>
        Private Shared Function LoadListeConv(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeBoucle As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BoucleBovinCollection

            Dim dw As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance()
            Dim result As BoucleBovinCollection = NewInstance()
            ConnectDataProcessingEvents(result, dw, handler)

            ' An empty or Nothing tag type is sent as "%", the value that stands for the
            ' documented case where every entry is read.
            If String.IsNullOrEmpty(typeBoucle) Then typeBoucle = "%"
            Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_SKB_ForListe_Conv",
                                                   New SqlParameter("@DtMin", dtMin),
                                                   New SqlParameter("@DtMax", dtMax),
                                                   New SqlParameter("@Cheptel", numeroCheptel.Numero),
                                                   New SqlParameter("@TypeBou", typeBoucle))
            ' When no table comes back, the method returns Nothing rather than an empty
            ' collection, so callers must test for Nothing.
            If dt Is Nothing Then
                result = Nothing
            Else
                result.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(result, dw, handler)
            Return result
        End Function

#End Region

#End Region

    End Class
End Namespace
