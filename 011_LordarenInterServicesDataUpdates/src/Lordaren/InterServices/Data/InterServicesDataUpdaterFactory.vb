' Maps a pair of schema versions to the updater that moves the database from one to the other.
' Each updater is built once, stored under a key derived from the pair, and later requests for
' that pair get the same object back. All of this runs under a lock. Only the steps 50 to 51 and
' 51 to 52 are known; any other pair throws.
Option Explicit On
Option Strict On

Imports Lordaren.InterServices.Data.Updates

Namespace Lordaren.InterServices.Data
  Friend NotInheritable Class InterServicesDataUpdaterFactory

#Region " singleton & constructors "

    ''' <summary>
    ''' Private, so outside the class the object is reached only through Instance. That keeps one
    ''' lock and one updater cache in use.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Shared mSharedInstance As InterServicesDataUpdaterFactory

    Public Shared ReadOnly Property Instance() As InterServicesDataUpdaterFactory
      Get
        If (mSharedInstance Is Nothing) Then
          mSharedInstance = New InterServicesDataUpdaterFactory
        End If
        Return mSharedInstance
      End Get
    End Property

#End Region ' singleton & constructors

#Region " GetUpdater "

    Private mGetUpdaterLock As New Object

    Public Function GetUpdater(ByVal pVersionStart As Integer, ByVal pVersionTarget As Integer) As GallaTor.Data.IDatabaseUpdater
      ' A Static local is kept between calls on this object, and it is created on the first call
      ' that reaches the Else branch.
      Static sUpdaters As Generic.Dictionary(Of Integer, GallaTor.Data.IDatabaseUpdater)
      Dim lUpdater As GallaTor.Data.IDatabaseUpdater
      Dim lUpdaterNumber As Integer

      ' The lock covers lookup, creation and insertion, so two threads asking for the same pair
      ' cannot both add it. Example key: start 51 and target 52 give 51*100000+52 = 5100052.
      ' Targets under 100000 keep the pairs apart.
      SyncLock Me.mGetUpdaterLock

        ' retrieve updater number
        lUpdaterNumber = pVersionStart * 100000 + pVersionTarget

        ' get updater
        If (sUpdaters IsNot Nothing) Then
          If (sUpdaters.TryGetValue(lUpdaterNumber, lUpdater)) = True Then
            Return lUpdater
          End If
        Else
          sUpdaters = New Generic.Dictionary(Of Integer, GallaTor.Data.IDatabaseUpdater)
        End If

        ' create updater and add to dictionary
        lUpdater = Me.GetNewUpdater(pVersionStart, pVersionTarget)
        ' Reached only for a pair not yet cached. If GetNewUpdater throws, nothing is stored, and
        ' the next call for that pair tries again.
        sUpdaters.Add(lUpdaterNumber, lUpdater)

        ' return updater
        Return lUpdater

      End SyncLock

    End Function


    Private Function GetNewUpdater(ByVal pVersionStart As Integer, ByVal pVersionTarget As Integer) As GallaTor.Data.IDatabaseUpdater

      If (pVersionStart = 50) AndAlso (pVersionTarget = 51) Then
        ' version 0050 to 0051
        Return New Version0050To0051Updater()
      ElseIf (pVersionStart = 51) AndAlso (pVersionTarget = 52) Then
        ' version 0051 to 0052
        Return New Version0051To0052Updater()
      End If

      Throw New System.ArgumentOutOfRangeException( _
        "InterServicesDataUpdaterFactory.GetUpdater, (pVersionStart=" + pVersionStart.ToString + _
        "; pVersionTarget=" + pVersionTarget.ToString + ")")

    End Function

#End Region ' GetUpdater

#Region " GetTargetVersion "

    ''' <summary>
    ''' Equals the highest target that GetNewUpdater can build, from the 51 to 52 step.
    ''' </summary>
    Public Function GetTargetVersion() As Integer
      Return 52
    End Function

#End Region ' GetTargetVersion

  End Class
End Namespace
