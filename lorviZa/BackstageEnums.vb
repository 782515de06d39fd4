''' <summary>
''' Dock position and restriction values for Office custom task panes, plus group styles for the
''' Backstage view, numbered as the COM calls expect.
''' </summary>
Public Enum MsoCTPDockPosition
    msoCTPDockPositionLeft = 0
    msoCTPDockPositionTop = 1
    msoCTPDockPositionRight = 2
    msoCTPDockPositionBottom = 3
    msoCTPDockPositionFloating = 4
End Enum
Public Enum MsoCTPDockPositionRestrict
    msoCTPDockPositionRestrictNone = 0
    msoCTPDockPositionRestrictNoChange = 1
    msoCTPDockPositionRestrictNoHorizontal = 2
    msoCTPDockPositionRestrictNoVertical = 3
End Enum
Public Enum BackstageGroupStyle
    BackstageGroupStyleNormal = 0
    BackstageGroupStyleWarning = 1
    BackstageGroupStyleError = 2
End Enum
