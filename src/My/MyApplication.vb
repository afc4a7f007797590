Namespace My
    ''' <summary>Opens PayForm; the trial's install date is recorded once and read at every start.</summary>
    Partial Friend Class MyApplication
        ''' <summary>
        ''' Global.Payroll.PayForm is the default instance of PayForm, so the main form is the same
        ''' object that other code reaches as PayForm.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            MainForm = Global.Payroll.PayForm
        End Sub

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' CreateSubKey opens the key if it exists and creates it otherwise, so the first run
            ' and later runs take the same path.
            Dim key = My.Computer.Registry.CurrentUser.CreateSubKey("Software\Payroll")
            ' The date is written only when no value exists, so the first start fixes it for every
            ' later start.
            If key.GetValue("InstallDate") Is Nothing Then key.SetValue("InstallDate", Today.ToString("yyyy-MM-dd"))
            _instDate = key.GetValue("InstallDate")
        End Sub
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
