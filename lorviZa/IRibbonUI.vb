' COM interface to a loaded ribbon. Invalidate makes Office query every callback again, the
' InvalidateControl methods refresh one control, and the ActivateTab methods switch the selected
' tab.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

<ComImport(), Guid("000C03A7-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
Public Interface IRibbonUI
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1)> _
    Sub Invalidate()
    <MethodImpl(MethodImplOptions.InternalCall), DispId(2)> _
    Sub InvalidateControl(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal ControlID As String)
    ''' <summary>
    ''' The Mso variants take IDs of built-in controls and tabs instead of custom ones.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(3)> _
    Sub InvalidateControlMso(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal ControlID As String)
    <MethodImpl(MethodImplOptions.InternalCall), DispId(4)> _
    Sub ActivateTab(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal ControlID As String)
    <MethodImpl(MethodImplOptions.InternalCall), DispId(5)> _
    Sub ActivateTabMso(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal ControlID As String)
    ''' <summary>
    ''' ActivateTabQ names a tab by ID plus the namespace of the XML that declares it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.InternalCall), DispId(6)> _
    Sub ActivateTabQ(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal ControlID As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal [Namespace] As String)
End Interface
