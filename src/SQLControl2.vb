''' <summary>Reads and writes the payplan database. Values go in as parameters @p0, @p1, ...</summary>
Public Class SQLControl2
    ''' <summary>
    ''' getRecord replaces SQLDataSet on each call, so Tables(0) always holds the latest query's
    ''' result.
    ''' </summary>
    Public SQLDataSet As New DataSet

    Private Function NewCommand(query As String, params() As Object) As MySqlCommand
        NewCommand = New MySqlCommand(query, New MySqlConnection(My.Settings.PayplanConnectionString))
        For i = 0 To params.Length - 1
            NewCommand.Parameters.AddWithValue("@p" & i, params(i))
        Next
    End Function

    ''' <summary>
    ''' Runs a trivial query through Execute, so any connection failure, such as a bad connection
    ''' string, is shown in a message box and returns False.
    ''' </summary>
    Public Function HasConnection() As Boolean
        Try
            Execute("SELECT 1")
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The adapter opens the command's connection itself for Fill and closes it again afterwards,
    ''' so no Open call is needed here.
    ''' </summary>
    Public Sub getRecord(query As String, ParamArray params() As Object)
        SQLDataSet = New DataSet
        Dim da As New MySqlDataAdapter(NewCommand(query, params))
        da.Fill(SQLDataSet)
    End Sub

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, or Nothing when there is no result
    ''' set, so INSERT and UPDATE calls get Nothing back. Using closes the connection even if the
    ''' query throws.
    ''' </summary>
    Public Function Execute(query As String, ParamArray params() As Object) As Object
        Using cmd = NewCommand(query, params), cn = cmd.Connection
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' The command builder derives INSERT, UPDATE and DELETE commands from the SELECT. Update then
    ''' writes only the rows whose state is Added, Modified or Deleted.
    ''' </summary>
    Public Sub SaveTable(table As DataTable, tableName As String)
        Dim da As New MySqlDataAdapter("SELECT * FROM " & tableName, My.Settings.PayplanConnectionString)
        Dim cb As New MySqlCommandBuilder(da)
        da.Update(table)
    End Sub

    ''' <summary>
    ''' Only the first row of the result is read, so the query must return at least one row.
    ''' </summary>
    Public Sub getRates(query As String)
        getRecord(query)
        Dim r = SQLDataSet.Tables(0).Rows(0)
        _stateRate = r!stateRate
        _ssRate = r!ssTaxRate
        _medicareRate = r!medicareRate
        _insuranceAllowed = r!insuranceAllowance
        _fullTimeHours = r!fullTimeHours
        _mayAccumSick = r!mayAccumSick
        _mayAccumVacation = r!mayAccumVacation
        _licenseKey = r!license
        _endDate = r!endDate
    End Sub

    ''' <summary>This sets _employeeID's leave days used this year and those still available.</summary>
    Public Sub doCalculations()
        ' With no matching periods, SUM gives NULL and IFNULL turns it into 0. Each entitlement is
        ' capped at its mySettings limit. Example: 12 sick days with a limit of 10 and 2 used this
        ' year give 10 - 2 = 8 available.
        getRecord("SELECT IFNULL(SUM(sickUsed),0) AS s, IFNULL(SUM(vacationUsed),0) AS v," &
            " IFNULL((SELECT LEAST(sickDays,mayAccumSick) FROM Employee, mySettings WHERE employeeID=@p0),0) AS sd," &
            " IFNULL((SELECT LEAST(vacationDays,mayAccumVacation) FROM Employee, mySettings WHERE employeeID=@p0),0) AS vd" &
            " FROM PayPeriod WHERE employeeID=@p0 AND YEAR(toDate)=YEAR(CURDATE())", _employeeID)
        Dim r = SQLDataSet.Tables(0).Rows(0)
        _sickYear = r!s
        _vacationYear = r!v
        _sickDays = r!sd - _sickYear
        _vacationDays = r!vd - _vacationYear
    End Sub

    Public Sub getMaxPayID()
        ' An empty PayPeriod table makes MAX return NULL, which IFNULL turns into 0. With payIDs
        ' up to 5 the result is 5.
        _payID = Execute("SELECT IFNULL(MAX(payID),0) FROM PayPeriod")
    End Sub

    Public Sub AddPayPeriod(ParamArray values() As Object)
        ' Builds one placeholder per value: three values give VALUES (@p0,@p1,@p2). The values
        ' must therefore follow the PayPeriod column order.
        Execute("INSERT INTO PayPeriod VALUES (@p" & String.Join(",@p", Enumerable.Range(0, values.Length)) & ")", values)
    End Sub

    Public Sub UpdateLastPayPeriod(endDate As Date)
        ' There is no WHERE clause, so every row of mySettings receives the date.
        Execute("UPDATE mySettings SET endDate=@p0", endDate)
    End Sub
End Class
