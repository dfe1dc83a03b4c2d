' Stands in for the DevComponents DotNetBar enumerations that the program uses.
Namespace DevComponents.DotNetBar

    Public Enum eDotNetBarStyle
        Office2003
    End Enum

    ''' <summary>Default shows the image when the item has one, else the text.</summary>
    Public Enum eButtonStyle
        [Default]
        ImageAndText
        TextOnlyAlways
    End Enum

    Public Enum eMenuVisibility
        VisibleAlways
    End Enum

    ''' <summary>Values are the matching WinForms key data, so a KeyDown's KeyData converts directly.</summary>
    Public Enum eShortcut
        None = 0
        F1 = Keys.F1
        CtrlA = Keys.Control Or Keys.A
        CtrlC = Keys.Control Or Keys.C
        CtrlV = Keys.Control Or Keys.V
        CtrlX = Keys.Control Or Keys.X
        CtrlZ = Keys.Control Or Keys.Z
        Del = Keys.Delete
        Ins = Keys.Insert
    End Enum

End Namespace
