''' <summary>
''' These values cross COM as plain integers and must match Office's numbering, so they must not
''' be renumbered.
''' </summary>
Public Enum MsoCTPDockPosition
    ''' <summary>
    ''' Left, top, right and bottom dock the task pane at that edge of the window; floating leaves
    ''' it undocked.
    ''' </summary>
    msoCTPDockPositionLeft = 0
    msoCTPDockPositionTop = 1
    msoCTPDockPositionRight = 2
    msoCTPDockPositionBottom = 3
    msoCTPDockPositionFloating = 4
End Enum


''' <summary>
''' Limits where the user may move a docked task pane: None allows any position, NoChange keeps the
''' current one, and the other two bar horizontal or vertical docking.
''' </summary>
Public Enum MsoCTPDockPositionRestrict
    msoCTPDockPositionRestrictNone = 0
    msoCTPDockPositionRestrictNoChange = 1
    msoCTPDockPositionRestrictNoHorizontal = 2
    msoCTPDockPositionRestrictNoVertical = 3
End Enum


#Region "Ribbon"

''' <summary>
''' A Backstage group shows in normal, warning or error style, and each style is passed to Office as
''' its integer.
''' </summary>
Public Enum BackstageGroupStyle
    BackstageGroupStyleNormal = 0
    BackstageGroupStyleWarning = 1
    BackstageGroupStyleError = 2
End Enum

''' <summary>
''' The fixed GUID and dual dispatch make this Office's own ribbon interface, so Office can query
''' the add-in for it and call GetCustomUI by DispId 1.
''' </summary>
<System.Runtime.InteropServices.ComImport()> _
<System.Runtime.InteropServices.Guid("000C0396-0000-0000-C000-000000000046")> _
<System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual Or System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)> _
Public Interface IRibbonExtensibility

    ''' <summary>
    ''' This returns the ribbon XML for the given ribbon id, passed both ways as a BSTR.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1)> Function GetCustomUI(<System.Runtime.InteropServices.[In](), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> ByVal RibbonID As String) As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> String

End Interface

''' <summary>
''' Office passes an object of this interface to every ribbon callback, and reads its three
''' properties by these DispIds.
''' </summary>
<System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual Or System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)> _
<System.Runtime.InteropServices.Guid("000C0395-0000-0000-C000-000000000046")> _
<System.Runtime.InteropServices.ComImport()> _
Public Interface IRibbonControl

    <System.Runtime.InteropServices.DispId(1)> ReadOnly Property Id() As String

    ''' <summary>
    ''' The window the control sits in; the host programs pass the mail inspector or Word's active
    ''' window.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(2)> ReadOnly Property Context() As Object

    <System.Runtime.InteropServices.DispId(3)> ReadOnly Property Tag() As String

End Interface

#End Region
