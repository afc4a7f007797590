''' <summary>The settings, employee and pay figures that PayForm and SQLControl2 share.</summary>
Module Globals
    ''' <summary>
    ''' _showPayHx is only declared here; nothing in the code shown reads or sets it.
    ''' </summary>
    Public _showPayHx As Boolean
    ''' <summary>
    ''' _instDate is read from the registry at startup, and the tests overwrite it to move the trial
    ''' window. getRates sets _endDate from mySettings.
    ''' </summary>
    Public _instDate, _endDate, _lastDate, _fromDate, _toDate As Date
    Public _licenseKey, _firstName, _lastName, _checkNumber As String
    Public _employeeID, _payID, _lockRecord, _isBonus As Integer
    Public _OTPay As Double
    ''' <summary>
    ''' getRates fills the rate and limit fields from mySettings. doCalculations sets the year's
    ''' used days and the days still available.
    ''' </summary>
    Public _stateRate, _ssRate, _medicareRate, _insuranceAllowed, _fullTimeHours, _mayAccumSick, _mayAccumVacation,
        _sickDays, _vacationDays, _sickYear, _vacationYear, _sickUsed, _vacationUsed, _grossPay, _stateTax, _medicare,
        _ssTax, _witholdingTax, _insurance, _netDeductions, _netPay, _hoursWorked, _hourlyRate, _zipCode As Decimal
End Module
