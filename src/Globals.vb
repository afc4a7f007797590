''' <summary>
''' The values that PayForm and SQLControl2 share: the settings row, the selected employee and the
''' figures of the pay period being worked out.
''' </summary>
Module Globals
    Public _showPayHx As Boolean
    Public _instDate, _endDate, _lastDate, _fromDate, _toDate As Date
    Public _licenseKey, _firstName, _lastName, _checkNumber As String
    Public _employeeID, _payID, _lockRecord, _isBonus, _compTime As Integer
    Public _OTPay As Double
    Public _stateRate, _ssRate, _medicareRate, _insuranceAllowed, _fullTimeHours, _mayAccumSick, _mayAccumVacation As Decimal
    Public _sickDays, _vacationDays, _sickYear, _vacationYear, _sickUsed, _vacationUsed As Decimal
    Public _grossPay, _stateTax, _medicare, _ssTax, _witholdingTax, _insurance, _netDeductions, _netPay As Decimal
    Public _hoursWorked, _hourlyRate, _zipCode As Decimal
End Module
