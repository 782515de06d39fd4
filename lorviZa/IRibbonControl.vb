' COM view of a ribbon control given to callbacks: its ID, its context object and its tag.
Imports System.Runtime.InteropServices

<ComImport(), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable), Guid("000C0395-0000-0000-C000-000000000046")> _
Public Interface IRibbonControl
    <DispId(1)> _
    ReadOnly Property Id() As String
    <DispId(2)> _
    ReadOnly Property Context() As Object
    <DispId(3)> _
    ReadOnly Property Tag() As String
End Interface
