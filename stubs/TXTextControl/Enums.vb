' Stand-in for the enumerations of the TX Text Control library (TXTextControl namespace) that
' the Families program uses. Values are this stand-in's own; the program passes raw format masks
' (17, 127, 128, 768, 895) to the dialog overloads, so StreamType is a set of flags.
Namespace TXTextControl

    <Flags()> Public Enum StreamType
        RichTextFormat = 1
        HTMLFormat = 2
        InternalFormat = 4
        InternalUnicodeFormat = 8
        MSWord = 16
        PlainText = 32
    End Enum

    Public Enum ViewMode
        Normal
        PageView
        SimpleControl
        Draft
        FloatingText
    End Enum

    Public Enum EditMode
        Edit
        ReadAndSelect
    End Enum

    Public Enum CssSaveMode
        None
    End Enum

    Public Enum DocumentAccessPermissions
        AllowAll = 255
    End Enum

    Public Enum RulerBarAlignment
        Top
        Left
    End Enum

    Public Enum HorizontalAlignment
        Left
    End Enum

    Public Enum FindOptions
        None
    End Enum

    Public Enum ListType
        None
        Numbered
        Bulleted
    End Enum

    Public Enum NumberFormat
        ArabicNumbers
        CapitalLetters
        Letters
        RomanNumbers
        SmallRomanNumbers
    End Enum

    Public Enum TableAddPosition
        Before
        After
    End Enum

    <Flags()> Public Enum HeaderFooterType
        Header = 1
        FirstPageHeader = 2
        Footer = 4
        FirstPageFooter = 8
    End Enum

    ' The program passes only raw values of these three.
    Public Enum HeaderFooterStyles
        None
    End Enum

    Public Enum ImageInsertionMode
        None
    End Enum

    Public Enum TextFrameInsertionMode
        None
    End Enum

End Namespace
