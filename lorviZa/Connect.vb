' Outlook COM add-in that connects through IDTExtensibility2, serves ribbon XML and ribbon
' callbacks, wraps open explorers and mail inspectors that do not use the RTF editor, and prints
' mail through a processed copy. OnConnection stores the Outlook application and loads language
' and settings through initMainProcess. When the add-in is not loaded at startup, OnConnection
' also calls OnStartupComplete itself, which fills the wrapper collections in Common and starts
' the font and licence setup in backgroundworker. That setup sets LibCommon.validApp, which
' getEnabled, getGroupVisibility and UpdateButtonState read to enable or show the controls.
' Printing copies the current item, rewrites its Word XML through LibCommon.processXML, prints the
' copy and deletes it, and OnDisconnection closes the wrappers and drops the COM references this
' class holds.
Imports System.Runtime.InteropServices
Imports Extensibility
Imports ixneBex
Imports Outlook = Interop.Outlook
Imports Word = Interop.Word

<ComVisible(True), GuidAttribute("F5729FCB-70B8-4472-8D97-D1C0F0D11AD7"), ProgId("lorviZa.Connect")> _
Partial Public Class Connect
    Implements IDTExtensibility2
    Implements IRibbonExtensibility

#Region "Private and Protected vars"
    ' setting window always on top
    Private ReadOnly HWND_BOTTOM As IntPtr
    Private ReadOnly HWND_NOTOPMOST As IntPtr
    Private ReadOnly HWND_TOP As IntPtr
    Private ReadOnly HWND_TOPMOST As IntPtr

    ''' <summary>
    ''' Win32 imports used by the print path to find the freshly activated inspector window, read
    ''' its bounds into RECT and reposition it.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetForegroundWindow", SetLastError:=True)> _
    Private Shared Function GetForegroundWindow() As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowRect")> _
    Private Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="SetWindowPos", SetLastError:=True)> _
    Private Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean
    End Function

    Private Enum BodyFormat As Integer
        olFormatUnspecified = 0
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum
    ''' <summary>
    ''' Mirrors the Win32 RECT layout of four Integers in Left, Top, Right, Bottom order, which VB
    ''' structures keep sequential by default, so GetWindowRect can fill it through ByRef; Right and
    ''' Bottom are edges, not sizes.
    ''' </summary>
    Private Structure RECT
        Private _Left As Integer
        Private _Top As Integer
        Private _Right As Integer
        Private _Bottom As Integer
        Public Sub New(ByVal Rectangle As System.Drawing.Rectangle)
            Me.New(Rectangle.Left, Rectangle.Top, Rectangle.Right, Rectangle.Bottom)
        End Sub
        Public Sub New(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
            _Left = Left
            _Top = Top
            _Right = Right
            _Bottom = Bottom
        End Sub
        Public Property X() As Integer
            Get
                Return _Left
            End Get
            Set(ByVal value As Integer)
                _Left = value
            End Set
        End Property
        Public Property Y() As Integer
            Get
                Return _Top
            End Get
            Set(ByVal value As Integer)
                _Top = value
            End Set
        End Property
        Public Property Left() As Integer
            Get
                Return _Left
            End Get
            Set(ByVal value As Integer)
                _Left = value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Return _Top
            End Get
            Set(ByVal value As Integer)
                _Top = value
            End Set
        End Property
        Public Property Right() As Integer
            Get
                Return _Right
            End Get
            Set(ByVal value As Integer)
                _Right = value
            End Set
        End Property
        Public Property Bottom() As Integer
            Get
                Return _Bottom
            End Get
            Set(ByVal value As Integer)
                _Bottom = value
            End Set
        End Property
        ''' <summary>
        ''' Height and Width are derived from the edges, and setting one moves only Bottom or Right:
        ''' with Top 50, setting Height to 300 puts Bottom at 350.
        ''' </summary>
        Public Property Height() As Integer
            Get
                Return _Bottom - _Top
            End Get
            Set(ByVal value As Integer)
                _Bottom = value + _Top
            End Set
        End Property
        ''' <summary>
        ''' Example: Left 100 and Right 900 give Width 800; setting Width to 500 moves Right to 600
        ''' and leaves Left alone.
        ''' </summary>
        Public Property Width() As Integer
            Get
                Return _Right - _Left
            End Get
            Set(ByVal value As Integer)
                _Right = value + _Left
            End Set
        End Property
        ''' <summary>
        ''' X and Y alias Left and Top; assigning Location moves only the top-left corner, so Width
        ''' and Height change unless Size is set afterwards.
        ''' </summary>
        Public Property Location() As System.Drawing.Point
            Get
                Return New System.Drawing.Point(Left, Top)
            End Get
            Set(ByVal value As System.Drawing.Point)
                _Left = value.X
                _Top = value.Y
            End Set
        End Property
        ''' <summary>
        ''' Size is applied relative to the current Left and Top, so set Location first when
        ''' changing both.
        ''' </summary>
        Public Property Size() As System.Drawing.Size
            Get
                Return New System.Drawing.Size(Width, Height)
            End Get
            Set(ByVal value As System.Drawing.Size)
                _Right = value.Width + _Left
                _Bottom = value.Height + _Top
            End Set
        End Property
        ''' <summary>
        ''' Converts between edge form and Rectangle's origin-plus-size form: a RECT of 10, 20, 110,
        ''' 70 becomes Rectangle(10, 20, 100, 50) and converts back unchanged.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal Rectangle As RECT) As System.Drawing.Rectangle
            Return New System.Drawing.Rectangle(Rectangle.Left, Rectangle.Top, Rectangle.Width, Rectangle.Height)
        End Operator
        Public Shared Widening Operator CType(ByVal Rectangle As System.Drawing.Rectangle) As RECT
            Return New RECT(Rectangle.Left, Rectangle.Top, Rectangle.Right, Rectangle.Bottom)
        End Operator
        Public Shared Operator =(ByVal Rectangle1 As RECT, ByVal Rectangle2 As RECT) As Boolean
            Return Rectangle1.Equals(Rectangle2)
        End Operator
        Public Shared Operator <>(ByVal Rectangle1 As RECT, ByVal Rectangle2 As RECT) As Boolean
            Return Not Rectangle1.Equals(Rectangle2)
        End Operator
        Public Overrides Function ToString() As String
            Return "{Left: " & CStr(_Left) & "; " & "Top: " & CStr(_Top) & "; Right: " & CStr(_Right) & "; Bottom: " & CStr(_Bottom) & "}"
        End Function
        ''' <summary>
        ''' Equality requires all four edges to match exactly.
        ''' </summary>
        Public Overloads Function Equals(ByVal Rectangle As RECT) As Boolean
            Return Rectangle.Left = _Left AndAlso Rectangle.Top = _Top AndAlso Rectangle.Right = _Right AndAlso Rectangle.Bottom = _Bottom
        End Function
        ''' <summary>
        ''' A System.Drawing.Rectangle argument is converted to edges first, so a RECT and an
        ''' equivalent Rectangle compare equal; any other type gives False.
        ''' </summary>
        Public Overrides Function Equals(ByVal [Object] As Object) As Boolean
            If TypeOf [Object] Is RECT Then
                Return Equals(CType([Object], RECT))
            ElseIf TypeOf [Object] Is System.Drawing.Rectangle Then
                Return Equals(New RECT(CType([Object], System.Drawing.Rectangle)))
            End If
            Return False
        End Function
    End Structure
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_NOZORDER As Integer = &H4
    Public Const SWP_NOREDRAW As Integer = &H8
    Public Const SWP_NOACTIVATE As Integer = &H10
    Public Const SWP_DRAWFRAME As Integer = &H20
    Public Const SWP_FRAMECHANGED As Integer = &H20
    Public Const SWP_SHOWWINDOW As Integer = &H40
    Public Const SWP_HIDEWINDOW As Integer = &H80
    Public Const SWP_NOCOPYBITS As Integer = &H100
    Public Const SWP_NOOWNERZORDER As Integer = &H200
    Public Const SWP_NOREPOSITION As Integer = &H200
    Public Const SWP_NOSENDCHANGING As Integer = &H400
    Public Const SWP_DEFERERASE As Integer = &H2000
    Public Const SWP_ASYNCWINDOWPOS As Integer = &H4000

#End Region

#Region "Properties"

    ''' <summary>
    ''' Set in OnConnection and cleared in OnDisconnection; version checks, inspector lookups and
    ''' item lookups by EntryID read it.
    ''' </summary>
    Protected Friend WithEvents OutlookApp As Outlook.Application
    Protected Friend WithEvents addinInstance As Microsoft.Office.Core.COMAddIn
    ''' <summary>
    ''' Assigning these WithEvents fields in OnStartupComplete is what connects the NewInspector and
    ''' NewExplorer handlers below.
    ''' </summary>
    Private WithEvents objInspectors As Outlook.Inspectors
    Private WithEvents objExplorers As Outlook.Explorers
    ''' <summary>
    ''' EntryIDs queued for deletion by RemovePrintedMailItems, which clears the list once it has
    ''' deleted them.
    ''' </summary>
    Protected Friend objInspectorEntryID As New List(Of String)

    Private oTranslater As ixneBex.clsTranslation
    Private htmlDocument As mshtml.IHTMLDocument2
    Private sngFont As ixneBex.clsFont
    Private styleSheetsRules As Microsoft.VisualBasic.Collection
    Private oStyleSheetStyle As clsStyleSheetRuleStyle
    Private defaultStyle As clsStyleSheetRuleStyle
    Private baseDefaultStyle As clsStyleSheetRuleStyle
    Private tmpDefaultStyle As clsStyleSheetRuleStyle
    Private plainText As Boolean
    ''' <summary>
    ''' Replaced with a new worker before each run; because the field is WithEvents, assigning it
    ''' hooks DoWork and RunWorkerCompleted through their Handles clauses.
    ''' </summary>
    Private WithEvents backgroundworker As System.ComponentModel.BackgroundWorker
#End Region

#Region "Outlook Events"

    ''' <summary>
    ''' Required by IDTExtensibility2 and does nothing; all cleanup is in OnDisconnection.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        Return
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
        Return
    End Sub
    ''' <summary>
    ''' Handles startup tasks once Outlook is initialized.
    ''' </summary>
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        Try
            If OutlookApp IsNot Nothing Then
                ixneBex.LibCommon.startTime = DateTime.Now
                ' Attach to Explorer events
                objExplorers = OutlookApp.Explorers
                ' Attach to Inspector events
                objInspectors = OutlookApp.Inspectors
                'new explorer, inspector and print inspector collections (OnDisconnection leaves them Nothing)
                Common.colExplorers = New Collection
                Common.colInspectors = New Collection
                Common.colPrintInspectors = New Collection
                ' Windows already open before the event handlers were attached are wrapped here;
                ' later ones arrive through NewExplorer and NewInspector.
                If OutlookApp.Explorers.Count > 0 Then
                    For Each explr As Outlook.Explorer In OutlookApp.Explorers
                        Common.colExplorers.Add(New ExplorerWrapper(explr, Me))
                    Next
                End If
                If OutlookApp.Inspectors.Count > 0 Then
                    For Each insp As Outlook.Inspector In OutlookApp.Inspectors
                        ' Only mail items not edited with the RTF editor are wrapped; And
                        ' evaluates both sides, so CurrentItem and EditorType are both read for
                        ' every inspector.
                        If TypeOf insp.CurrentItem Is Outlook.MailItem And Not insp.EditorType = Outlook.OlEditorType.olEditorRTF Then
                            Common.colInspectors.Add(New InspectorWrapper(insp, Me))
                        End If
                    Next
                End If

                ' Val reads the leading number of the version string, so "11.0.8169.0" gives 11;
                ' on that version DoWork and RunWorkerCompleted run synchronously on this thread
                ' with Nothing arguments, which neither handler reads, and other versions run the
                ' setup on a worker thread.
                If Val(OutlookApp.Version) = 11 Then
                    backgroundworker_DoWork(Nothing, Nothing)
                    backgroundworker_RunWorkerCompleted(Nothing, Nothing)
                Else
                    ' Assigning the WithEvents field wires the Handles clauses before
                    ' RunWorkerAsync starts the job.
                    backgroundworker = New System.ComponentModel.BackgroundWorker
                    With backgroundworker
                        .RunWorkerAsync()
                    End With
                End If
            End If
        Catch ex As Exception
            ' A failure during startup is shown with its stack trace instead of being passed back
            ' to Outlook.
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' Handles connection when Add-in is first loaded.
    ''' </summary>
    Public Sub OnConnection(ByVal app As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Try
            ' CType throws when the host object is not an Outlook application, which lands in the
            ' Catch below.
            OutlookApp = CType(app, Outlook.Application)
            addinInstance = Nothing
            ' TryCast leaves addinInstance Nothing when the host passed no COMAddIn, and the
            ' Object assignment is then skipped.
            addinInstance = TryCast(addInInst, Microsoft.Office.Core.COMAddIn)
            If Not addinInstance Is Nothing Then
                'This is necessary in case of disabling or enabling at runtime.
                addinInstance.Object = Me
            End If
            ' Visual styles and the text rendering default have to be set before any WinForms
            ' window is created, so they come ahead of initMainProcess and the messages it may
            ' show.
            System.Windows.Forms.Application.EnableVisualStyles()
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)
            initMainProcess()
            ' Office raises OnStartupComplete only for add-ins loaded during startup; when the
            ' add-in is connected later, the startup work is run here directly.
            If connectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
                OnStartupComplete(custom)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Try
            ' Library state is cleared first, then the wrappers are closed, then this class's COM
            ' references are dropped, so the forced collections at the end can release them.
            ixneBex.LibCommon.clearVars()
            backgroundworker = Nothing
            defaultStyle = Nothing
            oStyleSheetStyle = Nothing
            styleSheetsRules = Nothing
            sngFont = Nothing
            htmlDocument = Nothing
            oTranslater = Nothing
            oRib = Nothing
            If Not Common.colInspectors Is Nothing Then
                ' Each loop closes item 1 of the 1-based Collection and ends only once Close has
                ' taken that wrapper out of the collection.
                Do While Common.colInspectors.Count > 0
                    CType(Common.colInspectors.Item(1), InspectorWrapper).Close()
                Loop
            End If
            If Not Common.colPrintInspectors Is Nothing Then
                Do While Common.colPrintInspectors.Count > 0
                    CType(Common.colPrintInspectors.Item(1), PrintInspectorWrapper).Close()
                Loop
            End If
            If Not Common.colExplorers Is Nothing Then
                Do While Common.colExplorers.Count > 0
                    CType(Common.colExplorers.Item(1), ExplorerWrapper).Close()
                Loop
            End If
            Common.colInspectors = Nothing
            objInspectors = Nothing
            Common.colPrintInspectors = Nothing
            Common.colExplorers = Nothing
            objExplorers = Nothing
            addinInstance = Nothing
            OutlookApp = Nothing
            ' Two collect-and-wait rounds: the second collects objects that became unreachable
            ' only when the first round's finalizers ran, letting their COM wrappers release
            ' Outlook references before unload.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub
    Private Sub objInspectors_NewInspector(ByVal Inspector As Outlook.Inspector) Handles objInspectors.NewInspector
        Try
            ' Inspectors that are not wrapped are released at once so this add-in keeps no
            ' reference to them; the others go into a new InspectorWrapper held in
            ' Common.colInspectors.
            If TypeOf Inspector.CurrentItem Is Outlook.MailItem And Not Inspector.EditorType = Outlook.OlEditorType.olEditorRTF Then
                Common.colInspectors.Add(New InspectorWrapper(Inspector, Me))
            Else
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Inspector)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub
#End Region

#Region "Outlook 2007 RibbonUI"
    ''' <summary>
    ''' Set by ribbonLoaded and Nothing before that and after OnDisconnection, so each Invalidate
    ''' call checks it first.
    ''' </summary>
    Private oRib As IRibbonUI

    ''' <summary>
    ''' The compose ribbon is returned for any version, the read ribbon only for version strings
    ''' starting with "12." or "14.", each from its own resource; every other ribbon ID, and any
    ''' call before OnConnection, returns Nothing so no custom UI is added.
    ''' </summary>
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        If OutlookApp IsNot Nothing Then
            If RibbonID = "Microsoft.Outlook.Mail.Compose" Then
                Return My.Resources.OutlookcustomuiNew
            ElseIf (RibbonID = "Microsoft.Outlook.Mail.Read") And OutlookApp.Version.StartsWith("12.") Then
                Return My.Resources.OutlookcustomuiRead
            ElseIf (RibbonID = "Microsoft.Outlook.Mail.Read") And OutlookApp.Version.StartsWith("14.") Then
                Return My.Resources.OutlookcustomuiRead14
            End If
        End If
        Return Nothing
    End Function
    Public Sub ribbonLoaded(ByVal ribbon As IRibbonUI)
        oRib = ribbon
    End Sub
    ''' <summary>
    ''' Makes Office query every get callback again, picking up a changed validApp, settings or
    ''' translations.
    ''' </summary>
    Public Sub invalidateRibbon()
        If Not oRib Is Nothing Then
            oRib.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Only the group whose uppercased id matches is tied to the licence state; every other control
    ''' stays visible.
    ''' </summary>
    Public Function getGroupVisibility(ByVal control As IRibbonControl) As Boolean
        If control.Id.ToUpper = "MIDANOR" Then
            Return (ixneBex.LibCommon.validApp)
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Hides the control while the active inspector is one of the print inspectors in
    ''' Common.colPrintInspectors, and shows it otherwise.
    ''' </summary>
    Public Function getPrintVisibility(ByVal control As IRibbonControl) As Boolean
        For Each objInsp As PrintInspectorWrapper In Common.colPrintInspectors
            If objInsp.myInspector Is OutlookApp.ActiveInspector Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' The SETTINGS control follows the showSettingsOption setting; the ToUpper makes the id
    ''' comparison case-insensitive.
    ''' </summary>
    Public Function getVisibility(ByVal control As IRibbonControl) As Boolean
        If control.Id.ToUpper = "SETTINGS" Then
            Return ixneBex.LibCommon.fontSettings.showSettingsOption
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The resource name is the image attribute with "_2007_" in front, so "Print" looks up
    ''' "_2007_Print"; that resource has to be an Icon, since the CType fails for any other type.
    ''' </summary>
    Public Function LoadRibbonImage(ByVal image As String) As stdole.IPictureDisp
        Return ixneBex.PictureConverter.ImageToPictureDisp(CType(My.Resources.ResourceManager.GetObject("_2007_" & image), System.Drawing.Icon).ToBitmap)
    End Function
    ''' <summary>
    ''' Looks up the control id in the RibbonAndMenu section and keeps the text before the first
    ''' "|": InStr("Print|x", "|") is 6, so Left takes 5 characters, "Print". An empty result falls
    ''' back to the id, and with no dictionary file set the label is an empty string.
    ''' </summary>
    Public Function getLabel(ByVal control As IRibbonControl) As String
        Dim textstring As String = ""
        If ixneBex.LibCommon.guiTranslator.dictionary.fileSet Then
            textstring = ixneBex.LibCommon.guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", control.Id)
            If InStr(textstring, "|") > 0 Then textstring = Left(textstring, InStr(textstring, "|") - 1)
            If Len(textstring) <= 0 Then textstring = control.Id
        End If
        Return textstring
    End Function
    ''' <summary>
    ''' Same lookup as getLabel with the key id &amp; "_ScreenTip"; an empty tip falls back to the
    ''' bare control id.
    ''' </summary>
    Public Function getScreenTip(ByVal control As IRibbonControl) As String
        Dim textstring As String = ""
        If ixneBex.LibCommon.guiTranslator.dictionary.fileSet Then
            textstring = ixneBex.LibCommon.guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", control.Id & "_ScreenTip")
            If InStr(textstring, "|") > 0 Then textstring = Left(textstring, InStr(textstring, "|") - 1)
            If Len(textstring) <= 0 Then textstring = control.Id
        End If
        Return textstring
    End Function
    Public Function getEnabled(ByVal control As IRibbonControl) As Boolean
        Return ixneBex.LibCommon.validApp
    End Function
    ''' <summary>
    ''' Ids are matched case-sensitively, and unknown ids do nothing.
    ''' </summary>
    Public Sub ActionHandler(ByVal control As IRibbonControl)
        Select Case control.Id
            Case "Print"
                Call btnPrint()
                Exit Select
            Case "PrintWithDialog"
                Call btnPrintWithDialog()
                Exit Select
            Case "Settings"
                Call displaySettings()
                Exit Select
        End Select
    End Sub
#End Region


    ''' <summary>
    ''' Both print buttons do nothing unless LibCommon.MidaNorsPresent(True) returns True; they
    ''' differ only in the WithDialog flag passed to ProcessAndPrint, and neither names an
    ''' inspector.
    ''' </summary>
    Private Sub btnPrint()
        Try
            If ixneBex.LibCommon.MidaNorsPresent(True) Then
                ProcessAndPrint(False, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    Private Sub btnPrintWithDialog()
        Try
            If ixneBex.LibCommon.MidaNorsPresent(True) Then
                ProcessAndPrint(True, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub
    ''' <summary>
    ''' A new settings form is made on each call, and nothing changes unless initForm succeeds and
    ''' the user confirms with OK.
    ''' </summary>
    Protected Friend Sub displaySettings()
        Try
            Dim settingsforms As New ixneBex.AppSettings
            If settingsforms.initForm Then
                If settingsforms.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Versions below 12 have CommandBar buttons on each wrapper, retranslated one
                    ' by one; later versions redraw the ribbon so getLabel and getScreenTip run
                    ' again.
                    If Val(OutlookApp.Version) < 12 Then
                        For Each ins As InspectorWrapper In Common.colInspectors
                            ins.translateButtons()
                        Next
                    Else
                        invalidateRibbon()
                    End If
                    ' A licence change reruns the whole font and licence setup on a new worker,
                    ' which ends by refreshing the button state.
                    If settingsforms.bLicChanged Then
                        backgroundworker = New System.ComponentModel.BackgroundWorker
                        backgroundworker.RunWorkerAsync()
                    End If
                End If
            End If
            settingsforms = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
    ''' <summary>
    ''' Prints a mail item by working on a copy: the item is saved to a temporary .msg, imported
    ''' into a new Redemption item in Deleted Items, reopened through Outlook by EntryID,
    ''' reformatted through Word XML, printed, and deleted in Finally. processInspector selects the
    ''' source item, and when it is Nothing the active inspector is used.
    ''' </summary>
    Public Sub ProcessAndPrintOutlook2003(ByVal WithDialog As Boolean, ByRef processInspector As Outlook.Inspector)

        Dim tmpEweXMLContent As String = ""
        Dim foundMailItem As Outlook.MailItem = Nothing
        Dim baseInspector As Outlook.Inspector = Nothing
        Dim olNs As Outlook.NameSpace = Nothing

        Dim newItem As Outlook.MailItem = Nothing
        Dim oInsp As Outlook.Inspector = Nothing
        Dim wdDoc As Word.Document = Nothing
        Dim rdoSession2 As Redemption.RDOSession = Nothing
        Dim rdoFolder2 As Redemption.RDOFolder = Nothing
        Dim rdoNewItem2 As Redemption.RDOMail = Nothing
        Dim wdApp As Word.Application = Nothing
        Dim sItemID As String = String.Empty

        ' Installs the fonts first, ahead of any Word processing of the copy.
        ixneBex.LibCommon.mFonts.installMidaNors()
        ' The save-options form appears only for a dialog print with savingsDialog on; Cancel
        ' returns before the Try, so the Finally below, including readSaveOptionsSettings, does
        ' not run.
        If WithDialog And ixneBex.LibCommon.fontSettings.savingsDialog Then
            ixneBex.LibCommon.fontSettings.readSaveOptionsSettings()
            Dim SaveOptionsFrm As New ixneBex.SaveOptionsSettings()
            If SaveOptionsFrm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Return
            End If
            SaveOptionsFrm = Nothing
        End If
        'focus on current inspector first (in case there's more than 1 inspector open)
        If Not processInspector Is Nothing Then
            baseInspector = processInspector
        Else
            baseInspector = OutlookApp.ActiveInspector
        End If

        Try
            foundMailItem = CType(baseInspector.CurrentItem, Outlook.MailItem)
            ' Holds True for a plain-text source body; the branches that test it convert the copy
            ' to HTML and apply the plain-text mail font.
            Dim bHTMLBody As Boolean = (foundMailItem.BodyFormat = Outlook.OlBodyFormat.olFormatPlain)
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()

            ' A separate RDO session creates the copy, which is addressed like the source and
            ' saved as unsent.
            rdoSession2 = New Redemption.RDOSession
            rdoSession2.Logon()

            rdoFolder2 = rdoSession2.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderDeletedItems)

            Dim pSafeItem As Redemption.SafeMailItem = Nothing
            pSafeItem = New Redemption.SafeMailItem

            pSafeItem.Item = foundMailItem
            pSafeItem.SaveAs(ixneBex.LibCommon.myUserTempFolder & "\outlook2003.msg")
            rdoNewItem2 = rdoFolder2.Items.Add(Outlook.OlItemType.olMailItem)
            rdoNewItem2.Import(ixneBex.LibCommon.myUserTempFolder & "\outlook2003.msg")

            rdoNewItem2.Subject = foundMailItem.Subject
            rdoNewItem2.To = foundMailItem.To
            rdoNewItem2.Cc = foundMailItem.CC
            rdoNewItem2.Bcc = foundMailItem.BCC
            rdoNewItem2.Sent = False
            rdoNewItem2.Save()

            ' Only the EntryID passes from the RDO session to the Outlook object model; the
            ' temporary .msg is deleted and the session closed before the item is reopened.
            sItemID = rdoNewItem2.EntryID
            System.IO.File.Delete(ixneBex.LibCommon.myUserTempFolder & "\outlook2003.msg")
            rdoSession2.Logoff()

            pSafeItem = Nothing
            rdoNewItem2 = Nothing
            rdoFolder2 = Nothing
            rdoSession2 = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()


            olNs = baseInspector.Session

            ' Reopened through the source inspector's session, so from here on the Outlook object
            ' model handles the copy.
            newItem = CType(olNs.GetItemFromID(sItemID), Outlook.MailItem)


            ' For a plain-text source, assigning HTMLBody to itself switches the copy to HTML; it
            ' is saved, released and fetched again so the next steps see the converted item.
            If bHTMLBody Then
                newItem.HTMLBody = newItem.HTMLBody
                newItem.Close(Outlook.OlInspectorClose.olSave)
                newItem = Nothing
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                'reload mail
                newItem = CType(olNs.GetItemFromID(sItemID), Outlook.MailItem)
            End If

            oInsp = newItem.GetInspector

            ' WordEditor is Nothing when Word is not the mail editor; the copy is then discarded
            ' and deleted and newItem is cleared, so the Finally block does not delete it a second
            ' time.
            wdDoc = CType(oInsp.WordEditor, Word.Document)
            If wdDoc Is Nothing Then
                oInsp.Close(Outlook.OlInspectorClose.olDiscard)
                oInsp = Nothing
                newItem.Delete()
                newItem = Nothing
                ixneBex.LibCommon.guiTranslator.displayMsg("MSO2003_WORD_EMAILEDITOR", MsgBoxStyle.Critical, "Midanor", "", "")
                Return
            End If

            'unprotectWord doc
            If wdDoc.ProtectionType <> Word.WdProtectionType.wdNoProtection Then
                ' Protection is removed because the font change and InsertFile below modify the
                ' document.
                wdDoc.Unprotect()
            End If
            ' For a plain-text source the whole document takes the name of the plain-text mail
            ' font, when one is configured.
            If bHTMLBody Then
                Dim oFont As ixneBex.clsFont = ixneBex.LibCommon.mFonts.getPlainTextMailFont
                If Not oFont Is Nothing Then
                    wdDoc.Range.Font.Name = oFont.fontName
                End If
            End If
            ' Round trip through Word XML: the document is saved under a GUID name and loaded with
            ' XmlResolver set to Nothing so no external resources are fetched, and the file is
            ' deleted once its text is held in tmpEweXMLContent.
            Dim tmpWorkXmlFile As String = ixneBex.LibCommon.myUserTempFolder & "\" & Guid.NewGuid().ToString() & ".xml"
            wdDoc.SaveAs(tmpWorkXmlFile, Word.WdSaveFormat.wdFormatXML)
            Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(tmpWorkXmlFile)
            tmpEweXMLContent = xmlDoc.OuterXml
            xmlDoc = Nothing
            System.IO.File.Delete(tmpWorkXmlFile)
            ' processXML writes its result to a second GUID-named file, which is inserted into the
            ' document's full range and then deleted.
            Dim tmpEcoEweFile As String = Guid.NewGuid().ToString() & ".xml"
            If System.IO.File.Exists(ixneBex.LibCommon.myUserTempFolder & "\" & tmpEcoEweFile) Then
                System.IO.File.Delete(ixneBex.LibCommon.myUserTempFolder & "\" & tmpEcoEweFile)
            End If
            ixneBex.LibCommon.processXML(tmpEweXMLContent, ixneBex.LibCommon.myUserTempFolder & "\" & tmpEcoEweFile)
            wdDoc.Range.InsertFile(ixneBex.LibCommon.myUserTempFolder & "\" & tmpEcoEweFile, "", False, False, False)
            System.IO.File.Delete(ixneBex.LibCommon.myUserTempFolder & "\" & tmpEcoEweFile)
            newItem.Close(Outlook.OlInspectorClose.olSave)
            'release objects and do memory cleansing
            wdDoc = Nothing
            oInsp = Nothing
            newItem = Nothing
            'should retreive current item again because is not the same from the original one
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            newItem = CType(olNs.GetItemFromID(sItemID), Outlook.MailItem)
            If WithDialog Then
                'Print with dialog
                oInsp = newItem.GetInspector
                oInsp.Activate()

                'center window on screen
                Dim parentForm As New RECT
                ' The foreground window is taken to be the inspector just activated, and it is
                ' centred on its screen: a 1920-pixel screen and an 801-pixel window give (1920 -
                ' 801) / 2 = 559.5, which Convert.ToInt32 rounds to the even 560. SWP_HIDEWINDOW
                ' hides the window while the print runs.
                Dim hWnd As System.IntPtr = GetForegroundWindow()
                If hWnd <> System.IntPtr.Zero Then
                    GetWindowRect(hWnd, parentForm)
                    Dim s As Screen = Screen.FromHandle(hWnd)
                    SetWindowPos(hWnd, HWND_TOP, Convert.ToInt32((s.Bounds.Width - parentForm.Width) / 2), Convert.ToInt32((s.Bounds.Height - parentForm.Height) / 2), parentForm.Width, parentForm.Height, SWP_HIDEWINDOW)
                End If
                wdDoc = CType(oInsp.WordEditor, Word.Document)
                wdApp = wdDoc.Application
                ' Display returns -1 when the user confirms Word's print dialog; only then is
                ' Execute called, so cancelling prints nothing.
                Dim dlg As Word.Dialog = wdApp.Dialogs(Word.WdWordDialog.wdDialogFilePrint)
                If dlg.Display = -1 Then dlg.Execute()
                dlg = Nothing
                wdDoc = Nothing
                wdApp = Nothing
                oInsp.Close(Outlook.OlInspectorClose.olDiscard)
                oInsp = Nothing
                ' Focus goes back to the source inspector once the copy's inspector is discarded.
                baseInspector.Activate()
            Else
                'print directly to default printer
                oInsp = newItem.GetInspector
                oInsp.Activate()
                'center window on screen
                Dim parentForm As New RECT
                ' Same centring and hiding of the foreground window as in the dialog branch.
                Dim hWnd As System.IntPtr = GetForegroundWindow()
                If hWnd <> System.IntPtr.Zero Then
                    GetWindowRect(hWnd, parentForm)
                    Dim s As Screen = Screen.FromHandle(hWnd)
                    SetWindowPos(hWnd, HWND_TOP, Convert.ToInt32((s.Bounds.Width - parentForm.Width) / 2), Convert.ToInt32((s.Bounds.Height - parentForm.Height) / 2), parentForm.Width, parentForm.Height, SWP_HIDEWINDOW)
                End If
                wdDoc = CType(oInsp.WordEditor, Word.Document)
                ' Background is False, so PrintOut returns only after Word has finished the print
                ' job, before the copy's inspector is closed.
                wdDoc.PrintOut(False)
                wdDoc = Nothing
                oInsp.Close(Outlook.OlInspectorClose.olDiscard)
                oInsp = Nothing
                ' The explorer is activated before the source inspector, so the source inspector
                ' ends up in front.
                baseInspector.Application.ActiveExplorer().Activate()
                baseInspector.Activate()
            End If


            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch comEx As System.Runtime.InteropServices.COMException
            MessageBox.Show(comEx.Message, "Midanor")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Midanor")
        Finally
            ' Save options are re-read on every path that reached the Try.
            ixneBex.LibCommon.fontSettings.readSaveOptionsSettings()
            ' The copy is deleted on success and on failure; newItem is Nothing here only when the
            ' copy was never reopened or was already deleted above.
            If Not newItem Is Nothing Then
                newItem.Delete()
            End If
            rdoSession2 = Nothing
            rdoFolder2 = Nothing
            rdoNewItem2 = Nothing
            wdDoc = Nothing
            wdApp = Nothing
            newItem = Nothing
            oInsp = Nothing
            foundMailItem = Nothing
            defaultStyle = Nothing
            baseDefaultStyle = Nothing
            tmpDefaultStyle = Nothing
            htmlDocument = Nothing
            baseInspector = Nothing
            olNs = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the face was replaced. The face attribute is compared whole and
    ''' case-insensitively, so "Arial, Helvetica" does not match an entry named Arial. Example: face
    ''' Arial with size 3 gives 12 pt, and with an Arial entry whose MinSize is 10 and MaxSize 14
    ''' the face becomes that entry's MidaNorName.
    ''' </summary>
    Public Function ProcessFontElement(ByVal fontElement As mshtml.IHTMLElement, ByVal isPlainText As Boolean) As Boolean
        If Not fontElement Is Nothing Then
            Dim sngFontName As String = ""
            Dim shtFontSize As Short = 0
            sngFontName = CType(fontElement.getAttribute("face", 0), String)
            If sngFontName Is Nothing Then
                sngFontName = getDefaultFontName()
            End If
            shtFontSize = getFontSizeInPoint(DirectCast(fontElement.getAttribute("size", 0), String))
            ' Comparing a Short with Nothing tests for 0, which getFontSizeInPoint gives for
            ' missing or unmapped sizes.
            If shtFontSize = Nothing Then
                shtFontSize = getDefaultFontSize()
            End If
            If sngFontName.Length > 0 Then
                ' Plain-text mail ignores the element's own face and uses the configured
                ' plain-text mail font, still limited by that font's size range.
                If isPlainText Then
                    LibCommon.oFont = LibCommon.mFonts.getPlainTextMailFont
                    If Not LibCommon.oFont Is Nothing Then
                        If shtFontSize >= LibCommon.oFont.MinSize And shtFontSize <= LibCommon.oFont.MaxSize Then
                            fontElement.setAttribute("face", LibCommon.oFont.MidaNorName, 1)
                            Return True
                        End If
                    End If
                Else
                    For Each sngFont As ixneBex.clsFont In LibCommon.mFonts
                        If sngFontName.ToUpper = sngFont.fontName.ToUpper Then
                            'ok, found the font name into my collection, do we need to change font type?
                            If shtFontSize >= sngFont.MinSize And shtFontSize <= sngFont.MaxSize Then
                                fontElement.setAttribute("face", sngFont.MidaNorName, 1)
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
            Return False
        End If
        ' Reached only when fontElement is Nothing.
        ProcessFontElement = False
    End Function


    ''' <summary>
    ''' Applies ProcessFontElement's rules to an inline style: size from fontSize or the default,
    ''' name from the first family in fontFamily. Only the first occurrence of the name is replaced,
    ''' by a case-sensitive Replace, so "Arial, sans-serif" becomes "X, sans-serif" where X is the
    ''' entry's MidaNorName; with no match the function ends without a Return and yields False.
    ''' </summary>
    Public Function ProcessStyleElement(ByVal processStyle As mshtml.IHTMLStyle, ByVal isPlainText As Boolean) As Boolean
        Dim sngFontName As String = ""
        Dim shtFontSize As Short = 0
        If Not processStyle Is Nothing Then
            If Not processStyle.fontSize Is Nothing Then
                shtFontSize = getFontSizeInPoint((processStyle.fontSize).ToString)
            Else
                shtFontSize = getDefaultFontSize()
            End If
            If Not processStyle.fontFamily Is Nothing Then
                sngFontName = getCleanFontName(processStyle.fontFamily)
            Else
                sngFontName = getDefaultFontName()
            End If
            If sngFontName.Length > 0 Then
                If isPlainText Then
                    LibCommon.oFont = LibCommon.mFonts.getPlainTextMailFont
                    If Not LibCommon.oFont Is Nothing Then
                        If shtFontSize >= LibCommon.oFont.MinSize And shtFontSize <= LibCommon.oFont.MaxSize Then
                            processStyle.fontFamily = Replace(processStyle.fontFamily, sngFontName, LibCommon.oFont.MidaNorName, 1, 1)
                            ' A family that reads back as the text "undefined" is overwritten with
                            ' the MidaNorName outright.
                            If processStyle.fontFamily = "undefined" Then
                                processStyle.fontFamily = LibCommon.oFont.MidaNorName
                            End If
                            Return True
                        End If
                    End If
                Else
                    For Each sngFont As ixneBex.clsFont In LibCommon.mFonts
                        If sngFontName.ToUpper = sngFont.fontName.ToUpper Then
                            'ok, found the font name into my collection, do we need to change font type?
                            If shtFontSize >= sngFont.MinSize And shtFontSize <= sngFont.MaxSize Then
                                ' fontFamily is checked again here because sngFontName may have
                                ' come from the default name and not from the style.
                                If Not processStyle.fontFamily Is Nothing Then
                                    processStyle.fontFamily = Replace(processStyle.fontFamily, sngFontName, sngFont.MidaNorName, 1, 1)
                                    If processStyle.fontFamily = "undefined" Then
                                        processStyle.fontFamily = sngFont.MidaNorName
                                    End If
                                Else
                                    processStyle.fontFamily = sngFont.MidaNorName
                                End If
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' IHTMLRuleStyle counterpart of ProcessStyleElement for stylesheet rules, with the same
    ''' matching and replacement.
    ''' </summary>
    Public Function ProcessRuleStyleElement(ByVal processStyle As mshtml.IHTMLRuleStyle, ByVal isPlainText As Boolean) As Boolean
        Dim sngFontName As String = ""
        Dim shtFontSize As Short = 0
        If Not processStyle Is Nothing Then
            If Not processStyle.fontSize Is Nothing Then
                shtFontSize = getFontSizeInPoint((processStyle.fontSize).ToString)
            Else
                shtFontSize = getDefaultFontSize()
            End If
            If Not processStyle.fontFamily Is Nothing Then
                sngFontName = getCleanFontName(processStyle.fontFamily)
            Else
                sngFontName = getDefaultFontName()
            End If
            If sngFontName.Length > 0 Then
                If isPlainText Then
                    LibCommon.oFont = LibCommon.mFonts.getPlainTextMailFont
                    If Not LibCommon.oFont Is Nothing Then
                        If shtFontSize >= LibCommon.oFont.MinSize And shtFontSize <= LibCommon.oFont.MaxSize Then
                            processStyle.fontFamily = Replace(processStyle.fontFamily, sngFontName, LibCommon.oFont.MidaNorName, 1, 1)
                            If processStyle.fontFamily = "undefined" Then
                                processStyle.fontFamily = LibCommon.oFont.MidaNorName
                            End If
                            Return True
                        End If
                    End If
                Else
                    For Each sngFont As ixneBex.clsFont In LibCommon.mFonts
                        If sngFontName.ToUpper = sngFont.fontName.ToUpper Then
                            'ok, found the font name into my collection, do we need to change font type?
                            If shtFontSize >= sngFont.MinSize And shtFontSize <= sngFont.MaxSize Then
                                processStyle.fontFamily = Replace(processStyle.fontFamily, sngFontName, sngFont.MidaNorName, 1, 1)
                                If processStyle.fontFamily = "undefined" Then
                                    processStyle.fontFamily = sngFont.MidaNorName
                                End If
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Falls back in order to the default style's font name, then the plain-text mail font's name,
    ''' then an empty string, which makes the Process functions leave the element unchanged.
    ''' </summary>
    Private Function getDefaultFontName() As String
        Dim fntName As String = ""
        If Not defaultStyle Is Nothing Then
            fntName = defaultStyle.fontName
        End If
        If fntName.Length = 0 Then
            Dim tmpFont As ixneBex.clsFont = LibCommon.mFonts.getPlainTextMailFont
            If Not tmpFont Is Nothing Then
                fntName = tmpFont.fontName
                tmpFont = Nothing
                Return fntName
            End If
        End If
        Return fntName
    End Function

    ''' <summary>
    ''' Returns 0 when no default style is set.
    ''' </summary>
    Private Function getDefaultFontSize() As Short
        If Not defaultStyle Is Nothing Then
            Return defaultStyle.fontsize
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps only the first family and strips quotes: "'Times New Roman', serif" gives Times New
    ''' Roman.
    ''' </summary>
    Private Function getCleanFontName(ByVal inValue As String) As String
        'replace single quotes
        Dim tmpValue As String
        tmpValue = inValue.Split(",")(0)
        tmpValue = Replace(tmpValue, """", "")
        Return Replace(tmpValue, "'", "")
    End Function
    ''' <summary>
    ''' HTML sizes 1 to 7 map to points, so 3 gives 12, and "14pt" gives 14. Other whole numbers,
    ''' other units such as px, and Nothing all return 0. Fractional values such as "10.5pt" are
    ''' rounded to whole points.
    ''' </summary>
    Private Function getFontSizeInPoint(ByVal inSize As String) As Short
        If Not inSize Is Nothing Then
            If IsNumeric(inSize) Then
                Select Case Convert.ToInt16(inSize)
                    Case 1
                        Return 8
                    Case 2
                        Return 10
                    Case 3
                        Return 12
                    Case 4
                        Return 14
                    Case 5
                        Return 18
                    Case 6
                        Return 24
                    Case 7
                        Return 36
                End Select
            ElseIf inSize.Contains("pt") Then
                ' Convert.ToInt16 rounds halves to even, so "10.5pt" gives 10 and "11.5pt" gives
                ' 12; the invariant culture keeps the dot as the decimal separator on every
                ' locale.
                Return Convert.ToInt16(Double.Parse(inSize.Replace("pt", ""), Globalization.CultureInfo.InvariantCulture))
            End If
        Else
            Return Nothing
        End If
    End Function

    Private Function getStyleClass(ByVal styleName As String) As clsStyleSheetRuleStyle
        Dim retVal As clsStyleSheetRuleStyle = Nothing
        For Each aStyleClass As clsStyleSheetRuleStyle In styleSheetsRules
            If aStyleClass.styleName.Contains(styleName) Then
                Return aStyleClass
            ElseIf aStyleClass.styleName.Contains("MsoNormal") Then
                retVal = aStyleClass
            End If
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Sets the UI language from Outlook, then starts the translator and reads settings; the folder
    ''' check joins its tests with Or, so all four folders are checked and one message is shown if
    ''' any of them fails.
    ''' </summary>
    Private Sub initMainProcess()
        ' Read resources (button names)
        LibCommon.officeLanguageID = OutlookApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI)
        LibCommon.iniGuiTranslator()
        LibCommon.fontSettings = New ixneBex.MidaNorSettings
        LibCommon.fontSettings.readSettings(Nothing, False)
        If Not LibCommon.checkDirDataExist(LibCommon.myCommonAppPath) Or _
                    Not LibCommon.checkDirDataExist(LibCommon.myUserAppPath) Or _
                    Not LibCommon.checkDirDataExist(LibCommon.myUserAppDataPath) Or _
                    Not LibCommon.checkDirDataExist(LibCommon.myUserTempFolder) Then
            ' translate error message
            LibCommon.guiTranslator.displayMsg("NOAPPIOACCES", MsgBoxStyle.Critical, "Midanor", "", "")
        End If
    End Sub


    ''' <summary>
    ''' Deletes every queued item and then empties the list; if a lookup or Delete throws, Clear is
    ''' skipped and all ids stay queued, including those already deleted.
    ''' </summary>
    Public Sub RemovePrintedMailItems()
        Try
            If objInspectorEntryID.Count > 0 Then
                For Each entryid As String In objInspectorEntryID
                    CType(OutlookApp.Session.GetItemFromID(entryid), Outlook.MailItem).Delete()
                Next
                objInspectorEntryID.Clear()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub
    ''' <summary>
    ''' Explorers opened after startup are wrapped and added to Common.colExplorers.
    ''' </summary>
    Private Sub objExplorers_NewExplorer(ByVal Explorer As Outlook.Explorer) Handles objExplorers.NewExplorer
        Try
            Common.colExplorers.Add(New ExplorerWrapper(Explorer, Me))
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, "Midanor")
        End Try
    End Sub

    ''' <summary>
    ''' Versions up to 11 set the CommandBar buttons of each InspectorWrapper directly; newer
    ''' versions invalidate the ribbon so getEnabled reads validApp again. DoWork calls this,
    ''' possibly on the worker thread, and so does RunWorkerCompleted.
    ''' </summary>
    Private Sub UpdateButtonState()
        If Val(OutlookApp.Version) <= 11 Then
            For Each ish As InspectorWrapper In Common.colInspectors
                If Not ish.olButtonPrint Is Nothing Then
                    ish.olButtonPrint.Enabled = ixneBex.LibCommon.validApp
                End If
                If Not ish.olButtonWithDialog Is Nothing Then
                    ish.olButtonWithDialog.Enabled = ixneBex.LibCommon.validApp
                End If
            Next
        Else
            If Not oRib Is Nothing Then
                oRib.Invalidate()
            End If
        End If
    End Sub

    Private Sub backgroundworker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles backgroundworker.DoWork
        ' Fonts are uninstalled first; the licence branches below install them again only after a
        ' successful check.
        ixneBex.LibCommon.uninstallAllFonts()
        Dim iniFile As New ixneBex.clsIniFile
        ' The configuration steps are skipped when the settings file cannot be set, but the
        ' licence check still runs.
        If iniFile.SetFileName(ixneBex.LibCommon.myCommonAppPath & "\MidanorSettings.xml", False) Then
            LibCommon.checkAndUnzipFontZipFiles()
            Dim lastCfgUpdate As DateTime = Nothing
            ' The registry holds the settings file's last processed write time as ticks; an empty
            ' value leaves lastCfgUpdate at DateTime.MinValue, so any file time counts as newer
            ' and the full configuration runs.
            Dim tmpLastCfgUpdate As String = ixneBex.LibCommon.readRegistryValue("Midanor", "lastConfigDate")
            If tmpLastCfgUpdate.Length > 0 Then
                lastCfgUpdate = New DateTime(CLng(tmpLastCfgUpdate))
            End If
            Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(ixneBex.LibCommon.myCommonAppPath & "\MidanorSettings.xml")
            ' A newer file reconfigures user settings and fonts and stores the new ticks;
            ' otherwise only configUserFonts runs, with True as its second argument.
            If fileInfo.LastWriteTime > lastCfgUpdate Then
                LibCommon.configUserSettings(iniFile)
                LibCommon.configUserFonts(iniFile, False)
                ixneBex.LibCommon.writeRegistryValue("Midanor", "lastConfigDate", CStr(fileInfo.LastWriteTime.Ticks))
            Else
                LibCommon.configUserFonts(iniFile, True)
            End If
        End If


        iniFile = Nothing
        Dim oLic As ixneBex.cLicManager = Nothing
        Try
            oLic = ixneBex.LibCommon.CheckLicense()
            ' The module id picks the licence path, and any other id leaves validApp unchanged. In
            ' the first path the fonts are installed and the buttons updated after the first
            ' check, then removed again if CheckLicenseHome2 fails.
            If oLic.softwareModuleID = "EFHM01" Or oLic.softwareModuleID = "EFSB01" Then
                ixneBex.LibCommon.validApp = ixneBex.LibCommon.CheckLicenseHome(oLic, "OUTL01")
                If ixneBex.LibCommon.validApp Then
                    LibCommon.mFonts.installMidaNors()
                    UpdateButtonState()
                    ixneBex.LibCommon.validApp = ixneBex.LibCommon.CheckLicenseHome2(oLic)
                    If ixneBex.LibCommon.validApp = False Then
                        LibCommon.mFonts.uninstallMidaNors()
                    End If
                End If
            ElseIf oLic.softwareModuleID = "EFEN01" Then
                ixneBex.LibCommon.validApp = ixneBex.LibCommon.CheckLicenseEnterprise(oLic, "OUTL01")
                If ixneBex.LibCommon.validApp Then
                    LibCommon.mFonts.installMidaNors()
                End If
            End If
        Catch ex As Exception
            ' Licence errors are reported only when showMessages is on, with the exception text
            ' appended when it has any.
            If ixneBex.LibCommon.fontSettings.showMessages Then
                If ex.Message.Length > 0 Then
                    ixneBex.LibCommon.guiTranslator.displayMsg("INVALID_LIC_FILE2", MsgBoxStyle.Critical, "Midanor", ControlChars.NewLine & ControlChars.NewLine & ex.Message, "")
                Else
                    ixneBex.LibCommon.guiTranslator.displayMsg("INVALID_LIC_FILE", MsgBoxStyle.Critical, "Midanor", "", "")
                End If
            End If
        Finally
            ' The licence file is closed whether or not the check threw.
            If Not oLic Is Nothing Then
                oLic.closeLicFile()
            End If
            oLic = Nothing
        End Try
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        UpdateButtonState()
    End Sub

    ''' <summary>
    ''' On the worker path this runs after DoWork ends; for version 11 OnStartupComplete calls it
    ''' directly right after DoWork.
    ''' </summary>
    Private Sub backgroundworker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles backgroundworker.RunWorkerCompleted
        UpdateButtonState()
    End Sub
    ''' <summary>
    ''' Exposes the licence flag to callers that reach this class, such as through the
    ''' COMAddIn.Object set in OnConnection.
    ''' </summary>
    Public Function getValidApp() As Boolean
        Return ixneBex.LibCommon.validApp
    End Function
End Class
