' Stand-in for Office's shared library (Microsoft.Office.Core): the enums and the language
' settings the add-ins read. The host stand-in reports Japanese as Office's UI language.
Namespace Microsoft.Office.Core

    Public Enum MsoAppLanguageID
        msoLanguageIDInstall = 1
        msoLanguageIDUI = 2
        msoLanguageIDHelp = 3
    End Enum

    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum

    Public Enum MsoShapeType
        msoAutoShape = 1
        msoGroup = 6
        msoTextBox = 17
        msoTable = 19
    End Enum

    Public Class LanguageSettings
        ''' <summary>Locale id of each setting; 1041 is Japanese.</summary>
        Public Property UI As Integer = 1041

        Public ReadOnly Property LanguageID(ByVal id As MsoAppLanguageID) As Integer
            Get
                Return UI
            End Get
        End Property
    End Class

End Namespace

Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum MsoFillType
        msoFillSolid = 1
        msoFillPatterned = 2
        msoFillGradient = 3
        msoFillTextured = 4
        msoFillBackground = 5
        msoFillPicture = 6
    End Enum

    Public Enum MsoTextureType
        msoTexturePreset = 1
        msoTextureUserDefined = 2
    End Enum

    Public Enum MsoGradientColorType
        msoGradientOneColor = 1
        msoGradientTwoColors = 2
        msoGradientPresetColors = 3
    End Enum

End Namespace
