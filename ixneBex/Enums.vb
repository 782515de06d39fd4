''' <summary>
''' Field numbers of a dictionary record "Name|Code|ID|file" in clsTranslation
''' (GetLanguage_ItemByItem, GetAvailableLanguageItems).
''' </summary>
Public Enum eGetLanguageProperty
    byFullLanguageName = 1
    byLanguageID = 3
End Enum

Partial Public Class MidaNorSettings
    ''' <summary>
    ''' How pictures are printed: the value printPictures in the settings (3, print them, is the
    ''' default).
    ''' </summary>
    Public Enum PictureOption
        withoutPictures = 1
        grayscalePicures = 2
        printPictures = 3
    End Enum
End Class
