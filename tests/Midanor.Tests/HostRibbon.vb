''' <summary>
''' The host's side of the ribbon for both add-ins: the ribbon Office shows (Invalidate makes Office
''' ask every callback again) and the control it passes to the callbacks.
''' </summary>
Friend Class HostRibbon
    Implements lorviZa.IRibbonUI, dorlaRio.IRibbonUI
    ''' <summary>
    ''' Counts each call to Invalidate, so a test can check whether an add-in asked Office to query
    ''' every callback again. Interlocked keeps the count exact even if calls arrive from more than
    ''' one thread.
    ''' </summary>
    Public Invalidations As Integer
    Public Sub Invalidate() Implements lorviZa.IRibbonUI.Invalidate, dorlaRio.IRibbonUI.Invalidate
        Threading.Interlocked.Increment(Invalidations)
    End Sub
    ''' <summary>
    ''' The narrower refresh and tab calls do nothing and record nothing, so only whole-ribbon
    ''' invalidations can be checked.
    ''' </summary>
    Public Sub InvalidateControl(ControlID As String) Implements lorviZa.IRibbonUI.InvalidateControl, dorlaRio.IRibbonUI.InvalidateControl
    End Sub
    Public Sub InvalidateControlMso(ControlID As String) Implements lorviZa.IRibbonUI.InvalidateControlMso, dorlaRio.IRibbonUI.InvalidateControlMso
    End Sub
    Public Sub ActivateTab(ControlID As String) Implements lorviZa.IRibbonUI.ActivateTab, dorlaRio.IRibbonUI.ActivateTab
    End Sub
    Public Sub ActivateTabMso(ControlID As String) Implements lorviZa.IRibbonUI.ActivateTabMso, dorlaRio.IRibbonUI.ActivateTabMso
    End Sub
    Public Sub ActivateTabQ(ControlID As String, [Namespace] As String) Implements lorviZa.IRibbonUI.ActivateTabQ, dorlaRio.IRibbonUI.ActivateTabQ
    End Sub
End Class

''' <summary>
''' The control handed to ribbon callbacks carries only its Id. Context is always Nothing and Tag is
''' always an empty string, so a callback that reads them gets exactly those values.
''' </summary>
Friend Class HostControl
    Implements lorviZa.IRibbonControl, dorlaRio.IRibbonControl
    Private ReadOnly controlId As String
    ''' <summary>
    ''' id is the control id that the add-ins' callbacks compare against.
    ''' </summary>
    Public Sub New(ByVal id As String)
        controlId = id
    End Sub
    Public ReadOnly Property Id As String Implements lorviZa.IRibbonControl.Id, dorlaRio.IRibbonControl.Id
        Get
            Return controlId
        End Get
    End Property
    Public ReadOnly Property Context As Object Implements lorviZa.IRibbonControl.Context, dorlaRio.IRibbonControl.Context
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Tag As String Implements lorviZa.IRibbonControl.Tag, dorlaRio.IRibbonControl.Tag
        Get
            Return ""
        End Get
    End Property
End Class
