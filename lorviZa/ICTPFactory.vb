' COM interface through which Office builds a custom task pane from an ActiveX control ID and a
' title, optionally inside a given parent window; its GUID and dispatch ID must match Office's.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

<ComImport(), Guid("000C033D-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
Public Interface ICTPFactory
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1)> _
    Function CreateCTP(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal CTPAxID As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal CTPTitle As String, <[In](), [Optional](), MarshalAs(UnmanagedType.Struct)> ByVal CTPParentWindow As Object) As <MarshalAs(UnmanagedType.Interface)> CustomTaskPane
End Interface
