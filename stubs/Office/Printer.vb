' Stand-in for the printer: every job printed by the Word stand-in (or any other stand-in host) is
' written as one file to the folder named by MIDANOR_PRINTER_DIR, else <temp>/midanor-printer.
Imports System.IO

Namespace PrinterStandIn

    Partial Public NotInheritable Class Printer
        Private Shared jobCount As Integer

        Public Shared ReadOnly Property Folder As String
            Get
                Dim dir As String = Environment.GetEnvironmentVariable("MIDANOR_PRINTER_DIR")
                If String.IsNullOrEmpty(dir) Then dir = Path.Combine(Path.GetTempPath(), "midanor-printer")
                Return dir
            End Get
        End Property

        ''' <summary>
        ''' Prints one job and returns the file it went to, e.g. 20250101-120000-000-1-Letter.xml.
        ''' </summary>
        Public Shared Function PrintJob(ByVal documentName As String, ByVal content As String, Optional ByVal extension As String = ".xml") As String
            Directory.CreateDirectory(Folder)
            Dim jobNo As Integer = Threading.Interlocked.Increment(jobCount)
            Dim jobFile As String = Path.Combine(Folder, String.Format("{0:yyyyMMdd-HHmmss-fff}-{1}-{2}{3}", DateTime.Now, jobNo, Path.GetFileNameWithoutExtension(documentName.Replace("\", "/")), extension))
            File.WriteAllText(jobFile, content, New Text.UTF8Encoding(False))
            Return jobFile
        End Function
    End Class

End Namespace
