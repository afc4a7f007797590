-- The payplan database: employees, the one settings row and the stored pay periods.
CREATE TABLE Employee (employeeID INT AUTO_INCREMENT PRIMARY KEY, firstName VARCHAR(50), lastName VARCHAR(50),
  address VARCHAR(100), phone VARCHAR(20), city VARCHAR(50), state VARCHAR(20), zip VARCHAR(10), ssn VARCHAR(11),
  birthDate DATE, hourlyRate DECIMAL(10,2), witholdingRate DOUBLE, witholdingTax DECIMAL(10,2), hireDate DATE,
  vacationDays DECIMAL(6,2), sickDays DECIMAL(6,2), email VARCHAR(100), notes TEXT);
CREATE TABLE mySettings (id INT PRIMARY KEY, stateRate DOUBLE, ssTaxRate DOUBLE, medicareRate DOUBLE,
  insuranceAllowance DECIMAL(10,2), fullTimeHours INT, mayAccumSick DECIMAL(6,2), mayAccumVacation DECIMAL(6,2),
  license VARCHAR(50), compTime INT, endDate DATE);
INSERT INTO mySettings VALUES (1, 0.05, 0.062, 0.0145, 0, 80, 10, 15, 'Free Trial', 0, '2026-12-05');
CREATE TABLE PayPeriod (payID INT PRIMARY KEY, employeeID INT, fromDate DATE, toDate DATE, hoursWorked DECIMAL(6,2),
  stateTax DECIMAL(10,2), witholdingTax DECIMAL(10,2), ssTax DECIMAL(10,2), insurance DECIMAL(10,2),
  vacationUsed DECIMAL(6,2), sickUsed DECIMAL(6,2), netPay DECIMAL(10,2), grossPay DECIMAL(10,2), medicare DECIMAL(10,2),
  lockRecord INT, hourlyRate DECIMAL(10,2), isBonus INT, OTPay DECIMAL(10,2), checkNumber VARCHAR(20));
