''' <summary>
''' Reads a style definition node into a name, a font name and three point sizes, filling missing
''' sizes from normalStyle and then from normalStyleSize. The constructor caches the wx:font node so
''' that the fontName setter can edit the XML, while the sizes live only in fields. Any exception
''' inside the constructor stops the remaining steps and leaves later fields at their defaults.
''' </summary>
Public Class clsStyle
    Private cStyleName As String
    Private cFontName As String
    Private cSizeSz As Integer
    Private csizeSzcs As Integer
    Private csizeKern As Integer
    Private fontNode As Xml.XmlNode = Nothing

    Public Sub New()
    End Sub

    Public Sub New(ByVal setNode As Xml.XmlNode)
        Dim oSz As Xml.XmlNode = Nothing
        Dim oSzCs As Xml.XmlNode = Nothing
        Dim oKern As Xml.XmlNode = Nothing
        Dim oName As Xml.XmlNode = Nothing
        Dim isStyleName As Boolean = False

        If Not setNode Is Nothing Then
            Try
                ' The display name in wx:uiName is preferred; otherwise w:name is used, and
                ' isStyleName records which attribute prefix to read.
                oName = setNode.SelectSingleNode("wx:uiName", nsmgr)
                If oName Is Nothing Then
                    oName = setNode.SelectSingleNode("w:name", nsmgr)
                    isStyleName = True
                End If
                oSz = setNode.SelectSingleNode("w:rPr/w:sz", nsmgr)
                oSzCs = setNode.SelectSingleNode("w:rPr/w:sz-cs", nsmgr)
                oKern = setNode.SelectSingleNode("w:rPr/w:kern", nsmgr)
                fontNode = setNode.SelectSingleNode("w:rPr/wx:font", nsmgr)
                If Not oName Is Nothing Then
                    If isStyleName Then
                        cStyleName = oName.Attributes.GetNamedItem("w:val").Value
                    Else
                        cStyleName = oName.Attributes.GetNamedItem("wx:val").Value
                    End If
                End If
                If Not fontNode Is Nothing Then cFontName = fontNode.Attributes.GetNamedItem("wx:val").Value
                ' Sizes are halved from half-points by Double division and CShort rounding, so
                ' w:val 21 gives 10.
                If Not oSz Is Nothing Then cSizeSz = CShort(CShort(oSz.Attributes.GetNamedItem("w:val").Value) / 2)
                If Not oSzCs Is Nothing Then csizeSzcs = CShort(CShort(oSzCs.Attributes.GetNamedItem("w:val").Value) / 2)
                If Not oKern Is Nothing Then csizeKern = CShort(CShort(oKern.Attributes.GetNamedItem("w:val").Value) / 2)
                ' The fallback order matters: normalStyle's values come first, then the
                ' complex-script size for sz, then normalStyleSize for anything still 0. For
                ' example, a style with only w:sz 20 and no normalStyle ends with 10 for sz and
                ' normalStyleSize for the other two.
                If cSizeSz = 0 And Not normalStyle Is Nothing Then
                    cSizeSz = normalStyle.sizeSz
                End If
                If csizeSzcs = 0 And Not normalStyle Is Nothing Then
                    csizeSzcs = normalStyle.sizeSzcs
                End If
                If csizeKern = 0 And Not normalStyle Is Nothing Then
                    csizeKern = normalStyle.sizeKern
                End If
                If cSizeSz = 0 Then
                    cSizeSz = sizeSzcs
                End If
                If sizeKern = 0 Then
                    sizeKern = normalStyleSize
                End If
                If sizeSz = 0 Then
                    sizeSz = normalStyleSize
                End If
                If sizeSzcs = 0 Then
                    sizeSzcs = normalStyleSize
                End If

            Catch
            Finally
            End Try
        End If
    End Sub

    Public ReadOnly Property styleName() As String
        Get
            Return cStyleName
        End Get
    End Property

    Public Property fontName() As String
        Get
            Return cFontName
        End Get
        Set(ByVal value As String)
            ' Writes only the XML attribute; the getter keeps returning the name captured in the
            ' constructor.
            Try
                If Not fontNode Is Nothing Then
                    fontNode.Attributes.GetNamedItem("wx:val").Value = value
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property sizeSz() As Integer
        Get
            Return cSizeSz
        End Get
        Set(ByVal value As Integer)
            cSizeSz = value
        End Set
    End Property

    Public Property sizeSzcs() As Integer
        Get
            Return csizeSzcs
        End Get
        Set(ByVal value As Integer)
            csizeSzcs = value
        End Set
    End Property

    Public Property sizeKern() As Integer
        Get
            Return csizeKern
        End Get
        Set(ByVal value As Integer)
            csizeKern = value
        End Set
    End Property
End Class
