' Builds a top-docked Word command bar and adds icon buttons to it. Each button's tooltip is
' looked up in the translator dictionary under "RibbonAndMenu" by its caption plus "_ScreenTip".
' The constructor creates the bar once, and the other methods do nothing when that failed and oBar
' is Nothing. Every method swallows exceptions, so a failure shows up only as a Nothing result or
' an unchanged button.
Imports System.Reflection

Namespace UI2003
Public Class midanorToolBar
    Private oBar As Microsoft.Office.Core.CommandBar

#Region "interface"

    Public Sub New(ByRef WordApp As Interop.Word.Application)
        Try
            ' Missing.Value keeps Word's default for that argument, and True makes the bar
            ' temporary, so it is not kept after Word closes.
            oBar = WordApp.CommandBars.Add("Midanor", Microsoft.Office.Core.MsoBarPosition.msoBarTop, Missing.Value, True)
            If oBar IsNot Nothing Then
                oBar.Visible = True

            End If
        Catch
        End Try

    End Sub

    Public Function createButton(ByVal btnCaption As String, ByVal btnTag As String, _
         ByVal bntIcon As System.Drawing.Icon, ByVal btnMask As System.Drawing.Bitmap, _
         ByVal btnEnabled As Boolean) As Microsoft.Office.Core.CommandBarButton
        Dim oTool As Microsoft.Office.Core.CommandBarButton = Nothing
        Dim toolTipText As String

        toolTipText = ""
        Try
            If oBar IsNot Nothing Then
                ' A caption of "Save" looks up the key "Save_ScreenTip". The lookup runs before
                ' Add, so if it throws, no button is added and Nothing is returned.
                toolTipText = ixneBex.LibCommon.guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", btnCaption & "_ScreenTip")
                oTool = oBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Missing.Value, Missing.Value, Missing.Value, True)
                With oTool
                    ' Button style
                    .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIcon
                    ' Button icon
                    .FaceId = 0
                    ' Button ToolTip text
                    .TooltipText = toolTipText
                    ' Button caption
                    .Caption = btnCaption
                    ' Button tag/identifier
                    .Tag = btnTag
                    ' Button default state
                    .Enabled = btnEnabled
                    ' Button icon
                    .Picture = ixneBex.PictureConverter.ImageToPictureDisp(bntIcon.ToBitmap)
                    ' If bntIcon is Nothing, ToBitmap throws here. The button is then returned
                    ' already added but without its picture.
                    .Mask = ixneBex.PictureConverter.ImageToPictureDisp(btnMask)
                End With
            End If
        Catch
        End Try

        ' Nothing comes back when the bar is missing or Add fails, so callers must check before
        ' using the button.
        Return oTool
    End Function

    Public Sub translateButton(ByRef processButton As Microsoft.Office.Core.CommandBarButton)
        Try
            If processButton IsNot Nothing Then
                ' Recomputes the tooltip from the button's current caption, so it follows whatever
                ' the dictionary holds now.
                processButton.TooltipText = ixneBex.LibCommon.guiTranslator.dictionary.GetKeyValue("RibbonAndMenu", processButton.Caption & "_ScreenTip")
            End If
        Catch
        End Try
    End Sub

    Public Sub setWordBarVisible()
        Try
            If oBar IsNot Nothing Then
                ' Setting Visible to False before True forces the bar to show again even when its
                ' flag is already True.
                oBar.Visible = False
                oBar.Visible = True
            End If
        Catch
        End Try
    End Sub

#End Region


End Class
End Namespace
