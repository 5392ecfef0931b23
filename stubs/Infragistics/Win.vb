' Stand-in for the Infragistics.Win appearance types that the forms' designers set. The values
' are kept and otherwise ignored.
Namespace Infragistics.Win

    Public Enum UIElementBorderStyle
        [Default]
        Solid
        Dotted
    End Enum

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    ''' <summary>
    ''' The library's gradient styles include more members, such as Circular; this stub offers only
    ''' these three.
    ''' </summary>
    Public Enum GradientStyle
        [Default]
        Vertical
        Horizontal
    End Enum

    Public Enum GradientAlignment
        [Default]
        Element
    End Enum

    Public Enum TextTrimming
        [Default]
        EllipsisCharacter
    End Enum

    Public Enum HeaderStyle
        [Default]
        WindowsXPCommand
    End Enum

    Public Class FontData
        Public Property BoldAsString As String
    End Class

    Public Class Appearance
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property ForeColorDisabled As Color
        Public Property TextTrimming As TextTrimming
        Public Property TextHAlignAsString As String
        Public ReadOnly Property FontData As New FontData
    End Class

End Namespace
