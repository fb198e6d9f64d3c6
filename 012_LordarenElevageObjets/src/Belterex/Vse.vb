' Builds a fixed 256-character text record from named zones held in a dictionary. Each zone is
' placed using a layout definition that gives its 1-based start and end columns and a format code.
' Vse collects zone values through its constructor and WriteZone. ToString then stamps zones F1,
' F2, F3 and F5, loads the definitions for its code from VseDefinitionDictionary, formats each
' zone that has both a value and a definition, and overwrites that slice of a space-filled buffer.
' VseDefinition is an immutable description of one zone: its position, label, format and a set of
' PrerequisVse values.
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports System.Text
Imports System.Globalization
Imports GallaTor.Extensions

Namespace Belterex
Public Class Vse
    ''' <summary>
    ''' Passed to VseDefinitionDictionary on every build, together with CodeVse, to select the
    ''' layout that is used.
    ''' </summary>
    Private ReadOnly _Cdc As CdcBdni
    ''' <summary>
    ''' Maps each zone id to its raw value. Keys use the default case-sensitive comparison, so "e5"
    ''' and "E5" are different zones. Values stay untyped until ObjectToString converts them
    ''' according to the zone's format.
    ''' </summary>
    Private _Zones As New Dictionary(Of String, Object)


    Public Sub New(ByVal codeVse As String, ByVal typeVse As String, ByVal cdc As CdcBdni)
        MyBase.New()

        _Cdc = cdc
        ' E6 and E5 are the only zones set at construction; CodeVse and TypeVse read them back
        ' trimmed.
        _Zones.Add("E6", codeVse) 'le numero de VSE sur les 3 chiffres
        _Zones.Add("E5", typeVse)
    End Sub

    ''' <summary>
    ''' Each call rebuilds the record and rewrites zones F1, F2, F3 and F5. Two calls can therefore
    ''' differ in their date and time zones, and each call leaves the zone dictionary changed.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return BuildVSE()
    End Function

    Public ReadOnly Property TypeVse() As String
        Get
            If _Zones IsNot Nothing AndAlso _Zones.ContainsKey("E5") Then
                Return _Zones("E5").ToString.Trim
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property CodeVse() As String
        Get
            If _Zones IsNot Nothing AndAlso _Zones.ContainsKey("E6") Then
                Return _Zones("E6").ToString.Trim
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 while zone E9 has never been written; otherwise CInt converts whatever value was
    ''' stored there, which throws if that value is not numeric.
    ''' </summary>
    Public ReadOnly Property NumeroVse() As Integer
        Get
            If _Zones IsNot Nothing AndAlso _Zones.ContainsKey("E9") Then
                Return CInt(_Zones("E9"))
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Retourne la valeur de la zone demandée
    ''' </summary>
    ''' <param name="idZone">Id de la zone à retourner</param>
    Public Function ReadZone(ByVal idZone As String) As Object
        If _Zones Is Nothing Then
            _Zones = New Dictionary(Of String, Object)
        End If

        ' A missing zone yields String.Empty rather than Nothing, so a caller cannot tell an
        ' absent zone from one set to an empty string.
        If Not _Zones.ContainsKey(idZone) Then
            Return String.Empty
        Else
            Return _Zones(idZone)
        End If
    End Function

    ''' <summary>
    ''' Positionne la valeur de la zone demandée
    ''' </summary>
    ''' <param name="idZone">Id de la zone à positionner</param>
    ''' <param name="value">Valeur à positionner</param>
    Public Sub WriteZone(ByVal idZone As String, ByVal value As Object)
        If _Zones Is Nothing Then
            _Zones = New Dictionary(Of String, Object)
        End If

        ' Overwrites an existing value instead of letting Add throw on a duplicate key.
        If _Zones.ContainsKey(idZone) Then
            _Zones(idZone) = value
        Else
            _Zones.Add(idZone, value)
        End If
    End Sub

    Private Function BuildVSE() As String
        ' Read once so that F1 and F2 carry the same instant; which part each one shows depends on
        ' its format code, with D giving the date and H the time.
        Dim currDate As Date = Date.Now

        WriteZone("F1", currDate)
        WriteZone("F2", currDate)
        WriteZone("F3", "025")
        WriteZone("F5", "*")


        ' Only zones that appear in this definition set are output. Values stored under other keys
        ' are ignored, and defined zones with no value stay as spaces.
        Dim dicoVse As New VseDefinitionDictionary(Me.CodeVse, _Cdc)
        Dim strVal As String
        Dim vseDef As VseDefinition

        ' Starts as 256 spaces, so every column not covered by a written zone is blank in the
        ' result.
        Dim sb As New StringBuilder(New String(" "c, 256))

        For Each item As KeyValuePair(Of String, VseDefinition) In dicoVse
            If _Zones.ContainsKey(item.Key) Then
                vseDef = dicoVse(item.Key) 'on n'a plus à la clef, mais le ContainsKey passe par le même champs que l'indexeur...
                strVal = ObjectToString(vseDef.Format, _Zones(item.Key))
                ' Protects the buffer length: each Remove/Insert pair keeps the builder at 256
                ' characters only when the formatted text is exactly Longueur characters long.
                If strVal.Length <> vseDef.Longueur Then Throw New InvalidOperationException("La longueur de la chaine formatée de la zone {0} n'est pas celle attendue par la définition du VSE.".ToFormatInvariant(item.Key))

                ' Debut is 1-based while StringBuilder is 0-based. Example: Debut 10 and Fin 14
                ' give Longueur 5, so indexes 9 to 13 are removed and the 5-character value is
                ' inserted at index 9.
                sb.Remove(vseDef.Debut - 1, vseDef.Longueur)
                sb.Insert(vseDef.Debut - 1, strVal)
            End If
        Next

        ' Final check on the total length; the exception text includes the built record to help
        ' with diagnosis.
        If sb.Length <> 256 Then Throw New InvalidOperationException("Le VSE ne comporte pas le longueur attendue !" & Environment.NewLine & sb.ToString)
        Return sb.ToString
    End Function


    'A5 -> String de longueur 5
    'V -> String à longueur variable
    'A -> String de longueur 1 (par defaut)
    'N7 -> Numéric de longueur 7
    'N -> Numeric de longueur 1 (par defaut)
    'D -> Date, longueur 8, format ddmmyyyy
    Private Shared Function ObjectToString(ByVal format As String, ByVal value As Object) As String
        ' Only the first character selects the conversion; for A, V and N codes the remainder is
        ' the length. Example: "A5" becomes length 5 once "A" is removed, and "N7" gives the
        ' pattern "0000000".
        Select Case format.Substring(0, 1)
            Case "A"
                Dim len As Integer = CInt(format.Replace("A", String.Empty))
                ' The value is trimmed before ToLimitedString sizes it to len with a space fill.
                Return value.ToString.Trim.ToLimitedString(len, " "c)
            Case "V"
                Dim len As Integer = CInt(format.Replace("VA", String.Empty))
                Return value.ToString.Trim.ToLimitedString(len, " "c)
            Case "N"
                Dim len As Integer = CInt(format.Replace("N", String.Empty))
                ' The value must convert to Int64 through CType; a pattern of len zeros is passed
                ' to ToCustomString.
                Return CType(value, Int64).ToCustomString(New String("0"c, len))
            Case "D"
                ' D always produces 8 characters and H always produces 6, so matching definitions
                ' must span those widths to pass the length check in BuildVSE.
                Return CType(value, Date).ToString("ddMMyyyy", CultureInfo.InvariantCulture)
            Case "H"
                Return CType(value, Date).ToString("HHmmss", CultureInfo.InvariantCulture)
            Case Else
                ' Any other leading character raises an exception, which stops the whole build.
                Throw New InvalidOperationException("Le format {0} n'est pas un format prévu dans la procédure 'ObjectToString(string, object)'.".ToFormatInvariant(format))
        End Select
    End Function

End Class


''' <summary>
''' Immutable once built: every field is set only in the full constructor, and the properties expose
''' them read-only.
''' </summary>
Public NotInheritable Class VseDefinition
    Private _Debut As Integer
    Private _Fin As Integer
    Private _NomZone As String
    Private _Libelle As String 'libellé de la zone de la VSE
    Private _Format As String
    Private _PrerequisCre As PrerequisVse
    Private _PrerequisMod As PrerequisVse
    Private _PrerequisInv As PrerequisVse
    Private _PrerequisDem As PrerequisVse
    Private _PrerequisInf As PrerequisVse
    Private _PrerequisEcq As PrerequisVse
    Private _PrerequisEdi As PrerequisVse
    Private _PrerequisErr As PrerequisVse


#Region "Constructeurs"
    ''' <summary>
    ''' The shorter overloads forward to the full constructor and fill every prerequisite not
    ''' supplied with PrerequisVse.NonDefini.
    ''' </summary>
    Public Sub New( _
        ByVal nomZone As String, _
        ByVal debut As Integer, _
        ByVal fin As Integer, _
        ByVal libelle As String, _
        ByVal format As String, _
        ByVal prerequisCre As PrerequisVse)

        Me.New(nomZone, debut, fin, libelle, format, prerequisCre, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini)
    End Sub

    Public Sub New( _
        ByVal nomZone As String, _
        ByVal debut As Integer, _
        ByVal fin As Integer, _
        ByVal libelle As String, _
        ByVal format As String)

        Me.New(nomZone, debut, fin, libelle, format, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini)
    End Sub

    ''' <summary>
    ''' The arguments arrive as Cre, Inv, Mod, which is the order the full constructor expects, not
    ''' the order in which the fields are declared.
    ''' </summary>
    Public Sub New( _
       ByVal nomZone As String, _
       ByVal debut As Integer, _
       ByVal fin As Integer, _
       ByVal libelle As String, _
       ByVal format As String, _
       ByVal prerequisCre As PrerequisVse, _
       ByVal prerequisInv As PrerequisVse, _
       ByVal prerequisMod As PrerequisVse)

        Me.New(nomZone, debut, fin, libelle, format, prerequisCre, prerequisInv, prerequisMod, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini, PrerequisVse.NonDefini)
    End Sub

    Public Sub New( _
        ByVal nomZone As String, _
        ByVal debut As Integer, _
        ByVal fin As Integer, _
        ByVal libelle As String, _
        ByVal format As String, _
        ByVal prerequisCre As PrerequisVse, _
        ByVal prerequisInv As PrerequisVse, _
        ByVal prerequisMod As PrerequisVse, _
        ByVal prerequisDem As PrerequisVse, _
        ByVal prerequisInf As PrerequisVse, _
        ByVal prerequisEcq As PrerequisVse, _
        ByVal prerequisEdi As PrerequisVse, _
        ByVal prerequisErr As PrerequisVse)

        MyBase.New()

        Me._NomZone = nomZone
        Me._Debut = debut
        Me._Fin = fin
        Me._Libelle = libelle
        Me._Format = format

        Me._PrerequisCre = prerequisCre
        Me._PrerequisInv = prerequisInv
        Me._PrerequisMod = prerequisMod
        Me._PrerequisDem = prerequisDem
        Me._PrerequisInf = prerequisInf
        Me._PrerequisEcq = prerequisEcq
        Me._PrerequisEdi = prerequisEdi
        Me._PrerequisErr = prerequisErr
    End Sub
#End Region

#Region "Propriétés"
    Public ReadOnly Property Debut() As Integer
        Get
            Return _Debut
        End Get
    End Property

    Public ReadOnly Property Fin() As Integer
        Get
            Return _Fin
        End Get
    End Property

    ''' <summary>
    ''' The range is inclusive: Debut 1 and Fin 3 give 3. BuildVSE requires every formatted value to
    ''' have exactly this length.
    ''' </summary>
    Public ReadOnly Property Longueur() As Integer
        Get
            Return _Fin - _Debut + 1
        End Get
    End Property

    Public ReadOnly Property NomZone() As String
        Get
            Return _NomZone
        End Get
    End Property

    Public ReadOnly Property Libelle() As String
        Get
            Return _Libelle
        End Get
    End Property

    Public ReadOnly Property Format() As String
        Get
            Return _Format
        End Get
    End Property

    Public ReadOnly Property PrerequisCre() As PrerequisVse
        Get
            Return _PrerequisCre
        End Get
    End Property

    Public ReadOnly Property PrerequisMod() As PrerequisVse
        Get
            Return _PrerequisMod
        End Get
    End Property

    Public ReadOnly Property PrerequisInv() As PrerequisVse
        Get
            Return _PrerequisInv
        End Get
    End Property

    Public ReadOnly Property PrerequisDem() As PrerequisVse
        Get
            Return _PrerequisDem
        End Get
    End Property

    Public ReadOnly Property PrerequisInf() As PrerequisVse
        Get
            Return _PrerequisInf
        End Get
    End Property

    Public ReadOnly Property PrerequisEcq() As PrerequisVse
        Get
            Return _PrerequisEcq
        End Get
    End Property

    Public ReadOnly Property PrerequisEdi() As PrerequisVse
        Get
            Return _PrerequisEdi
        End Get
    End Property

    Public ReadOnly Property PrerequisErr() As PrerequisVse
        Get
            Return _PrerequisErr
        End Get
    End Property

#End Region

End Class
End Namespace
