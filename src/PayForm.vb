Partial Public Class PayForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens a dialog that edits the mySettings row; after a save, the settings are read back
    ''' through Form1_Load.
    ''' </summary>
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ckBonus As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' DTPFrom and DTPTo set the date range for the pay and totals reports. The dates of the period
    ''' being paid come from DTP1 and DTP2 instead.
    ''' </summary>
    Friend WithEvents DTPFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents cmdPrintPreview As System.Windows.Forms.Button
    Friend WithEvents FrmPrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TotalsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PayReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents YearReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdstealth As System.Windows.Forms.Button
    Friend WithEvents TSDeletePayPeriod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSLockPayPeriod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSUpdatePayPeriod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSRefreshList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    ''' <summary>
    ''' Form1_Load sets this label's text to the full-time hour limit read from mySettings.
    ''' </summary>
    Friend WithEvents lblOverTime As System.Windows.Forms.Label
    Friend WithEvents txtOverTime As System.Windows.Forms.TextBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtCheckNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblChkNumber As System.Windows.Forms.Label
    Friend WithEvents PrivacyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LimitedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StealthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdLimited As System.Windows.Forms.Button
    Friend WithEvents CompletedPayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' DG1 shows either the Employee table or the rows of a pay-period query. _showPayHx tells the
    ''' handlers which one is bound, so they know what a row means and which table to save.
    ''' </summary>
    Friend WithEvents DG1 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Each saved period adds an item that starts with the employee id, such as "12 Ann Lee".
    ''' Clicking an item reads that id back with Val, which gives 12.
    ''' </summary>
    Friend WithEvents completedList As System.Windows.Forms.ListBox
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' This loads employees and settings, fills the rate and leave boxes, sets the default pay
    ''' dates and shows the trial notice.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' getData loads the employee rows and rates runs the settings query. The boxes below are
        ' filled from shared fields that rates.getRates fills.
        Dim getData As New SQLControl2
        Dim rates As New SQLControl2
        Dim i As Integer
        _showPayHx = False
        If getData.HasConnection() Then
            getData.getRecord("SELECT * FROM Employee")
            rates.getRates("SELECT stateRate, ssTaxRate,medicareRate,insuranceAllowance,fullTimeHours,mayAccumSick, mayAccumVacation,license,compTime,endDate FROM mySettings")
            ' Because this reads _fullTimeHours, it must come after the settings query.
            lblOverTime.Text = "Over " & _fullTimeHours & " hrs"
            If getData.SQLDataSet.Tables.Count > 0 Then
                DG1.DataSource = getData.SQLDataSet.Tables(0)

            End If
        Else
            ' Without a connection, Load stops here. The columns stay unhidden, the pay dates stay
            ' at their defaults and the trial check never runs.
            Return
        End If

        ' Only columns 0, 1, 2, 4, 10 and 13 are shown again below.
        For i = 0 To 17 Step 1
            ' The Employee table needs at least 18 columns. An index past the column count raises
            ' an exception, and Load has no handler for it.
            DG1.Columns(i).Visible = False

        Next i

        ' doCalculations runs before the vacation and sick boxes below are filled from
        ' _vacationDays, _sickDays, _sickYear and _vacationYear.
        getData.doCalculations()

        DG1.Columns(0).Visible = True
        DG1.Columns(1).Visible = True
        DG1.Columns(2).Visible = True
        DG1.Columns(4).Visible = True
        DG1.Columns(10).Visible = True
        DG1.Columns(13).Visible = True

        txtSocialSecurityRate.Text = _ssRate
        txtMedicareRate.Text = ""
        txtInsurance.Text = _insuranceAllowed
        txtMedicareRate.Text = _medicareRate
        txtVacationAvailable.Text = _vacationDays
        txtSickAvailable.Text = _sickDays
        txtSickUsed.Text = _sickYear
        txtVacationUsed.Text = _vacationYear
        ' DTP1 must be set before the next two lines, because DTPTo is taken from it. If _endDate
        ' is the 20th, DTP1 is the 21st and DTPTo is the 18th, so the default report runs from the
        ' 9th to the 18th.
        makeMyDates()
        ' For example, an _endDate of the 20th gives a From date of the 9th.
        DTPFrom.Value = _endDate.AddDays(-11)
        DTPTo.Value = DTP1.Value.AddDays(-3)
        _lastDate = DTPTo.Value

        Dim myDays As Single
        Dim trialSpan As TimeSpan
        'Check to see if this is a Trial version after 90 Trial days.
        If _licenseKey = "Free Trial" Then
            ' This counts whole days since installation. From day 91 on, the picture is shown. The
            ' check runs only when the key is exactly "Free Trial".
            trialSpan = Today.Date - _instDate
            myDays = CSng(trialSpan.TotalDays)
            If myDays > 90 Then
                PictureBox1.Visible = True

            End If
        End If

    End Sub

    ''' <summary>
    ''' This works out gross, overtime, deductions and net pay from the text boxes. A message tells if
    ''' any box used here is not numeric.
    ''' </summary>
    Private Sub btnCalculate_Click(sender As Object, e As EventArgs) Handles btnCalculate.Click
        ' A conversion failure anywhere below jumps to notNumeric. That turns off saving and shows
        ' the error text.
        On Error GoTo notNumeric
        'Check for overtime logic
        '----------------------------------------------------------------------
        If txtOverTime.Text = "0" Then
            _OTPay = 0
        Else
            _OTPay = CDbl(txtOverTime.Text) * 1.5
            _OTPay = _OTPay * CDbl(txtHourlyRate.Text)
        End If
        '------------------------------------------------------------------------

        If (txtHoursWorked.Text) = vbNullString Then
            Return
        End If
        ' For 80 hours at 20, gross pay is 1600. Adding the 120 of overtime makes 1720.
        _grossPay = (CDbl(txtHoursWorked.Text) * CDbl(txtHourlyRate.Text))
        _grossPay = _grossPay + _OTPay
        txtGrossPay.Text = _grossPay

        If txtStateRate.Text = "0" Then
            txtStateTax.Text = "0"
            _stateTax = 0
        Else
            ' The tax is taken from the text in txtGrossPay, which was just set from _grossPay.
            _stateTax = CDbl(txtStateRate.Text) * CDbl(txtGrossPay.Text)
            txtStateTax.Text = String.Format("{0:n2}", _stateTax)
            ' Reading back the n2 text keeps the stored tax equal to the shown two-decimal value,
            ' e.g. 0.05 * 1234.56 = 61.728 is shown and kept as 61.73.
            _stateTax = CDec(txtStateTax.Text)
        End If

        ' With a rate of 0.0145 and a gross of 1720, the tax is 24.94. The rounded text is read
        ' back so the stored value matches the box.
        _medicare = CDbl(txtMedicareRate.Text) * CDbl(txtGrossPay.Text)
        txtMedicare.Text = String.Format("{0:n2}", _medicare)
        _medicare = CDec(txtMedicare.Text)

        ' With a rate of 0.062 and a gross of 1720, the tax is 106.64 and kept at two decimals.
        _ssTax = CDbl(txtSocialSecurityRate.Text) * CDbl(txtGrossPay.Text)
        txtSocialSecurityTax.Text = String.Format("{0:n2}", _ssTax)
        _ssTax = CDec(txtSocialSecurityTax.Text)

        ' Both branches take the withholding amount as typed in txtWitholdingTax. The rate box
        ' only decides which branch converts it.
        If txtWitholdingRate.Text = "0" Then
            _witholdingTax = CDec(String.Format("{0:n2}", txtWitholdingTax.Text))
        Else
            _witholdingTax = CDec(txtWitholdingTax.Text)
            _witholdingTax = CDec(String.Format("{0:n2}", _witholdingTax))
        End If
        ' An empty insurance box is set to 0 so that the CDec below and the addition to net pay do
        ' not fail.
        If txtInsurance.Text = vbNullString Then
            txtInsurance.Text = 0
        End If

        _insurance = CDec(txtInsurance.Text)

        ' Net pay is gross minus these four deductions plus the insurance allowance, e.g. 1000 -
        ' 150 + 25 = 875.
        _netDeductions = _stateTax + _medicare + _witholdingTax + _ssTax
        lblTotalDeductions.Text = _netDeductions
        _netPay = _grossPay - _netDeductions
        ' The insurance is added from the box's text, which is the value that was just converted
        ' into _insurance.
        _netPay = _netPay + CDbl(txtInsurance.Text)
        txtNetPay.Text = _netPay
        ' Saving is enabled only by a calculation and turned off again after each save, so each
        ' calculation allows one save.
        cmdSavePeriod.Enabled = True
        ' This Return keeps a successful run from falling into the error block below.
        Return
notNumeric:
        cmdSavePeriod.Enabled = False
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' This reloads the employee list and puts the form back into employee mode after a pay-period
    ''' view. The flags at the end run even when the load fails.
    ''' </summary>
    Public Sub RefreshDG1() Handles TSRefreshList.Click, cmdRefresh.Click
        Try
            Dim getData As New SQLControl2
            Dim i As Integer
            If getData.HasConnection() Then
                getData.getRecord("SELECT * FROM Employee")
                If getData.SQLDataSet.Tables.Count > 0 Then
                    DG1.DataSource = getData.SQLDataSet.Tables(0)

                End If
            End If
            ' A short column set or a failed load is swallowed by the Catch, and the flags after
            ' the Try are still reset.
            For i = 0 To 17 Step 1
                DG1.Columns(i).Visible = False
            Next i
            DG1.Columns(0).Visible = True
            DG1.Columns(1).Visible = True
            DG1.Columns(2).Visible = True
            DG1.Columns(4).Visible = True
            DG1.Columns(10).Visible = True
            DG1.Columns(13).Visible = True

        Catch ex As Exception

        End Try
        ' Clearing _showPayHx lets a row selection load an employee again, and makes an update
        ' save to Employee.
        _showPayHx = False
        lblFrom.Visible = False
        TSDeleteEmployee.Enabled = True
        TSUpdateEmployee.Enabled = True
        TSNewEmplyee.Enabled = False

    End Sub

    Public Sub saveRec()
        On Error Resume Next
        Dim dt As Date
        Dim d As Date = Date.Today()

        dt = d.ToShortDateString

    End Sub

    ''' <summary>
    ''' This stores the shown figures as a new pay period, updates the last pay period and lists the
    ''' employee as completed.
    ''' </summary>
    Private Sub cmdSavePeriod_Click(sender As Object, e As EventArgs) Handles cmdSavePeriod.Click
        ' The lock flag is kept in _lockRecord and stored with the period. The update and delete
        ' handlers later refuse changes to rows where lockRecord = 1.
        Dim sd As New SQLControl2
        If ckLockRecord.Checked = True Then
            lblLockRecord.Text = 1
            _lockRecord = 1
        Else
            lblLockRecord.Text = 0
            _lockRecord = 0
        End If
        If ckBonus.Checked = True Then
            _isBonus = 1
        Else
            _isBonus = 0
        End If
        Try
            sd.getMaxPayID()
            ' The new period id is one more than _payID after getMaxPayID runs.
            _payID = _payID + 1
            ' Every box is converted before anything is written. One failed conversion shows its
            ' message and returns, so no part of the period is stored. A non-numeric ZIP also
            ' stops the save.
            _medicare = Convert.ToDecimal(txtMedicare.Text)
            _hoursWorked = Convert.ToDecimal(txtHoursWorked.Text)
            _stateTax = Convert.ToDecimal(txtStateTax.Text)
            _witholdingTax = Convert.ToDecimal(txtWitholdingTax.Text)
            _ssTax = Convert.ToDecimal(txtSocialSecurityTax.Text)
            _insurance = Convert.ToDecimal(txtInsurance.Text)
            _vacationUsed = Convert.ToDecimal(txtVacationPeriod.Text)
            _sickUsed = Convert.ToDecimal(txtSickPeriod.Text)
            _netPay = Convert.ToDecimal(txtNetPay.Text)
            _grossPay = Convert.ToDecimal(txtGrossPay.Text)
            _hourlyRate = Convert.ToDecimal(txtHourlyRate.Text)
            _zipCode = Convert.ToDecimal(txtZIP.Text)
            _vacationDays = Convert.ToDecimal(txtVacationAvailable.Text)
            _sickDays = Convert.ToDecimal(txtSickAvailable.Text)
            ' The period's end date is stored as the last pay period. makeMyDates then starts the
            ' next period on the day after it.
            _endDate = DTP2.Value
            If txtCheckNumber.Text = vbNullString Then
                ' An empty check number is stored as "NONE".
                txtCheckNumber.Text = "NONE"
            End If
            _checkNumber = txtCheckNumber.Text

        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        ' The stored period uses DTP1 and DTP2, not the report range in DTPFrom and DTPTo.
        _fromDate = DTP1.Value
        _toDate = DTP2.Value

        'Sent data to database
        sd.AddPayPeriod(_payID, lblEmployeeID.Text, _fromDate, _toDate, _hoursWorked, _stateTax, _witholdingTax, _ssTax, _insurance, _vacationUsed, _sickUsed, _netPay, _grossPay, _medicare, _lockRecord, _hourlyRate, _isBonus, _OTPay, _checkNumber)
        sd.UpdateLastPayPeriod(_endDate)
        ' The list records who has been paid in this session.
        completedList.Items.Add(_employeeID & " " & _firstName & " " & _lastName)
        cmdSavePeriod.Enabled = False

    End Sub

    ''' <summary>
    ''' Each keystroke runs a new query and rebinds DG1 to the matching employees. Any exception
    ''' shows the not-found message.
    ''' </summary>
    Private Sub txtFind_TextChanged(sender As Object, e As EventArgs) Handles txtFind.TextChanged
        Try
            Dim lastName As String
            Dim getData As New SQLControl2
            lastName = txtFind.Text
            If getData.HasConnection() Then
                ' Doubling single quotes keeps a quote in the name inside the SQL string literal.
                ' Empty text gives '%%', which matches every employee.
                getData.getRecord("SELECT * FROM Employee WHERE lastName LIKE '%" & lastName.Replace("'", "''") & "%'")
                If getData.SQLDataSet.Tables.Count > 0 Then
                    DG1.DataSource = getData.SQLDataSet.Tables(0)

                End If
            End If
        Catch ex As Exception
            MsgBox("No employee found with this last name. Please check your spelling or choose another name.")
        Finally


        End Try
    End Sub
    Private Sub txtHoursWorked_TextChanged(sender As Object, e As EventArgs) Handles txtHoursWorked.TextChanged

        Try
            ' This is a live gross figure without overtime. Non-numeric input leaves the previous
            ' text in place.
            txtGrossPay.Text = CDbl(txtHoursWorked.Text) * CDbl(txtHourlyRate.Text)
        Catch ex As Exception

        Finally

        End Try
    End Sub


    ''' <summary>The next pay period starts the day after the last one ended and lasts two weeks.</summary>
    Private Sub makeMyDates()
        ' If _endDate is the 20th, the period runs from the 21st to the 3rd, two weeks later,
        ' because 21 + 13 days covers 14 days in all.
        DTP1.Value = _endDate.AddDays(1)
        DTP2.Value = DTP1.Value.AddDays(13)
    End Sub

    Private Sub DG1_CurrentCellChanged(sender As Object, e As EventArgs) Handles DG1.CurrentCellChanged
        ' Nothing loads in pay-history mode, when no row is current, or when the first cell is not
        ' numeric, as in the grid's new-row line.
        If _showPayHx OrElse DG1.CurrentRow Is Nothing OrElse Not IsNumeric(DG1.CurrentRow.Cells(0).Value) Then Return
        Dim r = DG1.CurrentRow.Cells
        Dim sd As New SQLControl2
        ' The cells are read by position: 0 is the id, 1 and 2 are the names, 7 is the ZIP, 10 is
        ' the hourly rate, and 11 and 12 are the withholding rate and amount.
        _employeeID = r(0).Value
        _firstName = r(1).Value & ""
        _lastName = r(2).Value & ""
        lblEmployeeID.Text = _employeeID
        txtHourlyRate.Text = r(10).Value & ""
        txtZIP.Text = r(7).Value & ""
        txtWitholdingRate.Text = r(11).Value & ""
        txtWitholdingTax.Text = r(12).Value & ""
        txtStateRate.Text = _stateRate
        ' Overtime is reset to "0" for each employee that is picked, so Calculate adds none until
        ' some is entered.
        txtOverTime.Text = "0"
        ' doCalculations runs after _employeeID is set. The four boxes below are then filled from
        ' the shared fields.
        sd.doCalculations()
        txtVacationAvailable.Text = _vacationDays
        txtSickAvailable.Text = _sickDays
        txtSickUsed.Text = _sickYear
        txtVacationUsed.Text = _vacationYear
    End Sub

    ''' <summary>This shows the rows of a pay-period query in DG1 in place of the employees.</summary>
    Private Sub ShowPayHx(title As String, query As String, ParamArray values() As Object)
        ' The values fill @p0, @p1 and so on in order, as the callers below show.
        Dim getData As New SQLControl2
        getData.getRecord(query, values)
        ' Setting this flag stops DG1_CurrentCellChanged from reading pay rows as employees. It
        ' also makes an update save to PayPeriod, until RefreshDG1 clears it.
        _showPayHx = True
        DG1.DataSource = getData.SQLDataSet.Tables(0)
        lblFrom.Text = title
        lblFrom.Visible = True
        TSDeleteEmployee.Enabled = False
        TSUpdateEmployee.Enabled = False
    End Sub

    ''' <summary>
    ''' A click on completedList shows every period of that employee. The menu item shows only the
    ''' periods that fall wholly between DTPFrom and DTPTo.
    ''' </summary>
    Private Sub PayReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PayReportToolStripMenuItem.Click, completedList.Click
        Dim query = "SELECT PayPeriod.*, firstName, lastName FROM PayPeriod JOIN Employee USING (employeeID) WHERE "
        If sender Is completedList Then
            ShowPayHx("Pay periods of " & completedList.Text, query & "employeeID = @p0", Val(completedList.Text))
        Else
            ShowPayHx("Pay periods from " & DTPFrom.Value.ToShortDateString & " to " & DTPTo.Value.ToShortDateString, query & "fromDate >= @p0 AND toDate <= @p1", DTPFrom.Value.Date, DTPTo.Value.Date)
        End If
    End Sub

    Private Sub TotalsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TotalsToolStripMenuItem.Click, YearReportToolStripMenuItem.Click
        ' The year report covers 1 January to 31 December of DTPTo's year. Totals covers DTPFrom
        ' to DTPTo. In both, periods are counted only when they lie wholly inside the range, and
        ' they are summed per employee.
        Dim wholeYear = sender Is YearReportToolStripMenuItem
        Dim fromDate = If(wholeYear, New Date(DTPTo.Value.Year, 1, 1), DTPFrom.Value.Date)
        Dim toDate = If(wholeYear, New Date(DTPTo.Value.Year, 12, 31), DTPTo.Value.Date)
        ShowPayHx("Totals from " & fromDate.ToShortDateString & " to " & toDate.ToShortDateString, "SELECT employeeID, firstName, lastName, SUM(hoursWorked)," &
            " SUM(grossPay), SUM(stateTax), SUM(PayPeriod.witholdingTax), SUM(ssTax), SUM(medicare), SUM(insurance), SUM(netPay) FROM PayPeriod" &
            " JOIN Employee USING (employeeID) WHERE fromDate >= @p0 AND toDate <= @p1 GROUP BY employeeID", fromDate, toDate)
    End Sub

    ''' <summary>This stores the edits made in DG1; a locked pay period keeps its stored values.</summary>
    Private Sub TSUpdatePayPeriod_Click(sender As Object, e As EventArgs) Handles TSUpdatePayPeriod.Click, TSUpdateEmployee.Click
        ' Both menu items come here. The table that is saved depends on _showPayHx, not on which
        ' item was clicked.
        Dim table As DataTable = DG1.DataSource
        Dim sd As New SQLControl2
        ' The pending edits in the grid and in the binding are committed first, so the current
        ' row's changes are part of the save.
        DG1.EndEdit()
        BindingContext(table).EndCurrentEdit()
        If _showPayHx Then
            ' ModifiedOriginal tests the row's original values. A period that was locked before
            ' the edit is rolled back even if the edit cleared its lock.
            For Each r In table.Select("lockRecord = 1", "", DataViewRowState.ModifiedOriginal)
                r.RejectChanges()
            Next
        End If
        sd.SaveTable(table, If(_showPayHx, "PayPeriod", "Employee"))
    End Sub

    Private Sub TSDeletePayPeriod_Click(sender As Object, e As EventArgs) Handles TSDeletePayPeriod.Click, TSDeleteEmployee.Click
        ' DataBoundItem is a DataRowView, and .Row gives the DataRow to delete.
        Dim row As DataRow = DG1.CurrentRow.DataBoundItem.Row
        Dim sd As New SQLControl2
        Dim key = If(sender Is TSDeletePayPeriod, "payID", "employeeID")
        ' Only pay periods have a lock check. An employee is deleted after the Yes/No prompt
        ' alone.
        If key = "payID" AndAlso row!lockRecord = 1 Then
            MsgBox("This pay period is locked and cannot be deleted.")
        ElseIf MsgBox("Delete the selected record?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The table and key names come only from the two fixed choices above. The key value is
            ' sent as a parameter.
            sd.Execute("DELETE FROM " & If(key = "payID", "PayPeriod", "Employee") & " WHERE " & key & " = @p0", row(key))
            ' Removing the local row keeps DG1 in step with the database without a reload.
            row.Table.Rows.Remove(row)
        End If
    End Sub

    Private Sub CompletedPayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompletedPayToolStripMenuItem.Click
        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
    End Sub

    ''' <summary>
    ''' _printRow holds the next grid row to print between PrintPage calls. It goes back to 0 after
    ''' the last page.
    ''' </summary>
    Private _printRow As Integer
    ''' <summary>
    ''' _formImage is set only while FrmPrint runs. As long as it is set, PrintPage draws this
    ''' screenshot instead of the grid.
    ''' </summary>
    Private _formImage As Bitmap

    Private Sub cmdPrintPreview_Click(sender As Object, e As EventArgs) Handles cmdPrintPreview.Click
        Dim dlg As New PrintPreviewDialog With {.Document = PrintDocument1}
        dlg.ShowDialog()
    End Sub

    Private Sub FrmPrintToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrmPrintToolStripMenuItem.Click
        ' DoEvents lets the form repaint after the menu closes, before the screen is copied.
        Application.DoEvents()
        _formImage = New Bitmap(Width, Height)
        Graphics.FromImage(_formImage).CopyFromScreen(Location, Point.Empty, Size)
        PrintDocument1.Print()
        ' Clearing the image makes later previews print the grid again.
        _formImage = Nothing
    End Sub

    ''' <summary>This prints the window's image, or else what DG1 shows, page by page.</summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim y = e.MarginBounds.Top
        ' Row -1 stands for the header line, so every page starts with the column headers.
        Dim row = -1
        If _formImage IsNot Nothing Then
            ' The image fills the margin width and keeps its proportions. An 800 x 600 form with a
            ' margin width of 650 prints 650 * 600 \ 800 = 487 high.
            e.Graphics.DrawImage(_formImage, e.MarginBounds.X, y, e.MarginBounds.Width, e.MarginBounds.Width * Height \ Width)
            Return
        End If
        ' Each line is 20 units below the last. With margins at 100 and 1000, a page holds lines
        ' at 100 to 980: a header and 44 rows.
        Do
            Dim x = e.MarginBounds.Left
            For Each c As DataGridViewColumn In DG1.Columns
                If c.Visible Then
                    e.Graphics.DrawString(If(row < 0, c.HeaderText, DG1(c.Index, row).FormattedValue), DG1.Font, Brushes.Black, x, y)
                    x += c.Width
                End If
            Next
            y += 20
            ' The counter moves only after a data row, so the header pass does not use up a row.
            If row >= 0 Then _printRow += 1
            row = _printRow
        Loop While row < DG1.NewRowIndex AndAlso y < e.MarginBounds.Bottom
        ' When rows are left, the next page begins at _printRow and repeats the header.
        e.HasMorePages = row < DG1.NewRowIndex
        If Not e.HasMorePages Then _printRow = 0
    End Sub

    Private Sub cmdLimited_Click(sender As Object, e As EventArgs) Handles cmdLimited.Click, LimitedToolStripMenuItem.Click
        ' These are three of the six columns that Form1_Load shows. Each click hides or shows them
        ' again.
        For Each i In {4, 10, 13}
            DG1.Columns(i).Visible = Not DG1.Columns(i).Visible
        Next
    End Sub

    Private Sub cmdstealth_Click(sender As Object, e As EventArgs) Handles cmdstealth.Click, StealthToolStripMenuItem.Click
        SplitContainer1.Visible = Not SplitContainer1.Visible
        ' The pay panel follows the split container's new state, so both hide and show together.
        pnlPay.Visible = SplitContainer1.Visible
    End Sub

    ''' <summary>This edits the mySettings row, the licence read-only, and loads it again.</summary>
    Private Sub SettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsToolStripMenuItem.Click
        Dim sd As New SQLControl2
        Dim dlg As New Form With {.Text = "Settings", .Width = 1000, .Height = 150}
        sd.getRecord("SELECT * FROM mySettings")
        Dim table = sd.SQLDataSet.Tables(0)
        ' The license column stays visible in the dialog but cannot be edited.
        table.Columns("license").ReadOnly = True
        dlg.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = table, .AllowUserToAddRows = False})
        ' Only this button returns OK. Closing the dialog any other way drops the edits.
        dlg.Controls.Add(New Button With {.Text = "Save", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK})
        If dlg.ShowDialog() = DialogResult.OK Then
            ' The grid is bound through the dialog's BindingContext, so the pending edit is
            ' committed there.
            dlg.BindingContext(table).EndCurrentEdit()
            sd.SaveTable(table, "mySettings")
            ' Running Load again reads the saved settings back. It also reloads the employee list
            ' and resets the pay and report dates.
            Form1_Load(sender, e)
        End If
    End Sub

    Private Sub AboutToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem1.Click
        ' The title and version come from the application's assembly information.
        MsgBox(My.Application.Info.Title & " " & My.Application.Info.Version.ToString)
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        MsgBox("The 90-day free trial has ended. Please buy a licence to go on using Payroll.")
    End Sub

End Class
