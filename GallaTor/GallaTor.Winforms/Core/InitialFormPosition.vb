Namespace GallaTor.Winforms.Core

    ''' <summary>
    ''' Where a form is placed when it is shown. The callers name the same placements in several
    ''' ways; each alias has the value of the placement it names.
    ''' </summary>
    Public Enum InitialFormPosition As Integer
        ''' <summary>Where Windows puts it.</summary>
        Desktop = 0
        ''' <summary>Centred on the screen.</summary>
        CenterScreen = 1
        ''' <summary>Centred on the owner (or parent) form.</summary>
        CenterParent = 2
        ''' <summary>Centred in the client area of the MDI parent.</summary>
        MdiCentered = 3
        ''' <summary>Bottom-right corner of the owner form.</summary>
        FormAlignedBottomRight = 4

        CenterDesktop = CenterScreen
        ScreenCenter = CenterScreen
        Center = CenterScreen
        Centered = CenterScreen
        CenterOnParent = CenterParent
        CenterOnParentForm = CenterParent
        CenterOnOwner = CenterParent
        CenterOnOwnerForm = CenterParent
        CenterOwner = CenterParent
        CenteredOnParent = CenterParent
        ChildFormCenter = CenterParent
        Parent = CenterParent
    End Enum

End Namespace
