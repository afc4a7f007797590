''' <summary>Each test opens PayForm on the database payplan_test, made anew from schema.sql with two employees.</summary>
Public Class PayFormTests
    Implements IDisposable
    ''' <summary>
    ''' The form is built before the constructor body sets the connection string. It is shown only
    ''' at the end of the constructor, after the string points at payplan_test.
    ''' </summary>
    Private ReadOnly f As New PayForm
    Private ReadOnly sd As New SQLControl2

    Public Sub New()
        ' SQLControl2 reads My.Settings.PayplanConnectionString for every command, so this one
        ' assignment redirects all of them.
        Global.Payroll.My.MySettings.Default("PayplanConnectionString") = "Server=localhost;Database=payplan_test;User ID=payroll;Password=payroll"
        ' The whole script goes through one ExecuteScalar call. Ann Smith becomes employee 1 at 20
        ' an hour with no sick days, and Bob Jones becomes employee 2 at 25 an hour with 12 sick
        ' days.
        sd.Execute("DROP DATABASE payplan_test; CREATE DATABASE payplan_test; USE payplan_test; " & IO.File.ReadAllText("../../../../src/schema.sql") &
            "INSERT INTO Employee (firstName, lastName, zip, hourlyRate, witholdingTax, sickDays) VALUES ('Ann', 'Smith', 1, 20, 100, 0), ('Bob', 'Jones', 2, 25, 50, 12)")
        ' An install date 90 days back keeps the form's trial picture hidden; the first test shows
        ' that 91 days makes it appear.
        _instDate = Today.AddDays(-90)
        f.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Close()
    End Sub

    ''' <summary>
    ''' Skips the grid's blank new-row placeholder, so only real rows are returned.
    ''' </summary>
    Private Function Shown(column As Integer) As Object()
        Return f.DG1.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells(column).Value).ToArray()
    End Function

    ' Closes the next dialog with this result, after any edit.
    Private Sub Answer(result As DialogResult, Optional edit As Action(Of Form) = Nothing)
        ' Call this before the step that opens the dialog, because ShowDialog blocks until the
        ' timer closes it. The 300 ms tick runs in the dialog's message loop, and the last open
        ' form is taken to be the dialog.
        Dim t As New Timer With {.Interval = 300, .Enabled = True}
        AddHandler t.Tick, Sub()
            ' Stopping first keeps the handler to a single run.
            t.Stop()
            Dim dlg = Application.OpenForms(Application.OpenForms.Count - 1)
            edit?.Invoke(dlg)
            ' Setting DialogResult on a modal form closes it and hands that result back to
            ' ShowDialog.
            dlg.DialogResult = result
        End Sub
    End Sub

    ' Three pay periods: two from 11/22 to 12/5/2026, the second locked, and one in January.
    Private Sub ShowPayReport()
        ' Each employee has one period inside the range, and only Ann's January period falls
        ' outside it. Ann therefore totals 1600 in range and 1800 for the year.
        sd.Execute("INSERT INTO PayPeriod (payID, employeeID, fromDate, toDate, grossPay, lockRecord) VALUES" &
            " (1, 1, '2026-11-22', '2026-12-05', 1600, 0), (2, 2, '2026-11-22', '2026-12-05', 1000, 1), (3, 1, '2026-01-04', '2026-01-17', 200, 0)")
        f.DTPFrom.Value = #11/22/2026#
        f.DTPTo.Value = #12/5/2026#
        f.PayReportToolStripMenuItem.PerformClick()
    End Sub

    <Fact> Sub StartLoadsEmployeesAndRatesBehindTheTrialCheck()
        ' DTP2 is compared with a fixed date, so it depends on the settings stored by schema.sql.
        Assert.True(f.DG1.Columns(13).Visible And Not f.DG1.Columns(3).Visible)
        Assert.Equal(#12/19/2026#, f.DTP2.Value.Date)
        Assert.False(f.PictureBox1.Visible)
        _instDate = Today.AddDays(-91)
        Using g As New PayForm
            g.Show()
            Assert.True(g.PictureBox1.Visible)
        End Using
        ' An empty connection string makes the next form's load fail. Answer closes the dialog
        ' this opens, and the ThreadException handler rethrows anything that still escapes, so the
        ' test fails if the form does not handle the failure.
        Global.Payroll.My.MySettings.Default("PayplanConnectionString") = ""
        Answer(DialogResult.OK)
        AddHandler Application.ThreadException, Sub(s, e) Throw e.Exception
        Call New PayForm().Show()
    End Sub

    <Fact> Sub SelectFillsPayAndLeaveBoxes()
        ' Bob used 2 sick days this year and 1 in 2020. Only the current year counts, so 2.00 are
        ' used and 8.00 remain.
        sd.Execute("INSERT INTO PayPeriod (payID, employeeID, toDate, sickUsed) VALUES (1, 2, CURDATE(), 2), (2, 2, '2020-01-10', 1)")
        ' Setting CurrentCell selects Bob's row, which fills the boxes without a click.
        f.DG1.CurrentCell = f.DG1.Rows(1).Cells(1)
        Assert.Equal({"2", "25.00", "2.00", "8.00"}, {f.lblEmployeeID.Text, f.txtHourlyRate.Text, f.txtSickUsed.Text, f.txtSickAvailable.Text})
    End Sub

    <Fact> Sub FindListsMatchingLastNames()
        ' The lower-case text still matches Jones, and Smith is filtered out.
        f.txtFind.Text = "jon"
        Assert.Equal({"Jones"}, Shown(2))
    End Sub

    <Fact> Sub TypingHoursShowsGross()
        ' Ann is the current employee at 20 an hour, so 10 hours give 200.
        f.txtHoursWorked.Text = "10"
        Assert.Equal("200", f.txtGrossPay.Text)
    End Sub

    ''' <summary>
    ''' The first two clicks come with no hours and with "x" in the hours box. The dialog from the
    ''' second is closed with OK, and saving stays disabled.
    ''' </summary>
    <Fact> Sub CalculateWorksOutPay()
        f.btnCalculate.PerformClick()
        f.txtHoursWorked.Text = "x"
        Answer(DialogResult.OK)
        f.btnCalculate.PerformClick()
        Assert.False(f.cmdSavePeriod.Enabled)
        f.txtHoursWorked.Text = "80"
        f.txtOverTime.Text = "2"
        f.btnCalculate.PerformClick()
        ' 80 × 20 = 1600, plus 2 overtime hours at 1.5 × 20 = 60, gives 1660.
        Assert.Equal({"1660", "1350.01"}, {f.txtGrossPay.Text, f.txtNetPay.Text})
        f.txtStateRate.Text = "0"
        f.btnCalculate.PerformClick()
        ' A zero state rate raises net pay by 83, which is the state tax at 5% of 1660.
        Assert.Equal("1433.01", f.txtNetPay.Text)
    End Sub

    <Fact> Sub SaveStoresPayPeriodWithNextID()
        ' A period with payID 5 already exists, so the new period must be saved as 6.
        sd.Execute("INSERT INTO PayPeriod (payID) VALUES (5)")
        f.txtHoursWorked.Text = "80"
        f.btnCalculate.PerformClick()
        ' Saving with the ZIP empty raises a dialog, which Answer closes; the second save, with
        ' ZIP 1, is the one checked.
        f.txtZIP.Text = ""
        Answer(DialogResult.OK)
        f.cmdSavePeriod.PerformClick()
        f.txtZIP.Text = "1"
        f.cmdSavePeriod.PerformClick()
        Assert.Equal("1600.00", sd.Execute("SELECT grossPay FROM PayPeriod WHERE payID = 6"))
        ' Saving also moves the mySettings endDate to DTP2's date and adds the employee to
        ' completedList.
        Assert.Equal(f.DTP2.Value.Date, sd.Execute("SELECT endDate FROM mySettings"))
        Assert.Equal("1 Ann Smith", f.completedList.Items(0))
    End Sub

    <Fact> Sub RefreshListsAllEmployeesAgain()
        f.txtFind.Text = "jon"
        f.cmdRefresh.PerformClick()
        Assert.Equal({"Smith", "Jones"}, Shown(2))
    End Sub

    <Fact> Sub PayReportListsPeriodsInRange()
        ShowPayReport()
        ' Column 20 holds the last names, and the January period is absent because it falls
        ' outside the range.
        Assert.Equal({"Smith", "Jones"}, Shown(20))
        Assert.False(f.TSUpdateEmployee.Enabled)
    End Sub

    <Fact> Sub UpdatePayPeriodKeepsLockedOnes()
        ShowPayReport()
        ' Both rows are edited, but only the unlocked payID 1 keeps its change; the locked payID 2
        ' stays at 1000.00.
        f.DG1.Rows(0).Cells("grossPay").Value = 111
        f.DG1.Rows(1).Cells("grossPay").Value = 222
        f.TSUpdatePayPeriod.PerformClick()
        Assert.Equal("111.00,1000.00", sd.Execute("SELECT GROUP_CONCAT(grossPay ORDER BY payID) FROM PayPeriod WHERE payID < 3"))
    End Sub

    <Fact> Sub DeletePayPeriodRefusesLockedOnes()
        ShowPayReport()
        ' Only payID 1 is gone after both attempts, so the locked payID 2 and the out-of-range
        ' payID 3 survive.
        Answer(DialogResult.Yes)
        f.TSDeletePayPeriod.PerformClick()
        f.DG1.CurrentCell = f.DG1.Rows(0).Cells(0)
        Answer(DialogResult.Yes)
        f.TSDeletePayPeriod.PerformClick()
        Assert.Equal("2,3", sd.Execute("SELECT GROUP_CONCAT(payID ORDER BY payID) FROM PayPeriod"))
    End Sub

    <Fact> Sub TotalsAndYearReportSumPerEmployee()
        ShowPayReport()
        ' Totals gives 1600 and 1000 in range, and the year report adds Ann's January 200 to reach
        ' 1800.
        f.TotalsToolStripMenuItem.PerformClick()
        Assert.Equal({1600D, 1000D}, Shown(4))
        f.YearReportToolStripMenuItem.PerformClick()
        Assert.Equal({1800D, 1000D}, Shown(4))
    End Sub

    <Fact> Sub CompletedListHidesAndListsPeriods()
        f.CompletedPayToolStripMenuItem.PerformClick()
        Assert.True(f.SplitContainer1.Panel2Collapsed)
        ShowPayReport()
        f.completedList.Items.Add("1 Ann Smith")
        f.completedList.SelectedIndex = 0
        ' OnClick is protected, so reflection raises the list's Click event. Clicking Ann's entry
        ' lists both her periods, payIDs 1 and 3, regardless of the date range.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.completedList, {EventArgs.Empty})
        Assert.Equal({1, 3}, Shown(0))
    End Sub

    <Fact> Sub PreviewPrintsEveryRowOverPages()
        ' Sixty extra employees from the MariaDB seq_1_to_60 table overflow one printed page.
        sd.Execute("INSERT INTO Employee (lastName) SELECT seq FROM seq_1_to_60")
        f.TSRefreshList.PerformClick()
        Dim preview As New Drawing.Printing.PreviewPrintController
        ' The preview controller renders pages in memory rather than on a printer, so the page
        ' count can be read back.
        f.PrintDocument1.PrintController = preview
        f.PrintDocument1.Print()
        Assert.Equal(2, preview.GetPreviewPageInfo().Length)
    End Sub

    <Fact> Sub LimitedHidesAndShowsColumns()
        f.cmdLimited.PerformClick()
        Assert.False(f.DG1.Columns(10).Visible)
        f.LimitedToolStripMenuItem.PerformClick()
        Assert.True(f.DG1.Columns(10).Visible)
    End Sub

    <Fact> Sub StealthHidesAndShowsFigures()
        f.cmdstealth.PerformClick()
        Assert.False(f.DG1.Visible Or f.completedList.Visible Or f.txtNetPay.Visible)
        f.StealthToolStripMenuItem.PerformClick()
        Assert.True(f.DG1.Visible And f.txtNetPay.Visible)
    End Sub

    <Fact> Sub SettingsReachTheForm()
        ' The edit sets column 2 of row 0 in the dialog's grid to 0.07 before OK, and the form
        ' must then show the new social security rate.
        Answer(DialogResult.OK, Sub(dlg) CType(dlg.Controls(0), DataGridView)(2, 0).Value = 0.07)
        f.SettingsToolStripMenuItem.PerformClick()
        Assert.Equal("0.07", f.txtSocialSecurityRate.Text)
    End Sub

    <Fact> Sub UpdateEmployeeStoresNewAndChangedRows()
        ' The new row is added with a Nothing ID, and Ann's column 10 is changed to 22. One update
        ' must write both the insert and the change, leaving Cole with no rate.
        CType(f.DG1.DataSource, DataTable).Rows.Add(Nothing, "Cy", "Cole")
        f.DG1.Rows(0).Cells(10).Value = 22
        f.TSUpdateEmployee.PerformClick()
        Assert.Equal("Smith 22.00,Jones 25.00,Cole ", sd.Execute("SELECT GROUP_CONCAT(lastName, ' ', IFNULL(hourlyRate, ''))FROM Employee"))
    End Sub

    <Fact> Sub DeleteEmployeeAfterYes()
        ' Row 1 is Bob, so after the Yes answer only Smith remains.
        f.DG1.CurrentCell = f.DG1.Rows(1).Cells(1)
        Answer(DialogResult.Yes)
        f.TSDeleteEmployee.PerformClick()
        Assert.Equal("Smith", sd.Execute("SELECT GROUP_CONCAT(lastName) FROM Employee"))
    End Sub
End Class
