Imports System.Drawing.Printing

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A report printed once per element (one list per third party, for example). Before each run
    ''' the report loads the next element (OnMultiPrintBeginElement) and after it says whether any
    ''' element remains (OnMultiPrintEndElement). A report that clears HasMoreElements as early as
    ''' OnMultiPrintInitialize is printed once, as a plain report.
    ''' </summary>
    Public MustInherit Class BaseEtatMulti
        Inherits BaseEtat

        Protected Sub New(ByVal nomDocument As String, ByVal orientationPaysage As Boolean, ByVal hauteurPiedPage As Single, ByVal marges As Margins, ByVal imprimante As String, ByVal nombreCopies As Integer)
            MyBase.New(nomDocument, orientationPaysage, hauteurPiedPage, marges, imprimante, nombreCopies)
        End Sub

#Region " Hooks "

        ''' <summary>Before the first element; clears HasMoreElements to print the report once.</summary>
        Protected MustOverride Sub OnMultiPrintInitialize(ByVal e As EtatMultiPrintEventArgs)

        ''' <summary>Loads the next element, before its run.</summary>
        Protected MustOverride Sub OnMultiPrintBeginElement(ByVal e As EtatMultiPrintEventArgs)

        ''' <summary>After an element's run; clears HasMoreElements when none remains.</summary>
        Protected MustOverride Sub OnMultiPrintEndElement(ByVal e As EtatMultiPrintEventArgs)

        ''' <summary>After the last run.</summary>
        Protected MustOverride Sub OnMultiPrintTerminate(ByVal e As EtatMultiPrintEventArgs)

#End Region

        ''' <summary>Runs <paramref name="impression"/> for each element, or once when there is no element loop.</summary>
        Protected Overrides Sub Executer(ByVal impression As Action)
            Dim e As New EtatMultiPrintEventArgs()
            OnMultiPrintInitialize(e)
            If Not e.HasMoreElements Then
                MyBase.Executer(impression)
            Else
                Do While e.HasMoreElements
                    OnMultiPrintBeginElement(e)
                    MyBase.Executer(impression)
                    OnMultiPrintEndElement(e)
                Loop
            End If
            OnMultiPrintTerminate(e)
        End Sub

    End Class

End Namespace
