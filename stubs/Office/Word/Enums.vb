' Stand-in for Microsoft.Office.Interop.Word: the enumerations the add-ins use, with Word's values.
Namespace Interop.Word

    Public Enum WdDocumentKind
        wdDocumentNotSpecified = 0
        wdDocumentEmail = 2
    End Enum

    Public Enum WdProtectionType
        wdNoProtection = -1
        wdAllowOnlyRevisions = 0
        wdAllowOnlyComments = 1
        wdAllowOnlyFormFields = 2
        wdAllowOnlyReading = 3
    End Enum

    Public Enum WdSaveFormat
        wdFormatXML = 11
    End Enum

    Public Enum WdCollapseDirection
        wdCollapseEnd = 0
        wdCollapseStart = 1
    End Enum

    ''' <summary>
    ''' Word also has wdPageFitFullPage (1) and wdPageFitTextFit (3), which this stub leaves out.
    ''' </summary>
    Public Enum WdPageFit
        wdPageFitNone = 0
        wdPageFitBestFit = 2
    End Enum

    Public Enum WdWordDialog
        wdDialogFilePrint = 88
    End Enum

    Public Enum WdPrintOutRange
        wdPrintAllDocument = 0
        wdPrintSelection = 1
    End Enum

    Public Enum WdEnableCancelKey
        wdCancelDisabled = 0
        wdCancelInterrupt = 1
    End Enum

End Namespace
