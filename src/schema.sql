CREATE TABLE Employee (employeeID INT AUTO_INCREMENT PRIMARY KEY, firstName TEXT, lastName TEXT,
  address TEXT, phone TEXT, city TEXT, state TEXT, zip TEXT, ssn TEXT,
  birthDate DATE, hourlyRate DECIMAL(9,2), witholdingRate DOUBLE, witholdingTax DECIMAL(9,2), hireDate DATE,
  vacationDays DECIMAL(6,2), sickDays DECIMAL(6,2), email TEXT, notes TEXT);
CREATE TABLE mySettings (id INT PRIMARY KEY, stateRate DOUBLE, ssTaxRate DOUBLE, medicareRate DOUBLE,
  insuranceAllowance DECIMAL(9,2), fullTimeHours INT, mayAccumSick DECIMAL(6,2), mayAccumVacation DECIMAL(6,2),
  license TEXT, compTime INT, endDate DATE);
INSERT INTO mySettings VALUES (1, 0.05, 0.062, 0.0145, 0, 80, 10, 15, 'Free Trial', 0, '2026-12-05');
CREATE TABLE PayPeriod (payID INT PRIMARY KEY, employeeID INT, fromDate DATE, toDate DATE, hoursWorked DECIMAL(6,2),
  stateTax DECIMAL(9,2), witholdingTax DECIMAL(9,2), ssTax DECIMAL(9,2), insurance DECIMAL(9,2),
  vacationUsed DECIMAL(6,2), sickUsed DECIMAL(6,2), netPay DECIMAL(9,2), grossPay DECIMAL(9,2), medicare DECIMAL(9,2),
  lockRecord INT, hourlyRate DECIMAL(9,2), isBonus INT, OTPay DECIMAL(9,2), checkNumber TEXT);
