' Declares the dual COM interface, fixed by its GUID, through which a custom task pane is created
' from a control ID, a title and an optional parent window.
Imports System.Runtime.InteropServices
<Guid("000C033D-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable), ComImport()> _
Public Interface ICTPFactory
   <DispId(1)> Function CreateCTP(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal CTPAxID As String, <[In](), MarshalAs(UnmanagedType.BStr)> ByVal CTPTitle As String, <[In](), [Optional](), MarshalAs(UnmanagedType.Struct)> ByVal CTPParentWindow As Object) As <MarshalAs(UnmanagedType.Interface)> CustomTaskPane
End Interface
