#Region "CustomTaskPane"


''' <summary>
''' This GUID and these DispIds must match Office's own interface, because calls dispatch by id.
''' </summary>
<System.Runtime.InteropServices.ComImport()> _
<System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual Or System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible Or System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)> _
<System.Reflection.DefaultMember("Title")> _
<System.Runtime.InteropServices.Guid("000C033B-0000-0000-C000-000000000046")> _
Public Interface CustomTaskPane

    ''' <summary>
    ''' DispId 0 is the default member, which agrees with DefaultMember("Title").
    ''' </summary>
    <System.Runtime.InteropServices.DispId(0)> ReadOnly Property Title() As String

    ''' <summary>
    ''' Typed as Object, so callers receive a late-bound COM object and must cast it or call it
    ''' late-bound; Window and ContentControl at DispIds 2 and 4 work the same way.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1)> ReadOnly Property Application() As Object

    <System.Runtime.InteropServices.DispId(2)> ReadOnly Property Window() As Object

    ''' <summary>
    ''' With FDual, the declaration order also fixes the vtable slots, so reordering these members
    ''' breaks early-bound calls even when the DispIds still match.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(3)> Property Visible() As Boolean

    <System.Runtime.InteropServices.DispId(4)> ReadOnly Property ContentControl() As Object

    <System.Runtime.InteropServices.DispId(5)> Property Height() As Integer

    <System.Runtime.InteropServices.DispId(6)> Property Width() As Integer

    <System.Runtime.InteropServices.DispId(7)> Property DockPosition() As MsoCTPDockPosition

    <System.Runtime.InteropServices.DispId(8)> Property DockPositionRestrict() As MsoCTPDockPositionRestrict

    ''' <summary>
    ''' Declared as a method at DispId 9 that takes no arguments.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(9)> Sub Delete()

End Interface

#End Region
