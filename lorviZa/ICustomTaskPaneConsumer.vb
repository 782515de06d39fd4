' COM interface Office calls when its task pane factory is ready, handing over the ICTPFactory
' that later creates the panes.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

<ComImport(), Guid("000C033E-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
Public Interface ICustomTaskPaneConsumer
    <MethodImpl(MethodImplOptions.InternalCall), DispId(1)> _
    Sub CTPFactoryAvailable(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal CTPFactoryInst As ICTPFactory)
End Interface
