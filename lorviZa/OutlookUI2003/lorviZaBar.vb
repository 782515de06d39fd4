' Finds or adds an inspector's "Midanor" command bar and builds its buttons. The constructor keeps
' the first bar of that name or adds a temporary one at the top. createButton adds an icon button
' with a translated caption, a tag, an enabled state and a picture, and getButton finds a button
' by its tag. Every method swallows COM errors, so callers must cope with a bar or button that is
' Nothing.
Imports Microsoft.Office.Core
Imports System.Drawing.Bitmap
Imports System.Drawing.Image
Imports ixneBex
Imports ixneBex.LibCommon

Namespace OutlookUI2003

    Public Class lorviZaBar

        Private oBar As CommandBar
        Public isWordBar As Boolean

        ''' <summary>
        ''' The inspector's "Midanor" bar, made when missing. With Word as the editor the
        ''' inspector's bars are Word's, and a bar found there is the Word add-in's.
        ''' </summary>
        Sub New(ByVal inspector As Interop.Outlook.Inspector)
            Try
                For Each cBar As CommandBar In inspector.CommandBars
                    ' The first bar with that name wins and later ones are skipped.
                    If oBar Is Nothing And cBar.Name = "Midanor" Then oBar = cBar
                Next
                ' True only for a found bar under the Word editor, so a bar added here is never a
                ' Word bar.
                isWordBar = Not oBar Is Nothing And inspector.EditorType = Interop.Outlook.OlEditorType.olEditorWord
                ' The final True makes the bar temporary, so Office drops it on exit.
                If oBar Is Nothing Then oBar = inspector.CommandBars.Add("Midanor", MsoBarPosition.msoBarTop, , True)
                oBar.Visible = True
            Catch
            End Try
        End Sub

        Function createButton(ByVal btnCaption As String, ByVal btnTag As String, ByVal btnIcon As System.Drawing.Icon, ByVal btnMask As System.Drawing.Bitmap, ByVal btnEnabled As Boolean) As CommandBarButton
            Dim oButton As CommandBarButton = Nothing
            Dim captionTranslated As String = ""
            Try
                If Not oBar Is Nothing Then
                    captionTranslated = guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", btnCaption)
                    ' The fifth argument True makes the button temporary as well.
                    oButton = oBar.Controls.Add(MsoControlType.msoControlButton, , , , True)
                    oButton.Style = MsoButtonStyle.msoButtonIcon
                    oButton.FaceId = 0
                    oButton.Caption = captionTranslated
                    oButton.TooltipText = captionTranslated
                    oButton.Tag = btnTag
                    oButton.Enabled = btnEnabled
                    ' Both images are converted to IPictureDisp; the mask bitmap sets which icon
                    ' pixels are transparent.
                    oButton.Picture = PictureConverter.ImageToPictureDisp(btnIcon.ToBitmap)
                    oButton.Mask = PictureConverter.ImageToPictureDisp(btnMask)
                End If
            Catch
            End Try
            Return oButton

        End Function

        Function getButton(ByVal btnTag As String) As CommandBarButton
            Dim oButton As CommandBarButton = Nothing
            Try
                If Not oBar Is Nothing Then
                    ' Controls is 1-based, and the first control with a matching tag is returned,
                    ' or Nothing if none matches.
                    For intCount = 1 To oBar.Controls.Count
                        If oBar.Controls(intCount).Tag = btnTag Then
                            oButton = oBar.Controls(intCount)
                            Exit For
                        End If
                    Next
                End If
            Catch
            End Try
            Return oButton
        End Function

        Sub setBarVisible()
            Try
                If Not oBar Is Nothing Then
                    If oBar.Visible = False Then
                        oBar.Visible = True
                    End If
                End If
            Catch
            End Try
        End Sub

    End Class
End Namespace
