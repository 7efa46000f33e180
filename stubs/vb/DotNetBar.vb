' Stand-in for the DevComponents DotNetBar controls (a UI library that can't be had here):
' only the members that the converter calls. Office2007Form is a plain Form, ProgressBarX a plain
' ProgressBar whose Marquee type shows as a moving bar.
Namespace DevComponents.DotNetBar

    Public Enum eCornerType
        [Default]
        Square
        Rounded
        Diagonal
    End Enum

    Public Enum eProgressItemType
        Standard
        Marquee
    End Enum

    Public Enum eDotNetBarStyle
        OfficeXP
        Office2007
        StyleManagerControlled
    End Enum

    Public Class Office2007Form
        Inherits System.Windows.Forms.Form

        Public Property EnableGlass As Boolean = True
    End Class

    Public Class ElementStyle
        Public Property CornerType As eCornerType
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class ProgressBarX
        Inherits System.Windows.Forms.ProgressBar

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Shadows Property Style As eDotNetBarStyle

        Public Property ProgressType As eProgressItemType
            Get
                Return If(MyBase.Style = ProgressBarStyle.Marquee, eProgressItemType.Marquee, eProgressItemType.Standard)
            End Get
            Set(value As eProgressItemType)
                MyBase.Style = If(value = eProgressItemType.Marquee, ProgressBarStyle.Marquee, ProgressBarStyle.Blocks)
            End Set
        End Property
    End Class

End Namespace
