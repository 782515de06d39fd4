' Plays Word's part for the Word add-in, as Word drives a COM add-in, and no more:
'   WordHost.exe [--version 12.0] [--language 1033] document.xml [click ...]
' creates the stand-in Word (version 11 shows the Word 2003 toolbar, later versions the ribbon;
' language is Word's user-interface language, e.g. 1043 for Dutch)
' with the WordML document open, connects dorlaRio.Connect, lists the ribbon (each control with
' what its callbacks answer) or the toolbar buttons, clicks the ribbon ids or toolbar buttons named
' (FilePrint and the other <commands> go through their repurposing callback first) and disconnects.
Imports System.Reflection
Imports System.Xml

Module WordHost

    ' The ribbon Office shows: Invalidate asks every callback again.
    Private Class HostRibbon
        Implements dorlaRio.IRibbonUI
        ''' <summary>
        ''' Set on the first invalidation; Main polls it while pumping messages, so the completion
        ''' that sets it can run.
        ''' </summary>
        Public ReadOnly Invalidated As New Threading.ManualResetEvent(False)
        Public Sub Invalidate() Implements dorlaRio.IRibbonUI.Invalidate
            Invalidated.Set()
        End Sub
        Public Sub InvalidateControl(ControlID As String) Implements dorlaRio.IRibbonUI.InvalidateControl
            Invalidated.Set()
        End Sub
        Public Sub InvalidateControlMso(ControlID As String) Implements dorlaRio.IRibbonUI.InvalidateControlMso
            Invalidated.Set()
        End Sub
        Public Sub ActivateTab(ControlID As String) Implements dorlaRio.IRibbonUI.ActivateTab
        End Sub
        Public Sub ActivateTabMso(ControlID As String) Implements dorlaRio.IRibbonUI.ActivateTabMso
        End Sub
        Public Sub ActivateTabQ(ControlID As String, [Namespace] As String) Implements dorlaRio.IRibbonUI.ActivateTabQ
        End Sub
    End Class

    ''' <summary>
    ''' Its Context is Word's active window at the moment the control is created.
    ''' </summary>
    Private Class HostControl
        Implements dorlaRio.IRibbonControl
        Private ReadOnly controlId As String
        Private ReadOnly window As Object
        Public Sub New(ByVal id As String, ByVal context As Object)
            controlId = id
            window = context
        End Sub
        Public ReadOnly Property Id As String Implements dorlaRio.IRibbonControl.Id
            Get
                Return controlId
            End Get
        End Property
        Public ReadOnly Property Context As Object Implements dorlaRio.IRibbonControl.Context
            Get
                Return window
            End Get
        End Property
        Public ReadOnly Property Tag As String Implements dorlaRio.IRibbonControl.Tag
            Get
                Return ""
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Created once in Main; every callback named in the ribbon XML is invoked on it.
    ''' </summary>
    Private addIn As dorlaRio.Connect
    ''' <summary>
    ''' Kept at module level so the listing and the click loop use the same application and its
    ''' active window.
    ''' </summary>
    Private word As Interop.Word.Application

    ' Calls a callback named in the ribbon XML by name, as Office does through IDispatch.
    Private Function CallBack(ByVal name As String, ByVal ParamArray args As Object()) As Object
        ' Callbacks are found case-insensitively, and their exceptions come back wrapped in
        ' TargetInvocationException.
        Return GetType(dorlaRio.Connect).GetMethod(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).Invoke(addIn, args)
    End Function

    ''' <summary>
    ''' A getX callback wins over the lower-cased static attribute, which wins over the fallback; a
    ''' throwing callback is shown as its exception type in parentheses.
    ''' </summary>
    Private Function Answer(ByVal element As XmlElement, ByVal attribute As String, ByVal control As HostControl, ByVal fallback As String) As String
        If element.HasAttribute("get" & attribute) Then
            Try
                Return CStr(CallBack(element.GetAttribute("get" & attribute), control))
            Catch ex As TargetInvocationException
                Return "(" & ex.InnerException.GetType().Name & ")"
            End Try
        End If
        Return If(element.HasAttribute(attribute.ToLower()), element.GetAttribute(attribute.ToLower()), fallback)
    End Function

    <STAThread()>
    Sub Main(ByVal args As String())
        Dim version As String = "12.0"
        Dim language As Integer = 1033
        Dim rest As New List(Of String)(args)
        ' Options come in pairs from the front; anything but --version is taken as the language
        ' and must parse as an integer.
        Do While rest.Count > 1 AndAlso rest(0).StartsWith("--")
            If rest(0) = "--version" Then version = rest(1) Else language = CInt(rest(1))
            rest.RemoveRange(0, 2)
        Loop
        If rest.Count = 0 Then
            Console.WriteLine("usage: WordHost.exe [--version 12.0] [--language 1033] document.xml [click ...]")
            Environment.Exit(2)
        End If
        ' A bare "12" becomes "12.0"; comparisons below use Val, which reads the leading number.
        If Not version.Contains(".") Then version &= ".0"
        Console.WriteLine("Printer folder: " & PrinterStandIn.Printer.Folder)

        ' The document is opened before connection, so the add-in finds an active document from
        ' its start.
        word = New Interop.Word.Application(version, language)
        Dim doc As Interop.Word.Document = word.Documents.Open(rest(0))
        Console.WriteLine("Word " & word.Version & " with " & doc.FullName)

        ' Word's thread runs a message loop: work the add-in posts back to it runs when it pumps.
        Threading.SynchronizationContext.SetSynchronizationContext(New Windows.Forms.WindowsFormsSynchronizationContext())
        addIn = New dorlaRio.Connect
        Dim custom As Array = New Object() {}
        ' Unlike the Outlook host, start-up completes before the ribbon is loaded; above version
        ' 11 the add-in's BackgroundWorker reports completion through this thread's
        ' synchronization context, so it runs only when the loop below pumps messages.
        addIn.OnConnection(word, Extensibility.ext_ConnectMode.ext_cm_Startup, New Microsoft.Office.Core.COMAddIn, custom)
        addIn.OnStartupComplete(custom)

        Dim ribbon As New HostRibbon
        Dim customUI As New XmlDocument
        Dim ns As New XmlNamespaceManager(customUI.NameTable)
        If Val(version) > 11 Then
            ' Word asks for the ribbon of Microsoft.Word.Document only when the version is above
            ' 11.
            customUI.LoadXml(addIn.GetCustomUI("Microsoft.Word.Document"))
            ns.AddNamespace("c", customUI.DocumentElement.NamespaceURI)
            CallBack(customUI.DocumentElement.GetAttribute("onLoad"), ribbon)
            ' The add-in's start-up work runs in the background; its end invalidates the ribbon.
            Dim waited As Stopwatch = Stopwatch.StartNew()
            ' Polls every 20 ms and pumps with DoEvents in between, so the worker's completion can
            ' run on this thread and invalidate; gives up after about 20 seconds.
            Do Until ribbon.Invalidated.WaitOne(20) OrElse waited.Elapsed.TotalSeconds > 20
                Windows.Forms.Application.DoEvents()
            Loop
            Console.WriteLine("Ribbon:")
            For Each element As XmlElement In customUI.SelectNodes("//c:*[@id]", ns)
                Dim control As New HostControl(element.GetAttribute("id"), word.ActiveWindow)
                Dim image As String = ""
                If element.HasAttribute("image") Then
                    Try
                        CallBack(customUI.DocumentElement.GetAttribute("loadImage"), element.GetAttribute("image"))
                        image = "  image=" & element.GetAttribute("image")
                    Catch ex As TargetInvocationException
                        image = "  image=" & element.GetAttribute("image") & " (" & ex.InnerException.GetType().Name & ")"
                    End Try
                End If
                Console.WriteLine("  {0,-10} {1,-26} label=""{2}""  screentip=""{3}""  enabled={4}  visible={5}{6}", element.LocalName, control.Id,
                                  Answer(element, "Label", control, ""), Answer(element, "Screentip", control, ""),
                                  Answer(element, "Enabled", control, "true"), Answer(element, "Visible", control, "true"), image)
            Next
        Else
            Console.WriteLine("Toolbars:")
            ' Version 11 lists the toolbars of the Word application itself, each control read as a
            ' button.
            For Each bar As Microsoft.Office.Core.CommandBar In word.CommandBars
                Console.WriteLine("  " & bar.Name & If(bar.Visible, " (visible)", ""))
                For i As Integer = 1 To bar.Controls.Count
                    Dim button As Microsoft.Office.Core.CommandBarButton = bar.Controls(i)
                    Console.WriteLine("    {0,-16} tooltip=""{1}""  enabled={2}", button.Caption, button.TooltipText, button.Enabled)
                Next
            Next
        End If

        For Each click As String In rest.Skip(1)
            Console.WriteLine("Click " & click)
            ' Made for every click, though the toolbar branch does not use it.
            Dim control As New HostControl(click, word.ActiveWindow)
            If Val(version) <= 11 Then
                For Each bar As Microsoft.Office.Core.CommandBar In word.CommandBars
                    For i As Integer = 1 To bar.Controls.Count
                        ' Toolbar buttons are found by an exact tag match with the clicked name.
                        If bar.Controls(i).Tag = click Then
                            If Not bar.Controls(i).Enabled Then Console.WriteLine("  (disabled)")
                            bar.Controls(i).Execute()
                        End If
                    Next
                Next
            ElseIf customUI.SelectSingleNode("//c:command[@idMso='" & click & "']", ns) IsNot Nothing Then
                ' A repurposing onAction takes the control and a ByRef cancel flag; passing both
                ' in an array lets Invoke write the callback's value back into callArgs(1).
                Dim callArgs As Object() = {control, False}
                CallBack(CType(customUI.SelectSingleNode("//c:command[@idMso='" & click & "']", ns), XmlElement).GetAttribute("onAction"), callArgs)
                ' If the callback leaves cancel False, the built-in command runs as Word would run
                ' it; True means the add-in has handled it, so Word's own FilePrint is skipped.
                If Not CBool(callArgs(1)) Then word.CommandBars.ExecuteMso(click)
            Else
                ' Other clicks name an id in the ribbon XML; only Enabled is checked here, not
                ' visibility.
                Dim element As XmlElement = CType(customUI.SelectSingleNode("//c:*[@id='" & click & "']", ns), XmlElement)
                ' A disabled control cannot be clicked.
                If Answer(element, "Enabled", control, "true").ToLower() = "true" Then
                    CallBack(element.GetAttribute("onAction"), control)
                Else
                    Console.WriteLine("  (disabled)")
                End If
            End If
        Next

        ' The add-in is shut down with the same custom array passed at connection and start-up.
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        ' Counts the files left in the printer folder, or zero when that folder was never created.
        Console.WriteLine("Jobs in the printer folder: " & If(IO.Directory.Exists(PrinterStandIn.Printer.Folder), IO.Directory.GetFiles(PrinterStandIn.Printer.Folder).Length, 0))
    End Sub

End Module
