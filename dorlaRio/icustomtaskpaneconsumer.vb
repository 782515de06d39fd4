' Declares the COM interface whose one method receives an ICTPFactory instance for creating custom
' task panes.
Imports System.Runtime.InteropServices
<Guid("000C033E-0000-0000-C000-000000000046"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable), ComImport()> _
Public Interface ICustomTaskPaneConsumer
   <DispId(1)> Sub CTPFactoryAvailable(<[In](), MarshalAs(UnmanagedType.Interface)> ByVal CTPFactoryInst As ICTPFactory)
End Interface
