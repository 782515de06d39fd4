' Converts a .NET Image to an OLE IPictureDisp by inheriting AxHost to reach its protected shared
' helper.
Imports System.Drawing
Imports System.Windows.Forms

Public Class PictureConverter
    Inherits System.Windows.Forms.AxHost
    ''' <summary>
    ''' Private, so the class is never instantiated.
    ''' </summary>
    Private Sub New()
        MyBase.New("")
    End Sub
    Public Shared Function ImageToPictureDisp(ByVal image As Image) As stdole.IPictureDisp
        Return CType(GetIPictureDispFromPicture(image), stdole.IPictureDisp)
    End Function

End Class
