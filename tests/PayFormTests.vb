''' <summary>
''' Each test opens PayForm on the database payplan_test, made anew from schema.sql with two employees.
''' </summary>
Public Class PayFormTests
    Implements IDisposable
    Private ReadOnly f As New PayForm
    Private ReadOnly sd As New SQLControl2

    Public Sub New()
        Dim cs = "Server=localhost;User ID=payroll;Password=payroll;"
        Using cn As New MySqlConnector.MySqlConnection(cs), cmd = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = "DROP DATABASE IF EXISTS payplan_test; CREATE DATABASE payplan_test; USE payplan_test; " &
                IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")) &
                "INSERT INTO Employee (firstName, lastName, zip, hourlyRate, witholdingRate, witholdingTax, vacationDays, sickDays)" &
                " VALUES ('Ann', 'Smith', '62701', 20, 0, 100, 12, 20), ('Bob', 'Jones', '62702', 25, 0, 50, 30, 5)"
            cmd.ExecuteNonQuery()
        End Using
        Global.Payroll.My.MySettings.Default("PayplanConnectionString") = cs & "Database=payplan_test"
        _instDate = Today.AddDays(-90)
        f.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Close()
    End Sub

    Private Function Shown(column As Integer) As Object()
        Return f.DG1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(column).Value).ToArray()
    End Function

    <Fact> Public Sub StartListsEmployeesRatesAndDates()
        Assert.Equal({"Smith", "Jones"}, Shown(2))
        Assert.Equal({0, 1, 2, 4, 10, 13}, f.DG1.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.Index))
        Assert.Equal("0.062", f.txtSocialSecurityRate.Text)
        Assert.Equal("Over 80 hrs", f.lblOverTime.Text)
        Assert.Equal(#12/6/2026#, f.DTP1.Value.Date)
        Assert.Equal(#12/19/2026#, f.DTP2.Value.Date)
        Assert.False(f.PictureBox1.Visible)
    End Sub

    <Fact> Public Sub TrialNoticeShowsFromDay91()
        _instDate = Today.AddDays(-91)
        Using g As New PayForm
            g.Show()
            Assert.True(g.PictureBox1.Visible)
        End Using
    End Sub

    <Fact> Public Sub SelectFillsPayAndLeaveBoxes()
        sd.Execute("INSERT INTO PayPeriod (payID, employeeID, toDate, sickUsed, vacationUsed) VALUES (1, 2, CURDATE(), 2, 4), (2, 2, '2020-01-10', 1, 1)")
        f.DG1.CurrentCell = f.DG1.Rows(1).Cells(1)
        Assert.Equal({"2", "25.00", "62702", "50.00", "0.05", "0"}, {f.lblEmployeeID.Text, f.txtHourlyRate.Text, f.txtZIP.Text, f.txtWitholdingTax.Text, f.txtStateRate.Text, f.txtOverTime.Text})
        Assert.Equal({"2.00", "3.00", "4.00", "11.00"}, {f.txtSickUsed.Text, f.txtSickAvailable.Text, f.txtVacationUsed.Text, f.txtVacationAvailable.Text})
    End Sub

    <Fact> Public Sub FindListsMatchingLastNames()
        f.txtFind.Text = "jon"
        Assert.Equal({"Jones"}, Shown(2))
    End Sub

    <Fact> Public Sub TypingHoursShowsGross()
        f.txtHoursWorked.Text = "10"
        Assert.Equal("200", f.txtGrossPay.Text)
    End Sub

    <Fact> Public Sub CalculateWorksOutPay()
        f.btnCalculate.PerformClick()
        Assert.False(f.cmdSavePeriod.Enabled)
        f.txtHoursWorked.Text = "80"
        f.txtOverTime.Text = "2"
        f.btnCalculate.PerformClick()
        Assert.Equal({"1660", "83.00", "102.92", "24.07", "309.99", "1350.01"}, {f.txtGrossPay.Text, f.txtStateTax.Text, f.txtSocialSecurityTax.Text, f.txtMedicare.Text, f.lblTotalDeductions.Text, f.txtNetPay.Text})
        f.txtStateRate.Text = "0"
        f.btnCalculate.PerformClick()
        Assert.Equal({"0", "226.99"}, {f.txtStateTax.Text, f.lblTotalDeductions.Text})
    End Sub

    <Fact> Public Sub SaveStoresPayPeriodWithNextID()
        sd.Execute("INSERT INTO PayPeriod (payID) VALUES (5)")
        f.txtHoursWorked.Text = "80"
        f.btnCalculate.PerformClick()
        f.cmdSavePeriod.PerformClick()
        Assert.Equal("1600.00", sd.Execute("SELECT grossPay FROM PayPeriod WHERE payID = 6 AND employeeID = 1"))
        Assert.Equal(f.DTP2.Value.Date, sd.Execute("SELECT endDate FROM mySettings"))
        Assert.Equal("1 Ann Smith", f.completedList.Items(0))
        Assert.False(f.cmdSavePeriod.Enabled)
    End Sub

    <Fact> Public Sub RefreshListsAllEmployeesAgain()
        f.txtFind.Text = "jon"
        f.TSRefreshList.PerformClick()
        Assert.Equal({"Smith", "Jones"}, Shown(2))
        Assert.False(f.TSNewEmplyee.Enabled)
    End Sub

    ' Closes the next dialog that opens, a message box say, with this result.
    Private Sub Answer(result As DialogResult)
        Dim t As New Timer With {.Interval = 300, .Enabled = True}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               Application.OpenForms(Application.OpenForms.Count - 1).DialogResult = result
                           End Sub
    End Sub

    ' Three pay periods: two in the range 11/22 to 12/5/2026, the second of them locked, and one in January.
    Private Sub ShowPayReport()
        sd.Execute("INSERT INTO PayPeriod (payID, employeeID, fromDate, toDate, grossPay, netPay, lockRecord) VALUES" &
            " (1, 1, '2026-11-22', '2026-12-05', 1600, 100, 0), (2, 2, '2026-11-22', '2026-12-05', 1000, 200, 1), (3, 1, '2026-01-04', '2026-01-17', 200, 300, 0)")
        f.DTPFrom.Value = #11/22/2026#
        f.DTPTo.Value = #12/5/2026#
        f.PayReportToolStripMenuItem.PerformClick()
    End Sub

    <Fact> Public Sub PayReportListsPeriodsInRange()
        ShowPayReport()
        Assert.Equal({1, 2}, Shown(0))
        Assert.Equal("Jones", f.DG1.Rows(1).Cells("lastName").Value)
        Assert.True(f.lblFrom.Visible)
        Assert.False(f.TSUpdateEmployee.Enabled)
    End Sub

    <Fact> Public Sub UpdatePayPeriodKeepsLockedOnes()
        ShowPayReport()
        f.DG1.Rows(0).Cells("netPay").Value = 111
        f.DG1.Rows(1).Cells("netPay").Value = 222
        f.TSUpdatePayPeriod.PerformClick()
        Assert.Equal("111.00", sd.Execute("SELECT netPay FROM PayPeriod WHERE payID = 1"))
        Assert.Equal("200.00", sd.Execute("SELECT netPay FROM PayPeriod WHERE payID = 2"))
    End Sub

    <Fact> Public Sub DeletePayPeriodRefusesLockedOnes()
        ShowPayReport()
        f.DG1.CurrentCell = f.DG1.Rows(1).Cells(0)
        Answer(DialogResult.OK)
        f.TSDeletePayPeriod.PerformClick()
        f.DG1.CurrentCell = f.DG1.Rows(0).Cells(0)
        Answer(DialogResult.Yes)
        f.TSDeletePayPeriod.PerformClick()
        Assert.Equal("2,3", sd.Execute("SELECT GROUP_CONCAT(payID ORDER BY payID) FROM PayPeriod"))
    End Sub

    <Fact> Public Sub TotalsAndYearReportSumPerEmployee()
        ShowPayReport()
        f.TotalsToolStripMenuItem.PerformClick()
        Assert.Equal({1600D, 1000D}, Shown(4))
        f.YearReportToolStripMenuItem.PerformClick()
        Assert.Equal({1800D, 1000D}, Shown(4))
    End Sub

    <Fact> Public Sub CompletedListHidesAndListsPeriods()
        f.CompletedPayToolStripMenuItem.PerformClick()
        Assert.True(f.SplitContainer1.Panel2Collapsed)
        f.CompletedPayToolStripMenuItem.PerformClick()
        ShowPayReport()
        f.completedList.Items.Add("1 Ann Smith")
        f.completedList.SelectedIndex = 0
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.completedList, {EventArgs.Empty})
        Assert.Equal({1, 3}, Shown(0))
    End Sub

    <Fact> Public Sub UpdateEmployeeStoresNewAndChangedRows()
        CType(f.DG1.DataSource, DataTable).Rows.Add(Nothing, "Cy", "Cole")
        f.DG1.Rows(0).Cells(10).Value = 22
        f.TSUpdateEmployee.PerformClick()
        f.TSRefreshList.PerformClick()
        Assert.Equal({"Smith", "Jones", "Cole"}, Shown(2))
        Assert.Equal("22.00", f.DG1.Rows(0).Cells(10).Value)
    End Sub

    <Fact> Public Sub DeleteEmployeeAfterYes()
        f.DG1.CurrentCell = f.DG1.Rows(1).Cells(1)
        Answer(DialogResult.Yes)
        f.TSDeleteEmployee.PerformClick()
        Assert.Equal({"Smith"}, Shown(2))
        Assert.Equal("1", sd.Execute("SELECT COUNT(*) FROM Employee"))
    End Sub
End Class
