' A duration type for activity controls, built on Duree. It can be created from a minute count or
' from day, hour, minute and second parts. It displays in minutes-without-seconds format and
' reports totals in whole hours or minutes. It adds typed Add and Subtract methods and operators;
' the operators return new instances and leave their operands unchanged.
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core

Namespace Elevage.Objets.ControlePerfLait

    <Serializable()> _
    Public NotInheritable Class DureeActiviteCL
        Inherits Duree
        Implements ICopyable(Of DureeActiviteCL)

#Region " Constructeurs "

        Public Sub New(ByVal tSpan As TimeSpan)
            MyBase.New(tSpan)
        End Sub

        ''' <summary>
        ''' The Int16 count is widened to Int32 and passed as the minutes part, with days, hours and
        ''' seconds at zero, the same as the Int32 overload.
        ''' </summary>
        Public Sub New(ByVal nbMinutes As Int16)
            MyBase.New(0, 0, CInt(nbMinutes), 0)
        End Sub

        Public Sub New(ByVal nbMinutes As Int32)
            MyBase.New(0, 0, nbMinutes, 0)
        End Sub

        Public Sub New(ByVal jours As Int32, ByVal heures As Int32, ByVal minutes As Int32, ByVal secondes As Int32)
            MyBase.New(jours, heures, minutes, secondes)
        End Sub

        Private Sub New(ByVal serializationInfo As Runtime.Serialization.SerializationInfo, ByVal streamingContext As Runtime.Serialization.StreamingContext)
            MyBase.New(serializationInfo, streamingContext)
        End Sub

#End Region

#Region " Méthodes & Fonctions "

        ''' <summary>
        ''' ToString returns LibelleDuree, so any display through ToString uses the minute format
        ''' without seconds.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return LibelleDuree
        End Function

#Region "Sérialisation"

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

        Public Function Copy() As DureeActiviteCL Implements ICopyable(Of DureeActiviteCL).Copy
            Return CType(MyBase.CopyCore(), DureeActiviteCL)
        End Function

#End Region

#Region " Propriétés "

        Public ReadOnly Property LibelleDuree As String
            Get
                Return MyBase.GetLibelle(FormatDuree.FormatMinutesSansSeconde)
            End Get
        End Property

        ''' <summary>
        ''' Days times 24 plus hours; minutes and seconds are dropped. For example, 1 day and 3 h
        ''' gives 27.
        ''' </summary>
        Public ReadOnly Property TotalHeures As Integer
            Get
                Return (MyBase.Jours * 24) + MyBase.Heures
            End Get
        End Property

        ''' <summary>
        ''' Builds on TotalHeures. For example, 1 day, 3 h and 15 min gives 27*60+15 = 1635; seconds
        ''' are ignored.
        ''' </summary>
        Public ReadOnly Property TotalMinutes As Integer
            Get
                Return (Me.TotalHeures * 60) + MyBase.Minutes
            End Get
        End Property

#End Region

#Region " Opérations "

        ''' <summary>
        ''' Shadows hides the base Add behind a typed overload; the cast to Duree makes sure the
        ''' base method is the one called.
        ''' </summary>
        Public Shadows Sub Add(ByVal dur As DureeActiviteCL)
            MyBase.Add(DirectCast(dur, Duree))
        End Sub

        Public Shadows Sub Subtract(ByVal dur As DureeActiviteCL)
            MyBase.Subtract(DirectCast(dur, Duree))
        End Sub

        ''' <summary>
        ''' A Nothing left operand gives Nothing. A Nothing right operand gives a copy of dur1, so
        ''' it counts as zero. Otherwise a new instance built from dur1.Value receives the addition.
        ''' </summary>
        Public Shared Shadows Operator +(ByVal dur1 As DureeActiviteCL, ByVal dur2 As DureeActiviteCL) As DureeActiviteCL
            If (dur1 Is Nothing) Then
                Return Nothing
            End If
            If (dur2 Is Nothing) Then
                Return New DureeActiviteCL(dur1.Value)
            End If
            Dim tmpDur As New DureeActiviteCL(dur1.Value)
            tmpDur.Add(dur2)
            Return tmpDur
        End Operator

        ''' <summary>
        ''' Same Nothing rules as +. dur2 is subtracted from a copy, so dur1 itself is never
        ''' changed.
        ''' </summary>
        Public Shared Shadows Operator -(ByVal dur1 As DureeActiviteCL, ByVal dur2 As DureeActiviteCL) As DureeActiviteCL
            If (dur1 Is Nothing) Then
                Return Nothing
            End If
            If (dur2 Is Nothing) Then
                Return New DureeActiviteCL(dur1.Value)
            End If
            Dim tmpDur As New DureeActiviteCL(dur1.Value)
            tmpDur.Subtract(dur2)
            Return tmpDur
        End Operator

#End Region

    End Class

End Namespace
