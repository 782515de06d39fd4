' Plays Outlook's part for the Outlook add-in, as Outlook drives a COM add-in, and no more:
'   OutlookHost.exe [--version 12.0] [--language 1033] mail.html|mail.txt [click ...]
' creates the stand-in Outlook (version 11 shows the Outlook 2003 toolbar in the mail window, later
' versions the ribbon; language is Outlook's user-interface language, e.g. 1043 for Dutch), puts
' the mail (HTML, or else plain text) into the store as a received mail and opens it, connects
' lorviZa.Connect, lists the mail window's ribbon (each control with what its callbacks answer) or
' its toolbars, clicks the ribbon ids or toolbar buttons named (Print, PrintWithDialog, Settings),
' activates the explorer and disconnects.
Imports System.Reflection
Imports System.Xml
Imports Outlook = Interop.Outlook

Module OutlookHost

    ' The ribbon Office shows: Invalidate asks every callback again.
    Private Class HostRibbon
        Implements lorviZa.IRibbonUI
        ''' <summary>
        ''' Any of the three invalidate calls sets this and nothing resets it, so once the add-in
        ''' has invalidated, every later wait returns at once.
        ''' </summary>
        Public ReadOnly Invalidated As New Threading.ManualResetEvent(False)
        Public Sub Invalidate() Implements lorviZa.IRibbonUI.Invalidate
            Invalidated.Set()
        End Sub
        Public Sub InvalidateControl(ControlID As String) Implements lorviZa.IRibbonUI.InvalidateControl
            Invalidated.Set()
        End Sub
        Public Sub InvalidateControlMso(ControlID As String) Implements lorviZa.IRibbonUI.InvalidateControlMso
            Invalidated.Set()
        End Sub
        ''' <summary>
        ''' Tab switching has no visible effect here; only invalidation is recorded.
        ''' </summary>
        Public Sub ActivateTab(ControlID As String) Implements lorviZa.IRibbonUI.ActivateTab
        End Sub
        Public Sub ActivateTabMso(ControlID As String) Implements lorviZa.IRibbonUI.ActivateTabMso
        End Sub
        Public Sub ActivateTabQ(ControlID As String, [Namespace] As String) Implements lorviZa.IRibbonUI.ActivateTabQ
        End Sub
    End Class

    ''' <summary>
    ''' The object handed to callbacks: the control's id from the ribbon XML and the mail window as
    ''' Context, with Tag always empty.
    ''' </summary>
    Private Class HostControl
        Implements lorviZa.IRibbonControl
        Private ReadOnly controlId As String
        Private ReadOnly window As Object
        Public Sub New(ByVal id As String, ByVal context As Object)
            controlId = id
            window = context
        End Sub
        Public ReadOnly Property Id As String Implements lorviZa.IRibbonControl.Id
            Get
                Return controlId
            End Get
        End Property
        Public ReadOnly Property Context As Object Implements lorviZa.IRibbonControl.Context
            Get
                Return window
            End Get
        End Property
        Public ReadOnly Property Tag As String Implements lorviZa.IRibbonControl.Tag
            Get
                Return ""
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Created once in Main before any callback runs; CallBack invokes its methods.
    ''' </summary>
    Private addIn As lorviZa.Connect

    ' Calls a callback named in the ribbon XML by name, as Office does through IDispatch.
    Private Function CallBack(ByVal name As String, ByVal ParamArray args As Object()) As Object
        ' The method is found case-insensitively by the name written in the XML; an exception
        ' thrown inside it reaches the caller wrapped in TargetInvocationException.
        Return GetType(lorviZa.Connect).GetMethod(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).Invoke(addIn, args)
    End Function

    ''' <summary>
    ''' A getX callback takes precedence over a static x attribute, which takes precedence over the
    ''' fallback: with getLabel set, the callback's string is returned; with only label="Print",
    ''' "Print"; with neither, the fallback.
    ''' </summary>
    Private Function Answer(ByVal element As XmlElement, ByVal attribute As String, ByVal control As HostControl, ByVal fallback As String) As String
        If element.HasAttribute("get" & attribute) Then
            Try
                Return CStr(CallBack(element.GetAttribute("get" & attribute), control))
            Catch ex As TargetInvocationException
                ' A failing callback is shown as its exception type in parentheses, so one bad
                ' callback does not stop the listing.
                Return "(" & ex.InnerException.GetType().Name & ")"
            End Try
        End If
        ' The static attribute is the lower-cased name, so "Screentip" reads screentip and
        ' "Enabled" reads enabled.
        Return If(element.HasAttribute(attribute.ToLower()), element.GetAttribute(attribute.ToLower()), fallback)
    End Function

    ' A control can be clicked when it and its group are visible and it is enabled.
    Private Function Clickable(ByVal element As XmlElement, ByVal control As HostControl) As Boolean
        ' The parent node is taken as the control's group, and its visibility is asked with the
        ' group's own id and the same window.
        Dim group As XmlElement = CType(element.ParentNode, XmlElement)
        ' Each check defaults to "true" when neither callback nor attribute says otherwise, and
        ' AndAlso stops at the first false, so later callbacks are then not called.
        Return Answer(group, "Visible", New HostControl(group.GetAttribute("id"), control.Context), "true").ToLower() = "true" AndAlso
               Answer(element, "Visible", control, "true").ToLower() = "true" AndAlso Answer(element, "Enabled", control, "true").ToLower() = "true"
    End Function

    ''' <summary>
    ''' Office add-ins are called on a single-threaded apartment, so Main runs as one.
    ''' </summary>
    <STAThread()>
    Sub Main(ByVal args As String())
        Dim version As String = "12.0"
        Dim language As Integer = 1033
        Dim rest As New List(Of String)(args)
        ' Options are consumed in pairs from the front while at least two arguments remain; any
        ' option other than --version sets the language, so its value must be an integer.
        ' "--version 11 mail.txt Print" leaves rest as mail.txt and Print.
        Do While rest.Count > 1 AndAlso rest(0).StartsWith("--")
            If rest(0) = "--version" Then version = rest(1) Else language = CInt(rest(1))
            rest.RemoveRange(0, 2)
        Loop
        ' Without a mail file there is nothing to open, so the program exits with code 2.
        If rest.Count = 0 Then
            Console.WriteLine("usage: OutlookHost.exe [--version 12.0] [--language 1033] mail.html|mail.txt [click ...]")
            Environment.Exit(2)
        End If
        ' "11" becomes "11.0"; Val below compares only the leading number, so Val("12.0") is 12.
        If Not version.Contains(".") Then version &= ".0"
        Console.WriteLine("Printer folder: " & PrinterStandIn.Printer.Folder)

        Dim outlookApp As New Outlook.Application(version, language)
        Dim mail As Outlook.MailItem = CType(outlookApp.CreateItem(Outlook.OlItemType.olMailItem), Outlook.MailItem)
        mail.Subject = IO.Path.GetFileNameWithoutExtension(rest(0))
        mail.To = "you@example.org"
        ' The extension check is case-sensitive: only names ending in lowercase .htm or .html
        ' become the HTML body; everything else is read as plain text.
        If rest(0).EndsWith(".htm") Or rest(0).EndsWith(".html") Then mail.HTMLBody = IO.File.ReadAllText(rest(0)) Else mail.Body = IO.File.ReadAllText(rest(0))
        ' Marked as sent and saved, the mail is in the store as received mail before its window
        ' opens.
        mail.Sent = True
        mail.Save()
        mail.Display()
        ' This inspector is the Context of every control and, for version 11, the owner of the
        ' toolbars listed and clicked.
        Dim window As Outlook.Inspector = outlookApp.ActiveInspector
        Console.WriteLine("Outlook " & outlookApp.Version & " with the mail """ & mail.Subject & """ open (editor " & window.EditorType.ToString() & ")")

        addIn = New lorviZa.Connect
        Dim custom As Array = New Object() {}
        ' Connected as at Outlook's start; the same empty custom array is later passed to
        ' OnStartupComplete and OnDisconnection.
        addIn.OnConnection(outlookApp, Extensibility.ext_ConnectMode.ext_cm_Startup, New Microsoft.Office.Core.COMAddIn, custom)
        ' Outlook 2007 and later ask for the ribbon of the open mail window as the add-in loads.
        Dim customUI As New XmlDocument
        Dim ns As New XmlNamespaceManager(customUI.NameTable)
        Dim ribbon As New HostRibbon
        ' Only versions above 11 ask for a ribbon; at 11 ribbonXml stays Nothing and customUI
        ' keeps no DocumentElement, which the click loop checks.
        Dim ribbonXml As String = If(Val(version) > 11, addIn.GetCustomUI("Microsoft.Outlook.Mail.Read"), Nothing)
        If ribbonXml IsNot Nothing Then
            customUI.LoadXml(ribbonXml)
            ' Prefix c is bound to whatever namespace the returned XML's root uses, so the XPath
            ' queries below match it.
            ns.AddNamespace("c", customUI.DocumentElement.NamespaceURI)
            ' The root's onLoad callback receives the HostRibbon, through which the add-in can
            ' later invalidate.
            CallBack(customUI.DocumentElement.GetAttribute("onLoad"), ribbon)
        End If
        ' Start-up completes only after onLoad, so the add-in's start-up work can already
        ' invalidate the ribbon.
        addIn.OnStartupComplete(custom)

        If Val(version) > 11 Then
            If ribbonXml Is Nothing Then
                Console.WriteLine("No ribbon for Microsoft.Outlook.Mail.Read at this version.")
            Else
                ' The add-in's start-up work runs in the background; its end invalidates the ribbon.
                ribbon.Invalidated.WaitOne(TimeSpan.FromSeconds(20))
                Console.WriteLine("Ribbon of the mail window:")
                ' Every element carrying an id is listed, with each of its callbacks asked
                ' separately for this control.
                For Each element As XmlElement In customUI.SelectNodes("//c:*[@id]", ns)
                    Dim control As New HostControl(element.GetAttribute("id"), window)
                    Dim image As String = ""
                    If element.HasAttribute("image") Then
                        Try
                            ' The image is passed by name to the root's loadImage callback; only
                            ' whether that call throws is reported, not the image itself.
                            CallBack(customUI.DocumentElement.GetAttribute("loadImage"), element.GetAttribute("image"))
                            image = "  image=" & element.GetAttribute("image")
                        Catch ex As TargetInvocationException
                            image = "  image=" & element.GetAttribute("image") & " (" & ex.InnerException.GetType().Name & ")"
                        End Try
                    End If
                    Console.WriteLine("  {0,-7} {1,-16} label=""{2}""  screentip=""{3}""  enabled={4}  visible={5}{6}", element.LocalName, control.Id,
                                      Answer(element, "Label", control, ""), Answer(element, "Screentip", control, ""),
                                      Answer(element, "Enabled", control, "true"), Answer(element, "Visible", control, "true"), image)
                Next
            End If
        Else
            Console.WriteLine("Toolbars of the mail window:")
            ' For version 11 the mail window's toolbars are listed instead, and each control is
            ' read as a button.
            For Each bar As Microsoft.Office.Core.CommandBar In window.CommandBars
                Console.WriteLine("  " & bar.Name & If(bar.Visible, " (visible)", ""))
                For i As Integer = 1 To bar.Controls.Count
                    Dim button As Microsoft.Office.Core.CommandBarButton = bar.Controls(i)
                    Console.WriteLine("    {0,-24} tooltip=""{1}""  enabled={2}", button.Caption, button.TooltipText, button.Enabled)
                Next
            Next
        End If

        ' The arguments after the mail file are clicked in the order given.
        For Each click As String In rest.Skip(1)
            Console.WriteLine("Click " & click)
            If Val(version) <= 11 Then
                ' The add-in tags its buttons olPrint_1, olPrintWithDialog_1, olSettings1.
                For Each bar As Microsoft.Office.Core.CommandBar In window.CommandBars
                    For i As Integer = 1 To bar.Controls.Count
                        ' A button matches when its tag is "ol", then the name, then an optional
                        ' underscore and digits: Print matches olPrint_1, Settings matches
                        ' olSettings1, and Print does not match olPrintWithDialog_1.
                        If Text.RegularExpressions.Regex.IsMatch(bar.Controls(i).Tag, "^ol" & click & "_?\d+$") Then
                            ' A disabled button is still executed; the line only notes that it was
                            ' disabled.
                            If Not bar.Controls(i).Enabled Then Console.WriteLine("  (disabled)")
                            bar.Controls(i).Execute()
                        End If
                    Next
                Next
            ElseIf customUI.DocumentElement IsNot Nothing Then
                ' The clicked name must be an id in the ribbon XML; it is looked up among elements
                ' of any kind.
                Dim element As XmlElement = CType(customUI.SelectSingleNode("//c:*[@id='" & click & "']", ns), XmlElement)
                Dim control As New HostControl(click, window)
                If Clickable(element, control) Then
                    ' A button's onAction receives only the control.
                    CallBack(element.GetAttribute("onAction"), control)
                Else
                    Console.WriteLine("  (hidden or disabled)")
                End If
            End If
        Next

        ' Back in the main window, the add-in removes the copies it printed.
        outlookApp.ActiveExplorer().Activate()
        ' Shutdown is reported after the explorer has been activated, with the same custom array
        ' as at connection.
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        ' The printer folder may never have been created, in which case zero jobs are reported.
        Console.WriteLine("Printed jobs: " & If(IO.Directory.Exists(PrinterStandIn.Printer.Folder), IO.Directory.GetFiles(PrinterStandIn.Printer.Folder).Length, 0))
    End Sub

End Module
