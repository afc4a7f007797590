<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PayForm
    Friend WithEvents txtFind, txtHourlyRate, txtHoursWorked, txtGrossPay, txtStateRate, txtStateTax, txtWitholdingRate, txtWitholdingTax, txtSocialSecurityRate, txtSocialSecurityTax, txtMedicareRate, txtMedicare, txtInsurance, txtNetPay, txtZIP, txtVacationAvailable, txtVacationUsed, txtVacationPeriod, txtSickAvailable, txtSickUsed, txtSickPeriod As New TextBox
    Friend WithEvents lblEmployeeID, lblTotalDeductions, lblLockRecord As New Label
    Friend WithEvents ckLockRecord As New CheckBox
    Friend WithEvents DTP1, DTP2 As New DateTimePicker
    Friend WithEvents btnCalculate, cmdSavePeriod As Button
    Friend WithEvents TSNewEmplyee, TSUpdateEmployee, TSDeleteEmployee As ToolStripMenuItem
    Friend WithEvents PrintDocument1 As New PrintDocument
    Friend WithEvents pnlPay As New TableLayoutPanel With {.Dock = DockStyle.Right, .AutoSize = True, .ColumnCount = 4}

    Private Sub InitializeComponent()
        Text = "Payroll"
        ClientSize = New Size(1200, 680)
        DG1 = New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToDeleteRows = False}
        completedList = New ListBox With {.Dock = DockStyle.Fill}
        SplitContainer1 = New SplitContainer With {.Dock = DockStyle.Fill, .FixedPanel = FixedPanel.Panel2}
        SplitContainer1.Panel1.Controls.Add(DG1)
        SplitContainer1.Panel2.Controls.Add(completedList)

        TSRefreshList = Item("Refresh list")
        FrmPrintToolStripMenuItem = Item("Print form")
        SettingsToolStripMenuItem = Item("Settings")
        TSNewEmplyee = Item("New employee")
        TSNewEmplyee.Enabled = False
        TSUpdateEmployee = Item("Update employees")
        TSDeleteEmployee = Item("Delete employee")
        TSUpdatePayPeriod = Item("Update pay periods")
        TSDeletePayPeriod = Item("Delete pay period")
        CompletedPayToolStripMenuItem = Item("Completed pay")
        PayReportToolStripMenuItem = Item("Pay report")
        TotalsToolStripMenuItem = Item("Totals")
        YearReportToolStripMenuItem = Item("Year report")
        LimitedToolStripMenuItem = Item("Limited")
        StealthToolStripMenuItem = Item("Stealth")
        PrivacyToolStripMenuItem = New ToolStripMenuItem("Privacy", Nothing, LimitedToolStripMenuItem, StealthToolStripMenuItem)
        AboutToolStripMenuItem1 = Item("About")
        AboutToolStripMenuItem = New ToolStripMenuItem("Help", Nothing, AboutToolStripMenuItem1)
        Dim menu As New MenuStrip
        menu.Items.AddRange({New ToolStripMenuItem("File", Nothing, TSRefreshList, FrmPrintToolStripMenuItem, SettingsToolStripMenuItem),
            New ToolStripMenuItem("Employees", Nothing, TSNewEmplyee, TSUpdateEmployee, TSDeleteEmployee),
            New ToolStripMenuItem("Pay periods", Nothing, TSUpdatePayPeriod, TSDeletePayPeriod, CompletedPayToolStripMenuItem),
            New ToolStripMenuItem("Reports", Nothing, PayReportToolStripMenuItem, TotalsToolStripMenuItem, YearReportToolStripMenuItem),
            PrivacyToolStripMenuItem, AboutToolStripMenuItem})
        MainMenuStrip = menu

        Label23 = NewLabel("From")
        Label24 = NewLabel("To")
        Label25 = NewLabel("Find last name")
        Label26 = NewLabel("Pay period")
        lblOverTime = NewLabel("Overtime hours")
        lblChkNumber = NewLabel("Check number")
        lblFrom = NewLabel("")
        DTPFrom = New DateTimePicker
        DTPTo = New DateTimePicker
        For Each d In {DTPFrom, DTPTo, DTP1, DTP2}
            d.Format = DateTimePickerFormat.Short
            d.Width = 100
        Next
        cmdRefresh = NewButton("Refresh")
        cmdPrintPreview = NewButton("Print preview")
        cmdLimited = NewButton("Limited")
        cmdstealth = NewButton("Stealth")
        btnCalculate = NewButton("Calculate")
        cmdSavePeriod = NewButton("Save period")
        cmdSavePeriod.Enabled = False
        ckBonus = New CheckBox With {.Text = "Bonus"}
        ckLockRecord.Text = "Lock record"
        txtCheckNumber = New TextBox
        txtOverTime = New TextBox With {.Text = "0"}
        txtVacationPeriod.Text = "0"
        txtSickPeriod.Text = "0"
        PictureBox1 = New PictureBox With {.Size = New Size(24, 24), .BackColor = Color.Firebrick, .Visible = False}

        Dim pnlTools As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        pnlTools.Controls.AddRange({Label25, txtFind, Label23, DTPFrom, Label24, DTPTo, cmdRefresh, cmdPrintPreview, cmdLimited, cmdstealth, PictureBox1, lblFrom})
        For Each c In {"Employee ID", lblEmployeeID, Label26, DTP1, "to", DTP2, "Hourly rate", txtHourlyRate,
                "Hours worked", txtHoursWorked, lblOverTime, txtOverTime, "Gross pay", txtGrossPay, "State rate", txtStateRate,
                "State tax", txtStateTax, "Withholding rate", txtWitholdingRate, "Withholding tax", txtWitholdingTax,
                "Social security rate", txtSocialSecurityRate, "Social security", txtSocialSecurityTax, "Medicare rate", txtMedicareRate,
                "Medicare", txtMedicare, "Insurance", txtInsurance, "Deductions", lblTotalDeductions, "Net pay", txtNetPay,
                "ZIP", txtZIP, lblChkNumber, txtCheckNumber, "Vacation available", txtVacationAvailable, "Sick available", txtSickAvailable,
                "Vacation used this year", txtVacationUsed, "Sick used this year", txtSickUsed, "Vacation this period", txtVacationPeriod,
                "Sick this period", txtSickPeriod, ckBonus, ckLockRecord, "Locked", lblLockRecord, btnCalculate, cmdSavePeriod}
            If TypeOf c Is String Then c = NewLabel(c)
            pnlPay.Controls.Add(c)
        Next
        Controls.AddRange({SplitContainer1, pnlPay, pnlTools, menu})
    End Sub

    Private Function Item(text As String) As ToolStripMenuItem
        Return New ToolStripMenuItem(text)
    End Function

    Private Function NewButton(text As String) As Button
        Return New Button With {.Text = text, .AutoSize = True}
    End Function

    Private Function NewLabel(text As String) As Label
        Return New Label With {.Text = text, .AutoSize = True, .Padding = New Padding(0, 6, 0, 0)}
    End Function
End Class
