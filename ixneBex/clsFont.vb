''' <summary>
''' One entry of the font list: a font as documents use it (fontName), the eco font that replaces
''' it (MidaNorName) with its font files in myUserAppDataPath (MidaNorNames), the licence module
''' it comes with (moduleID, and collectionID when it is part of a collection), and the user's
''' choices: the size range in points that is replaced, Disabled, and PlainTextMail. It is kept in
''' the registry under Midanor\Fonts\fontName.
''' </summary>
Public Class clsFont

    Private Const FONTS_KEY As String = "Midanor\Fonts\"

    Public fontName As String = ""
    Public MidaNorName As String = ""
    Public MidaNorNames As String() = {}
    Public moduleID As String = ""
    Public collectionID As String = ""
    Public MinSize As Integer = 0
    Public MaxSize As Integer = 0
    Public Disabled As Boolean = False
    ''' <summary>The list the font belongs to; it keeps PlainTextMail on one font only.</summary>
    Public Parent As clsFonts
    Private m_PlainTextMail As Boolean = False

    Public Property PlainTextMail As Boolean
        Get
            Return m_PlainTextMail
        End Get
        Set(ByVal value As Boolean)
            m_PlainTextMail = value
            If value And Not Parent Is Nothing Then Parent.checkPlainTextValues(Me)
        End Set
    End Property

    ''' <summary>The text the font list (AppSettings) shows.</summary>
    Public Overrides Function ToString() As String
        Return fontName
    End Function

    Public Sub readRegistryProperties(ByVal regKey As String)
        Dim tempValue As String
        fontName = readRegistryValue(regKey, "fontName")
        MidaNorName = readRegistryValue(regKey, "MidaNorName")
        tempValue = readRegistryValue(regKey, "MidaNorFiles")
        If tempValue.Length > 0 Then MidaNorNames = Split(tempValue, ";") Else MidaNorNames = New String() {}
        moduleID = readRegistryValue(regKey, "moduleID")
        collectionID = readRegistryValue(regKey, "collectionID")
        MinSize = Val(readRegistryValue(regKey, "MinSize"))
        MaxSize = Val(readRegistryValue(regKey, "MaxSize"))
        Disabled = readRegistryValue(regKey, "Disabled") = "1"
        ' Set through the field: the list decides on the plain-text font after reading them all.
        m_PlainTextMail = readRegistryValue(regKey, "PlainTextMail") = "1"
    End Sub

    ''' <summary>
    ''' Writes the font to Midanor\Fonts\fontName. keepUserValues leaves the user's choices (sizes,
    ''' Disabled, PlainTextMail) where they are stored already; onlyWhenNew writes nothing for a font
    ''' that is stored already. Errors are thrown to the caller.
    ''' </summary>
    Public Sub writeRegistryProperties(ByVal keepUserValues As Boolean, ByVal onlyWhenNew As Boolean)
        Dim regKey As String = FONTS_KEY & fontName
        Dim isStored As Boolean = readRegistryValue(regKey, "fontName").Length > 0
        If onlyWhenNew And isStored Then Exit Sub
        writeRegistryValue(regKey, "fontName", fontName)
        writeRegistryValue(regKey, "MidaNorName", MidaNorName)
        writeRegistryValue(regKey, "MidaNorFiles", Join(MidaNorNames, ";"))
        writeRegistryValue(regKey, "moduleID", moduleID)
        writeRegistryValue(regKey, "collectionID", collectionID)
        If keepUserValues And isStored Then Exit Sub
        writeRegistryValue(regKey, "MinSize", CStr(MinSize))
        writeRegistryValue(regKey, "MaxSize", CStr(MaxSize))
        writeRegistryValue(regKey, "Disabled", IIf(Disabled, "1", "0"))
        writeRegistryValue(regKey, "PlainTextMail", IIf(PlainTextMail, "1", "0"))
    End Sub

End Class
