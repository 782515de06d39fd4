Partial Public Class clsIniFile

    ' Datei laden
    ''' <summary>
    ''' Loads any XML file. A file whose root is "configuration" (the dictionaries) gets the
    ''' Section/Key lookups; any other root (MidanorSettings.xml has ROOT) is read through the XPath
    ''' functions. When the file is missing or not XML, False is returned and the document loaded
    ''' before stays.
    ''' </summary>
    Public Function SetFileName(ByVal fullFileName As String, Optional ByVal showFileNotExistMsg As Boolean = False) As Boolean
        Dim newDom As New System.Xml.XmlDocument
        If Len(fullFileName) = 0 OrElse Not IO.File.Exists(fullFileName) Then
            If showFileNotExistMsg Then
                MessageBox.Show("File '" & fullFileName & "' does not exist!", "Midanor", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return False
        End If
        Try
            newDom.Load(fullFileName)
        Catch
            Return False
        End Try
        c_Dom = newDom
        m_FileName = fullFileName
        mainDataXmlNode = getFirstMainDataNode()
        m_fileSet = True
        hasChanged = False
        Return True
    End Function

    ' Datei speichern
    ''' <summary>
    ''' Writes the document to fullFileName; "" means the file it was loaded from.
    ''' </summary>
    Public Function saveXML(ByVal fullFileName As String) As Boolean
        If Len(fullFileName) = 0 Then fullFileName = m_FileName
        If Len(fullFileName) = 0 Or c_Dom Is Nothing Then Return False
        Try
            c_Dom.Save(fullFileName)
            hasChanged = False
            Return True
        Catch
            Return False
        End Try
    End Function

End Class
