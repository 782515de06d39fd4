''' <summary>
''' A plain record pairing a style name with a font name and size.
''' </summary>
Public Class clsStyleSheetRuleStyle
    Public styleName As String
    Public fontName As String
    Public fontsize As Integer
End Class
