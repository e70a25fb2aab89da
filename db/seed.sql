-- easyLAB seed: the rows the program needs to start and work (load after schema.sql).
-- Login: admin / admin. Licence stays unpaid: Features 1, Expired 1, no key.
USE labsoft;

INSERT INTO client (ID, NAME, Address, Phone, Timing, Email, EmailPassword, EmailServer, SMTPPort, SSLEnabled,
                    SMSString1, SMSString2, Server, UserID, Password, DB, Clients, Validity, Features, Expired,
                    Reminder, CBCIntegration, Dist)
VALUES ('A01', 'EASYLAB DIAGNOSTIC LABORATORY', '1 Main Road, Testville', '555 0100 100', '8 AM - 8 PM',
        'lab@localhost', '', '127.0.0.1', 2525, 'no',
        '', '', '127.0.0.1', 'laboratory', 'YOUR_DB_PASSWORD', 'weblab_db', '1', '', '1', '1',
        0, 'no', 0);

INSERT INTO login (User, Password, Mode, UserName, Designation, Department)
VALUES ('admin', 'admin', '1', 'Administrator', 'Lab Technician', 'Laboratory');

INSERT INTO settings (Item, Value) VALUES
('Bill Printer', 'PDF'), ('Report Printer', 'PDF'), ('Barcode Printer', 'PDF'),
('PanelPosition', 'left'), ('PanelWidth', '0'),
('BackupProgram', 'mariadb-dump'), ('BackupFolder', 'backup'),
('EntryStart', 'name'), ('Screen Lock Interval', '3'),
('AutoRecieve', 'yes'), ('PrintLock', 'no'), ('OldBillEdit', '24'),
('AbnormalAlert', 'yes'), ('ShowLabDetails', 'yes'), ('EnableCulture', 'yes'), ('ShowMethods', 'yes'),
('PrintBothNotes', 'no'), ('FinalNotes', 'Results relate only to the sample tested.'), ('PageNotes', ''),
('NeverEditApproved', 'no'), ('ShowGroupHeading', 'yes'), ('AutoPrintBill', 'no'),
('CBCPort', 'COM1'), ('AutoCBC', 'no'), ('CBCBaudRate', '9600'),
('ShowIPOP', 'no'), ('RSBYDiscount', '0'), ('PrintTestRequest', 'no'),
('ReportFontName', 'DejaVu Sans'), ('ReportFontSize', '10'),
('BarcodePrinting', 'yes'), ('DuplicateBill', 'no'), ('BarcodeType', 'code128'),
('ResultStyle', 'Normal'), ('NewReport', 'no'),
('AutoSaveDoctors', 'yes'), ('AutoSaveLocations', 'yes'), ('AutoBoldAbnormal', 'yes'), ('ResultAlign', 'left'),
('TopMargin', '180'), ('BottomMargin', '80'), ('PDFTopMargin', '130'), ('PDFBottomMargin', '60'),
('AutoSendSMS', 'no'), ('SMSUserName', 'lab'), ('SMSPassword', 'lab'), ('SMSSenderID', 'EASYLB'),
('SMSUpload', 'no'), ('PDFSMSFolder', 'lab01'),
('PrinterType', 'laser'), ('BillLandScape', 'false'), ('PrintTechInBill', 'yes'), ('GroupHeading', 'bold'),
('BillPaperSize', 'a5'), ('PatientPhoneNumber', 'alert'), ('PatientLocation', 'alert'), ('ReferredBy', 'no'),
('BillDiscount', 'restrict'), ('DiscountRoundOff', 'no'), ('PatientSearch', 'complete'),
('PrintTechDetails', 'endofpage'), ('PrintSignature', 'yes'),
('LeftSign', 'approved'), ('RightSign', 'nil'), ('MidSign', 'nil'),
('BillHeader', 'yes'), ('BillFooter', 'no'), ('PrescriptionHeader', 'yes'), ('PrescriptionFooter', 'no'),
('BillTopMargin', '120'), ('BillBottomMargin', '60'), ('BillLeftMargin', '20'),
('ReportLeftMargin', '20'), ('PDFLeftMargin', '0'),
('SectionPrintCenter', 'yes'), ('PageNumPrint', 'yes'), ('TestGap', '20'), ('PDFTestGap', '15'),
('EndOfReport', 'bold'),
('TestPosition', '40'), ('ValuePosition', '330'), ('UnitPosition', '460'), ('NormalPosition', '580'),
('SectionPosition', '0'),
('PDFTestPosition', '30'), ('PDFValuePosition', '250'), ('PDFUnitPosition', '350'), ('PDFNormalPosition', '430'),
('PDFSectionPosition', '0'),
('PDFFolder', 'desktop'),
('TestHeading', 'TEST'), ('ValueHeading', 'RESULT'), ('UnitHeading', 'UNIT'), ('NormalHeading', 'NORMAL RANGE'),
('HideReportTime', 'no'), ('HideApproveTime', 'no'),
('RefBy', 'Ref. By'), ('PidNo', 'Patient ID'),
('PrintTechBold', 'no'), ('LockAccounts', 'no'), ('PdfBackup', 'no'), ('AbnormalPrint', 'bold'),
('Clinic', 'yes'), ('DoubleRates', 'no'),
('EmailBody', 'Please see the attached Test Report.'), ('LockEmail', 'no'),
('BillNo', 'Bill No'), ('AgeSex', 'Age/Sex'), ('Phone', 'Phone'), ('SIDNo', 'SID No'),
('Total', 'Total'), ('Discount', 'Discount'), ('GTotal', 'Grand Total'), ('Advance', 'Paid'),
('SampleDate', 'Sample Date'), ('ReportDate', 'Report Date'), ('PName', 'Name'), ('TestName', 'Test Name'),
('Balance', 'Balance'), ('Amount', 'Amount'),
('LocationInReport', 'Yes'), ('BarcodeInReport', 'No'), ('PLocation', 'Location'), ('PBarcode', 'Barcode'),
('UploadURL', 'http://127.0.0.1:8081/'), ('SMSGateway', 'http://127.0.0.1:8082/');

-- Lab masters. Tech calculation: 138 = 417 / 238 (tech.ResultEntry.vb BtnCalc), HAEMOGLOBIN is read from the CBC analyser.
INSERT INTO testdetails (TestID, TestCode, Name, Section, Rate, MRate, Unit, `Range`, Methord, LowValue, HighValue, `Order`) VALUES
(1, 'HGB', 'HAEMOGLOBIN', 'HAEMATOLOGY', 150.00, 200.00, 'g/dL', '12.0 - 16.0', 'Colorimetric', '12', '16', 1),
(2, 'UCS', 'URINE CULTURE', 'MICROBIOLOGY', 500.00, 600.00, '', '', 'Culture', '', '', 2),
(238, 'HDL', 'HDL CHOLESTEROL', 'BIOCHEMISTRY', 200.00, 250.00, 'mg/dL', '40 - 60', 'Enzymatic', '40', '60', 4),
(417, 'CHOL', 'TOTAL CHOLESTEROL', 'BIOCHEMISTRY', 150.00, 200.00, 'mg/dL', '< 200', 'Enzymatic', '', '200', 3),
(138, 'TCHDL', 'TC / HDL RATIO', 'BIOCHEMISTRY', 0.00, 0.00, '', '< 5.0', 'Calculated', '', '5', 5);

INSERT INTO testgroup (ID, GroupCode, GroupName, Section, Rate, MRate, Tests) VALUES
(1, 'CBC', 'CBC', 'HAEMATOLOGY', 300.00, 400.00, '1');

INSERT INTO defaultvalues (Test, Section, Value, `Default`) VALUES ('URINE CULTURE', 'MICROBIOLOGY', 'No growth after 48 hours', 'yes');
INSERT INTO sptests (TestID, Type) VALUES ('2', '1');
INSERT INTO antibiotics (TestName, `Order`) VALUES ('AMIKACIN', 1);

INSERT INTO doctors (Name, Email, Phone) VALUES ('DR. A KUMAR', 'doctor@localhost', '5550100300');
INSERT INTO locations (Name) VALUES ('TESTVILLE');
INSERT INTO executives (Name) VALUES ('FRONT OFFICE');

INSERT INTO labs (Name, Agent, Email) VALUES ('CITY REFERENCE LAB', 'CITY AGENT', 'citylab@localhost');
INSERT INTO discounts (Doctor, TestName, Rate, TestCode) VALUES ('CITY REFERENCE LAB', 'TOTAL CHOLESTEROL', 120.00, '417');

-- Clinic masters.
INSERT INTO clinicitems (Name, Descriptions, Rate, Section) VALUES ('CONSULTATION', 'Doctor consultation', 300.00, 'OP');
INSERT INTO cdoctors (Name, Fees, VDays, Timing, Room, FCDays, Department, Degree, RegNo)
VALUES ('DR. B MENON', 300.00, 'MON-SAT', '10 AM - 1 PM', 'ROOM 1', 7, 'GENERAL MEDICINE', 'MBBS, MD', 'REG 1001');

-- The outsourcing lab database: the same lab.
USE labsoft_out;
INSERT INTO labs (Name, Agent, Email) VALUES ('CITY REFERENCE LAB', 'CITY AGENT', 'citylab@localhost');
INSERT INTO login (User, Password, Mode, UserName, Designation, Department)
VALUES ('citylab', 'citylab', '1', 'City Lab Technician', 'Lab Technician', 'Laboratory');

-- The CBC analyser value for the first bill number (100001), read by tech BtnCBC through GetCBCValues.
USE h360;
INSERT INTO sample (id, sid) VALUES (1, '100001');
INSERT INTO tests (Sid, TestName, Value) VALUES (1, 'HGB ', '13.5');
