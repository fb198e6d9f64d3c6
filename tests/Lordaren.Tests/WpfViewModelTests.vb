Imports System.Collections
Imports System.Resources
Imports GallaTor.DesignPatterns.Mvvm.ViewModel

''' <summary>
''' WPF windows are compiled here, not run (Mono has no PresentationFramework): these tests cover
''' what of their view models runs without a window.
''' </summary>
Public Class WpfViewModelTests

    Private NotInheritable Class VueFermable
        Inherits ClosableViewModel

        Public Sub New()
            MyBase.New(Nothing)
        End Sub
    End Class

    <Fact>
    Public Sub CloseCommandAsksTheWindowToClose()
        Dim vm As New VueFermable()
        Dim requests As Integer = 0
        ' Counts the requests the view model raises.
        AddHandler vm.CloseRequested, Sub(sender, e) requests += 1

        vm.CloseCommand.Execute(Nothing)

        ' One Execute raises exactly one close request.
        Assert.Equal(1, requests)
    End Sub

    <Fact>
    Public Sub ElevageImagePathLeadsToTheImagesTheWindowsName()
        ' The view model appends the image name to the path: it must be absolute and end with "/".
        Dim path As String = Global.My.Resources.Resources.ElevageImageRessourcePath
        ' The pack URI root of the Lordaren.Elevage.Wpf assembly's compiled resources.
        Const prefix As String = "pack://application:,,,/Lordaren.Elevage.Wpf;component/"
        Assert.StartsWith(prefix, path)
        Assert.EndsWith("/", path)

        Dim asm As Reflection.Assembly = GetType(Global.My.Resources.Resources).Assembly
        Dim keys As New List(Of String)
        ' WPF stores an assembly's compiled resources in its .g.resources stream, keyed by
        ' lower-case relative paths; hence the lower-case comparison below.
        Using reader As New ResourceReader(asm.GetManifestResourceStream("Lordaren.Elevage.Wpf.g.resources"))
            For Each entry As DictionaryEntry In reader
                keys.Add(CStr(entry.Key))
            Next
        End Using
        For Each image As String In {"bilan.png", "pidLogo.bmp", "vol240.bmp"}
            ' The key sought is the path after the prefix, plus the image name, all in lower case.
            Assert.Contains((path.Substring(prefix.Length) & image).ToLowerInvariant(), keys)
        Next
    End Sub

    Private NotInheritable Class Reglage
        Inherits GallaTor.DesignPatterns.Mvvm.Model.BaseModel

        Public Sub New()
            SetValue("Actif", True)
            SetValue("Visible", True)
            ' Marking it loaded after the initial values makes them the reference state that later
            ' changes are measured against.
            MarkLoadedFromDB()
        End Sub

        Public Sub Eteindre()
            ' Both flags move away from their loaded values.
            SetValue("Actif", False)
            SetValue("Visible", False)
        End Sub

        ''' <summary>
        ''' There is no primary key to set.
        ''' </summary>
        Protected Overrides Sub SetPrimaryKeyValue(pkValue As Object)
        End Sub
    End Class

    <Fact>
    Public Sub ALoadedModelWhoseTwoFlagsBothTurnOffIsDirty()
        Dim model As New Reglage()
        model.Eteindre()
        Assert.True(model.IsDirty)
    End Sub

End Class
