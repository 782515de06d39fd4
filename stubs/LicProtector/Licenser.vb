' Stand-in for the licence library LicProtector (the vendor's licence file reader and activation
' service client). Only what ixneBex.cLicManager calls is here. It ALWAYS refuses: no module is
' activated, no day remains, and every activation, upload, download and transfer fails with an
' error code that GetMessage turns into text. The licence file may be missing; when present it is
' read as a plain XML list (<License Software="..." Domain="..."><Module ID="..." Name="..."/>)
' so that the modules and the software edition can be shown. No key is made or accepted here.
Imports System.Xml

Namespace LicProtector

    Partial Public Class Licenser

        Public Const ERR_NONE As Integer = 0
        Public Const ERR_NO_LICFILE As Integer = 101
        Public Const ERR_BAD_LICFILE As Integer = 102
        Public Const ERR_NOT_ACTIVATED As Integer = 103
        Public Const ERR_KEY_REJECTED As Integer = 104
        Public Const ERR_NO_SERVICE As Integer = 105

        ' Message languages, as the dictionaries' LPcode gives them.
        Public Const LANG_ENGLISH As Integer = 20000
        Public Const LANG_DUTCH As Integer = 20001

        Private m_fileName As String = ""
        Private m_software As String = ""
        Private m_domain As String = ""
        Private m_modules As New List(Of KeyValuePair(Of String, String))
        Private m_lastError As Integer = ERR_NO_LICFILE

        Public Property MessageLanguage As Integer = LANG_ENGLISH
        Public Property ShowWebPages As Boolean = False

        ''' <summary>Reads the licence file; returns 0 or an error code.</summary>
        Public Function Open(ByVal fileName As String) As Integer
            m_fileName = fileName
            m_software = ""
            m_domain = ""
            m_modules.Clear()
            If Not IO.File.Exists(fileName) Then
                m_lastError = ERR_NO_LICFILE
                Return m_lastError
            End If
            Try
                Dim doc As New XmlDocument
                doc.Load(fileName)
                m_software = doc.DocumentElement.GetAttribute("Software")
                m_domain = doc.DocumentElement.GetAttribute("Domain")
                For Each node As XmlElement In doc.DocumentElement.SelectNodes("Module")
                    m_modules.Add(New KeyValuePair(Of String, String)(node.GetAttribute("ID"), node.GetAttribute("Name")))
                Next
                m_lastError = ERR_NONE
            Catch
                m_lastError = ERR_BAD_LICFILE
            End Try
            Return m_lastError
        End Function

        ''' <summary>The result of the last Open: 0 when the licence file could be read.</summary>
        Public ReadOnly Property LastError As Integer
            Get
                Return m_lastError
            End Get
        End Property

        Public ReadOnly Property SoftwareModule As String
            Get
                Return m_software
            End Get
        End Property

        Public ReadOnly Property Domain As String
            Get
                Return m_domain
            End Get
        End Property

        Public Function ModuleIDs() As String()
            Return m_modules.Select(Function(m) m.Key).ToArray()
        End Function

        Public Function ModuleName(ByVal moduleID As String) As String
            For Each m As KeyValuePair(Of String, String) In m_modules
                If String.Equals(m.Key, moduleID, StringComparison.OrdinalIgnoreCase) Then Return m.Value
            Next
            Return ""
        End Function

        ' Nothing is ever activated and no trial day remains.
        Public Function IsActivated(ByVal moduleID As String) As Boolean
            Return False
        End Function

        Public Function RemainingDays(ByVal moduleID As String) As Integer
            Return 0
        End Function

        Public Function ExpireDate(ByVal moduleID As String) As Date
            Return Date.Today.AddDays(RemainingDays(moduleID))
        End Function

        ''' <summary>0 = never verified with the vendor (nothing was ever activated).</summary>
        Public Function Verification(ByVal moduleID As String) As Integer
            Return 0
        End Function

        ''' <summary>A serial exists only after an activation, so there is none.</summary>
        Public Function Serial(ByVal moduleID As String) As String
            Return ""
        End Function

        ''' <summary>Code n identifies this machine for the vendor: 8 hex digits of a hash of the
        ''' machine name, the user domain and n.</summary>
        Public Function InstallCode(ByVal index As Integer) As String
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                Dim hash As Byte() = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Environment.MachineName & "|" & Environment.UserDomainName & "|" & index))
                Return BitConverter.ToString(hash, 0, 4).Replace("-", "")
            End Using
        End Function

        ''' <summary>A serial has the form XXXX-XXXX-XXXX-XXXX (letters and digits).</summary>
        Public Function IsSerial(ByVal key As String) As Boolean
            Return System.Text.RegularExpressions.Regex.IsMatch(key, "^[A-Za-z0-9]{4}(-[A-Za-z0-9]{4}){3}$")
        End Function

        Public Function ApplyActivationKey(ByVal key As String) As Integer
            If m_lastError <> ERR_NONE Then Return m_lastError
            Return ERR_KEY_REJECTED
        End Function

        Public Function Upload(ByVal application As String, ByVal moduleID As String, ByVal serialNumber As String, ByVal profile As String, ByVal password As String, ByVal showDialogs As Boolean) As Integer
            Return ERR_NO_SERVICE
        End Function

        Public Function Download(ByVal application As String, ByVal moduleID As String, ByVal serialNumber As String, ByVal profile As String, ByVal password As String, ByVal showDialogs As Boolean) As Integer
            Return ERR_NO_SERVICE
        End Function

        Public Function Transfer() As Integer
            If m_lastError <> ERR_NONE Then Return m_lastError
            Return ERR_NO_SERVICE
        End Function

        Public Function GetMessage(ByVal code As Integer) As String
            Dim dutch As Boolean = (MessageLanguage = LANG_DUTCH)
            Select Case code
                Case ERR_NONE
                    Return If(dutch, "Geen fout.", "No error.")
                Case ERR_NO_LICFILE
                    Return If(dutch, "Het licentiebestand is niet gevonden: ", "The licence file was not found: ") & m_fileName
                Case ERR_BAD_LICFILE
                    Return If(dutch, "Het licentiebestand kan niet worden gelezen: ", "The licence file cannot be read: ") & m_fileName
                Case ERR_NOT_ACTIVATED
                    Return If(dutch, "De module is niet geactiveerd en de proefperiode is verlopen.", "The module is not activated and no trial day remains.")
                Case ERR_KEY_REJECTED
                    Return If(dutch, "De activeringssleutel is geweigerd.", "The activation key was rejected.")
                Case ERR_NO_SERVICE
                    Return If(dutch, "De licentieservice is niet bereikbaar.", "The licence service cannot be reached.")
            End Select
            Return If(dutch, "Onbekende fout ", "Unknown error ") & code
        End Function

        ''' <summary>Shows what the licence file holds.</summary>
        Public Sub ShowContent()
            Dim content As String = GetMessage(m_lastError)
            If m_lastError = ERR_NONE Then
                content = m_fileName & vbNewLine & "Software: " & m_software & vbNewLine & "Domain: " & m_domain
                For Each m As KeyValuePair(Of String, String) In m_modules
                    content &= vbNewLine & m.Key & " - " & m.Value & " (" & GetMessage(ERR_NOT_ACTIVATED) & ")"
                Next
            End If
            Windows.Forms.MessageBox.Show(content, "LicProtector")
        End Sub

        Public Sub Close()
            m_modules.Clear()
            m_lastError = ERR_NO_LICFILE
        End Sub

    End Class

End Namespace
