Imports LicProtector

''' <summary>
''' The licence file (Midanor.lic) as the settings dialog and the add-ins see it, over the
''' licence library. validateModule gives 0 for an activated module, 1 for a module still in its
''' trial days and -1 for a module that is refused.
''' </summary>
Partial Public Class cLicManager

    Private oLic As Licenser
    Private m_openResult As Integer

    Public Sub New(ByVal licFileName As String, ByVal LPcode As Integer)
        oLic = New Licenser
        ' LPcode picks the language of the library's messages (dictionary key Language/LPcode).
        oLic.MessageLanguage = LPcode
        m_openResult = oLic.Open(licFileName)
    End Sub

    Public ReadOnly Property licReadyForUse As Boolean
        Get
            Return m_openResult = 0
        End Get
    End Property

    ''' <summary>0 when the licence file can be used, otherwise the error code for getMessage.</summary>
    Public Function PrepareAdvanced() As Integer
        Return oLic.LastError
    End Function

    ''' <summary>The edition of the licence: EFHM01 (home), EFSB01 (small business), EFEN01
    ''' (enterprise).</summary>
    Public ReadOnly Property softwareModuleID As String
        Get
            Return oLic.SoftwareModule
        End Get
    End Property

    ''' <summary>The Windows domain an enterprise licence is bound to.</summary>
    Public ReadOnly Property licensedDomain As String
        Get
            Return oLic.Domain
        End Get
    End Property

    Public Function getModuleName(ByVal moduleID As String) As String
        Return oLic.ModuleName(moduleID)
    End Function

    ''' <summary>"ID;Name;ID;Name..." (or only the IDs), optionally only the modules that
    ''' validateModule accepts.</summary>
    Public Function getModuleNames(ByVal withNames As Boolean, ByVal onlyValid As Boolean) As String
        Dim parts As New List(Of String)
        For Each moduleID As String In oLic.ModuleIDs()
            If Not onlyValid OrElse validateModule(moduleID, False) >= 0 Then
                parts.Add(moduleID)
                If withNames Then parts.Add(oLic.ModuleName(moduleID))
            End If
        Next
        Return String.Join(";", parts)
    End Function

    Public Function getModuleRemainingDays(ByVal moduleID As String) As Integer
        Return oLic.RemainingDays(moduleID)
    End Function

    Public Function isModuleActvated(ByVal moduleID As String) As Boolean
        Return oLic.IsActivated(moduleID)
    End Function

    Public Function validateModule(ByVal moduleID As String, ByVal showMessage As Boolean) As Integer
        If oLic.IsActivated(moduleID) Then Return 0
        If oLic.RemainingDays(moduleID) > 0 Then Return 1
        If showMessage Then MessageBox.Show(getModuleName(moduleID) & vbNewLine & oLic.GetMessage(Licenser.ERR_NOT_ACTIVATED), "Midanor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return -1
    End Function

    ''' <summary>0 = not verified yet, 1 = verified, 2 = the vendor refused the verification.</summary>
    Public Function getVerification(ByVal moduleID As String) As Integer
        Return oLic.Verification(moduleID)
    End Function

    Public Function getModuleExpireDate(ByVal moduleID As String) As Date
        Return oLic.ExpireDate(moduleID)
    End Function

    ''' <summary>Nothing for an activated module, which does not expire.</summary>
    Public Function getModuleExpireDateEx(ByVal moduleID As String) As Date?
        If oLic.IsActivated(moduleID) Then Return Nothing
        Return oLic.ExpireDate(moduleID)
    End Function

    Public Function getInstallCode(ByVal index As Integer) As String
        Return oLic.InstallCode(index)
    End Function

    Public Function getSerial(ByVal moduleID As String) As String
        Return oLic.Serial(moduleID)
    End Function

    Public Function isKeySerial(ByVal key As String) As Boolean
        Return oLic.IsSerial(key)
    End Function

    Public Sub displayWAPages(ByVal show As Boolean)
        oLic.ShowWebPages = show
    End Sub

    Public Function applyActivation(ByVal key As String) As Integer
        Return oLic.ApplyActivationKey(key)
    End Function

    Public Function UploadLicense(ByVal application As String, ByVal moduleID As String, ByVal serial As String, ByVal profile As String, ByVal password As String, ByVal showDialogs As Boolean) As Integer
        Return oLic.Upload(application, moduleID, serial, profile, password, showDialogs)
    End Function

    Public Function DownloadLicense(ByVal application As String, ByVal moduleID As String, ByVal serial As String, ByVal profile As String, ByVal password As String, ByVal showDialogs As Boolean) As Integer
        Return oLic.Download(application, moduleID, serial, profile, password, showDialogs)
    End Function

    Public Function TransferLicense() As Integer
        Return oLic.Transfer()
    End Function

    Public Function getMessage(ByVal code As Integer) As String
        Return oLic.GetMessage(code)
    End Function

    Public Sub showLicFile()
        oLic.ShowContent()
    End Sub

    Public Sub closeLicFile()
        oLic.Close()
    End Sub

End Class
