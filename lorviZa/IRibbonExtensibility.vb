' COM interface Office calls with a ribbon ID to get the custom UI XML for that ribbon as a
' string.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

<ComImport(), Guid("000C0396-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
Public Interface IRibbonExtensibility
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1)> _
    Function GetCustomUI(<[In](), MarshalAs(UnmanagedType.BStr)> ByVal RibbonID As String) As <MarshalAs(UnmanagedType.BStr)> String
End Interface
