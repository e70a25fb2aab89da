' Loads the main form's settings at start-up and fills its day list. The server address and port
' come from an ini file, or on first run from prompts whose answers are then saved. From them the
' MySQL connections are built, the Item/Value rows of the client's Settings table are copied into
' form fields, and the Client row supplies lab, email and web-database details. Those fields then
' decide which menus are shown or enabled, and DGW1 is filled with the bills dated on Calendar1's
' selected day. Every step shares the form's Query, read and cn fields over one open connection,
' so each reader is closed before the next command runs, and Settings must be read before Client
' because the default email text depends on it.
Imports System.Data.OleDb
Imports System.Threading
Imports MySql.Data.MySqlClient
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Web.HttpUtility
Imports System.Web

Partial Public Class mdiform
    Inherits Form

    ''' <summary>
    ''' Works in three stages over one open connection: Settings rows, then Client rows, then the
    ''' day's bills. After a connection error it either ends the program or, on Retry, calls itself
    ''' again from the top.
    ''' </summary>
    Sub LoadSettings()

        ' Stored in lower case, like most flags below, so any code comparing CBCSecurity with
        ' lower-case text treats "Yes" and "YES" the same.
        CBCSecurity = My.Settings.CBCSecurity.ToLower
        ' An existing ini file means a silent start. Each ReadIni call passes a default as its
        ' last argument (localhost, no, 3306), so the values stay usable even when the file holds
        ' no such key.
        If System.IO.File.Exists(iniFile) = True Then
            IPAddress = ReadIni(iniFile, "ServerDetails", "IPAddress", "localhost")
            ListenCBC = ReadIni(iniFile, "CBCSettings", "ListenCBC", "no")
            MySQLPort = ReadIni(iniFile, "ServerDetails", "MySQLPort", "3306")
            ' Only the text "no", in any case, unchecks the listen item; "yes", "off" or an empty
            ' value all leave it checked.
            If ListenCBC.ToLower = "no" Then
                CBCLISTENToolStripMenuItem.Checked = False
            Else
                CBCLISTENToolStripMenuItem.Checked = True
            End If

        Else
            ' First run: the answers are written to the ini file below, so later starts skip these
            ' prompts. InputBox returns an empty string when Cancel is pressed, and that empty
            ' value is what gets saved and used for the connection.
            IPAddress = InputBox("Please Enter the Server Name or IP Address", "Please Enter the Server Name or IP Address", "LOCALHOST")
            MySQLPort = InputBox("Please Enter the Server PortNumber", "Please Enter the Server Port Number", "3306")
            ListenCBC = "no"
            writeIni(iniFile, "ServerDetails", "IPAddress", IPAddress)
            writeIni(iniFile, "ServerDetails", "MySQLPort", MySQLPort)
            ' ClientID is saved as it stands at this point. It also names the MySQL schema in
            ' every query this method runs.
            writeIni(iniFile, "ServerDetails", "ClientID", ClientID)
            writeIni(iniFile, "CBCSettings", "ListenCBC", ListenCBC)
            ' ListenCBC was set to "no" just above, so on first run this always unchecks the
            ' listen item.
            If ListenCBC.ToLower = "no" Then
                CBCLISTENToolStripMenuItem.Checked = False
            Else
                CBCLISTENToolStripMenuItem.Checked = True
            End If
        End If
        ' None of these connection strings names a database, so each query below qualifies its
        ' table with the ClientID schema; ClientID "lab1", for example, reads `lab1`.`Settings`.
        ' Only cn is opened in this method; cn1 and CBCcn are built here but not opened.
        cn = New MySqlConnection("server=" & IPAddress & ";Port=" & MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;")
        cn1 = New MySqlConnection("server=" & IPAddress & ";Port=" & MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
        ' CnWeb, the web database's connection, is built from the Client row once it is read below.

        CBCcn = New MySqlConnection("server=" & IPAddress & ";Port=" & MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
        ' Query, read and the raw array are not declared in this method, so they keep their last
        ' values after it returns and are overwritten by each stage here.
        Query = "SELECT * FROM `" & ClientID & "`.`Settings` ;"
        ' Set only when the user picks Retry after a database error. It is checked after Finally,
        ' so the retry starts only once this connection has been disposed.
        Dim RetryLoad As Boolean = False
        Try
            ' If the server cannot be reached or rejects the login, Open raises a MySqlException
            ' and control jumps to the Catch block before any setting is read.
            cn.Open()
            Dim cmd As MySqlCommand
            cmd = New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            ' Each Settings row is one setting. Rows whose Value is NULL are skipped, and a
            ' setting with no row keeps whatever its field already held, so a repeated call does
            ' not reset it.
            If read.HasRows Then
                Do While read.Read()
                    If Not IsDBNull(read("Value")) Then
                        ' Item is trimmed and compared with each name in turn. The first match
                        ' assigns its field and the rest of the chain is skipped, and an Item that
                        ' matches no name is ignored. If two rows share an Item, the later row
                        ' wins.
                        If Trim(read("Item")) = "Barcode Printer" Then
                            BcodePrinter = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "PanelPosition" Then

                            ' Any value other than "left", in any case, docks the panel on the
                            ' right, including a blank or misspelt value.
                            If Trim(read("Value")).ToLower = "left" Then
                                Panel1.Dock = DockStyle.Left
                            Else
                                Panel1.Dock = DockStyle.Right
                            End If

                        ElseIf Trim(read("Item")) = "BackupProgram" Then
                            BkupCmd = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "BackupFolder" Then
                            BkupFolder = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "EntryStart" Then
                            CusStart = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "Screen Lock Interval" Then
                            ' Minutes are scaled by 60000 ms, so a value of 3 gives 180000 ms
                            ' (three minutes). A value of 0 or less makes Timer.Interval raise
                            ' ArgumentOutOfRangeException. That exception is not a MySqlException,
                            ' so it leaves this method after the Finally block runs.
                            Timer1.Interval = Trim(read("Value")) * 60000
                        ElseIf Trim(read("Item")) = "AutoRecieve" Then
                            AutoRecieve = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "PrintLock" Then
                            PrintLock = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "OldBillEdit" Then
                            OldBillEditHours = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "Bill Printer" Then
                            BillPrinter = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "Report Printer" Then
                            ReportPrinter = Trim(read("Value"))

                        ElseIf Trim(read("Item")) = "AbnormalAlert" Then
                            AbnormalAlert = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "ShowLabDetails" Then
                            ' Flags like this one are trimmed and lower-cased, so a stored "Yes"
                            ' or " YES " becomes "yes" in the field, and comparisons such as
                            ' Clinic = "yes" below depend on that.
                            ShowLAB = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "EnableCulture" Then
                            EnableCulture = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ShowMethods" Then
                            ShowMethods = Trim(read("Value")).ToLower

                        ElseIf Trim(read("Item")) = "PrintBothNotes" Then
                            PrintBothNotes = Trim(read("Value")).ToLower

                        ElseIf Trim(read("Item")) = "FinalNotes" Then
                            ' FinalNotes is taken without Trim, so leading and trailing spaces and
                            ' line breaks in the stored notes are kept. PageNotes, just below, is
                            ' trimmed.
                            FinalNotes = (read("Value"))
                        ElseIf Trim(read("Item")) = "PageNotes" Then
                            PageNotes = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "NeverEditApproved" Then
                            NeverEdit = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ShowGroupHeading" Then
                            ShowHeading = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "AutoPrintBill" Then
                            AutoPrint = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "CBCPort" Then
                            PortCBC = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "AutoCBC" Then
                            AutoCBC = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "CBCBaudRate" Then
                            BaudCBC = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ShowIPOP" Then
                            showIpOp = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "RSBYDiscount" Then
                            RSBYDiscount = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PrintTestRequest" Then
                            PrintTestRequest = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ReportFontName" Then
                            rptFontname = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ReportFontSize" Then
                            ' Val reads the leading number and stops at the first other character,
                            ' so "10.5" gives 10.5, "12pt" gives 12 and a value with no leading
                            ' digits gives 0.
                            rptFontsize = Val(Trim(read("Value")))
                        ElseIf Trim(read("Item")) = "BarcodePrinting" Then
                            BarcodePrinting = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "DuplicateBill" Then
                            DuplicateBill = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BarcodeType" Then
                            BarcodeType = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "ResultStyle" Then
                            ResultStyle = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "NewReport" Then
                            NewReport = Trim(read("Value")).ToLower()
                        ElseIf Trim(read("Item")) = "AutoSaveDoctors" Then
                            AutoSaveDoctors = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "AutoSaveLocations" Then
                            AutoSaveLocations = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "AutoBoldAbnormal" Then
                            AutoBoldAbnormal = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ResultAlign" Then
                            ResultAlign = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "TopMargin" Then
                            TopMargin = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BottomMargin" Then
                            BottomMargin = Trim(read("Value")).ToLower

                        ElseIf Trim(read("Item")) = "PDFTopMargin" Then
                            PDFTopMargin = Trim(read("Value")).ToLower

                        ElseIf Trim(read("Item")) = "PDFBottomMargin" Then
                            PDFBottomMargin = Trim(read("Value")).ToLower

                        ElseIf Trim(read("Item")) = "AutoSendSMS" Then
                            AutoSendSMS = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PanelWidth" Then
                            ' PanelWidth is compared with the number 0, so the stored text must be
                            ' numeric. A stored 0 sizes the panel to Calendar1's width; any other
                            ' number becomes the panel width in pixels, so "250" gives 250.
                            PanelWidth = Trim(read("Value")).ToLower
                            If PanelWidth = 0 Then
                                Panel1.Width = Calendar1.Width
                            Else
                                Panel1.Width = PanelWidth
                            End If
                        ElseIf Trim(read("Item")) = "SMSUserName" Then
                            ' The SMS credentials, sender and gateway keep their case; only Trim
                            ' is applied to them.
                            SMSUserID = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "SMSPassword" Then
                            SMSPassword = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "SMSSenderID" Then
                            SMSSenderID = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "SMSUpload" Then
                            SMSUpload = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFSMSFolder" Then
                            SMSPDFFOLDER = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "UploadURL" Then
                            UploadURL = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "SMSGateway" Then
                            SMSGateway = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "PrinterType" Then
                            PrinterType = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillLandScape" Then
                            BillLandScape = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PrintTechInBill" Then
                            PrintTechInBill = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "GroupHeading" Then
                            GroupHeading = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillPaperSize" Then
                            BillPaperSize = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PatientPhoneNumber" Then
                            PatientPhoneNumber = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PatientLocation" Then
                            PatientLocation = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ReferredBy" Then
                            ReferredBy = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillDiscount" Then
                            BillDiscount = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "DiscountRoundOff" Then
                            DiscountRoundOff = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PatientSearch" Then
                            PatientSearch = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PrintTechDetails" Then
                            PrintTechDetails = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PrintSignature" Then
                            PrintSignature = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "LeftSign" Then
                            LeftSign = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "RightSign" Then
                            RightSign = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "MidSign" Then
                            MidSign = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillHeader" Then
                            BillHeader = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillFooter" Then
                            BillFooter = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PrescriptionHeader" Then
                            PrescriptionHeader = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PrescriptionFooter" Then
                            PrescriptionFooter = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillTopMargin" Then
                            BillTopMargin = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillBottomMargin" Then
                            BillBottomMargin = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "BillLeftMargin" Then
                            BillLeftMargin = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ReportLeftMargin" Then
                            ReportLeftMargin = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFLeftMargin" Then
                            PDFLeftMargin = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "SectionPrintCenter" Then
                            SectionPrintCenter = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PageNumPrint" Then
                            PageNumPrint = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "TestGap" Then
                            TestGap = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFTestGap" Then
                            PDFTestGap = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "EndOfReport" Then
                            EndOfReport = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "TestPosition" Then
                            TestPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "ValuePosition" Then
                            ValuePosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "UnitPosition" Then
                            UnitPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "NormalPosition" Then
                            NormalPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "SectionPosition" Then
                            SectionPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFTestPosition" Then
                            PDFTestPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFValuePosition" Then
                            PDFValuePosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFUnitPosition" Then
                            PDFUnitPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFNormalPosition" Then
                            PDFNormalPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFSectionPosition" Then
                            PDFSectionPosition = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PDFFolder" Then
                            PDFFolder = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "TestHeading" Then
                            ' The four column headings keep their case as stored; only Trim is
                            ' applied, unlike the position and margin values around them.
                            TestHeading = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "ValueHeading" Then
                            ValueHeading = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "UnitHeading" Then
                            UnitHeading = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "NormalHeading" Then
                            NormalHeading = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "HideReportTime" Then
                            HideReportTime = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "HideApproveTime" Then
                            HideApproveTime = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "RefBy" Then
                            RefBy = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "PidNo" Then
                            PidNo = Trim(read("Value"))
                        ElseIf Trim(read("Item")) = "PrintTechBold" Then
                            PrintTechBold = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "LockAccounts" Then
                            LockAccounts = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "PdfBackup" Then
                            PdfBackup = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "AbnormalPrint" Then
                            AbnormalPrint = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "Clinic" Then
                            Clinic = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "DoubleRates" Then
                            DoubleRates = Trim(read("Value")).ToLower
                        ElseIf Trim(read("Item")) = "EmailBody" Then
                            EmailBody = (read("Value"))
                        ElseIf Trim(read("Item")) = "LockEmail" Then
                            ' LockEmail is lower-cased but not trimmed, so a stored "yes " stays
                            ' "yes " and does not equal "yes".
                            LockEmail = read("Value").ToLower
                        ElseIf Trim(read("Item")) = "BillNo" Then
                            ' From here to the end of the chain, each value is stored exactly as
                            ' read, with no Trim and its case kept.
                            BillNo = (read("Value"))
                        ElseIf Trim(read("Item")) = "AgeSex" Then
                            AgeSex = (read("Value"))
                        ElseIf Trim(read("Item")) = "Phone" Then
                            Phone = (read("Value"))
                        ElseIf Trim(read("Item")) = "SIDNo" Then
                            SIDNo = (read("Value"))
                        ElseIf Trim(read("Item")) = "Total" Then
                            Total = (read("Value"))
                        ElseIf Trim(read("Item")) = "Discount" Then
                            Discount = (read("Value"))
                        ElseIf Trim(read("Item")) = "GTotal" Then
                            GTotal = (read("Value"))
                        ElseIf Trim(read("Item")) = "Advance" Then
                            Advance = (read("Value"))
                        ElseIf Trim(read("Item")) = "SampleDate" Then
                            SampleDate = (read("Value"))
                        ElseIf Trim(read("Item")) = "ReportDate" Then
                            ReportDate = (read("Value"))
                        ElseIf Trim(read("Item")) = "PName" Then
                            PName = (read("Value"))
                        ElseIf Trim(read("Item")) = "TestName" Then
                            TestName = (read("Value"))
                        ElseIf Trim(read("Item")) = "Balance" Then
                            Balance = (read("Value"))
                        ElseIf Trim(read("Item")) = "Amount" Then
                            Amount = (read("Value"))
                        ElseIf Trim(read("Item")) = "LocationInReport" Then
                            LocationInReport = (read("Value"))
                        ElseIf Trim(read("Item")) = "BarcodeInReport" Then
                            BarcodeInReport = (read("Value"))
                        ElseIf Trim(read("Item")) = "PLocation" Then
                            PLocation = (read("Value"))
                        ElseIf Trim(read("Item")) = "PBarcode" Then
                            PBarcode = (read("Value"))

                        End If


                    End If

                Loop
            End If

            ' A connection can have only one open data reader at a time, so the Settings reader
            ' must be closed before the Client command runs. The same applies before the day-view
            ' query below.
            read.Close()
            Query = "SELECT * FROM `" & ClientID & "`.`Client` ;"
            cmd = New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            If read.HasRows Then
                ' Every Client row is read, and each overwrites the same fields, so with several
                ' rows the values of the last one remain. Columns read here without an IsDBNull
                ' check must hold a value, because Trim on a DBNull raises InvalidCastException,
                ' which the MySqlException handler does not catch.
                While read.Read()
                    Clients = Trim(read("Clients"))
                    Validity = (read("Validity"))
                    Features = Trim(read("Features"))

                    WebUid = Trim(read("UserID"))
                    WebPwd = Trim(read("Password"))
                    WebDB = Trim(read("DB"))
                    WebServer = Trim(read("Server"))
                    LicExpired = Trim(read("Expired"))
                    Reminder = Trim(read("Reminder"))
                    CBCIntegration = Trim(read("CBCIntegration")).ToLower
                    Distributor = read("Dist")

                    ' The images change only when Dist differs from the value saved in
                    ' My.Settings. The new value is saved first, so later starts with the same
                    ' Dist skip this block. A value outside 0 to 3 is saved but changes no image.
                    If My.Settings.Distributor <> Distributor Then
                        My.Settings.Distributor = Distributor
                        My.Settings.Save()
                        If Distributor = 0 Then
                            LoginPanel.BackgroundImage = My.Resources.el_splash
                            licNotice.BackgroundImage = My.Resources.licenseExpired

                        ElseIf Distributor = 1 Then
                            LoginPanel.BackgroundImage = My.Resources.el_splash
                            licNotice.BackgroundImage = My.Resources.licenseExpired_eng
                        ElseIf Distributor = 2 Then
                            LoginPanel.BackgroundImage = My.Resources.galbetia_splash
                            licNotice.BackgroundImage = My.Resources.licenseExpired


                        ElseIf Distributor = 3 Then
                            LoginPanel.BackgroundImage = My.Resources.el_splash
                            licNotice.BackgroundImage = My.Resources.licenseExpiredHari
                        End If
                    End If

                    ' Email, EmailPassword, Timing and Phone may be NULL and then become empty
                    ' strings.
                    If Not IsDBNull(read("Email")) Then
                        FromEmail = Trim(read("Email"))
                    Else
                        FromEmail = ""
                    End If
                    If Not IsDBNull(read("EmailPassword")) Then
                        EmailPassword = Trim(read("EmailPassword"))
                    Else
                        EmailPassword = ""
                    End If


                    EmailServer = Trim(read("EmailServer"))
                    SmsString1 = Trim(read("SMSString1"))
                    SmsString2 = Trim(read("SMSString2"))
                    SMTPPort = Trim(read("SMTPPort"))

                    ' SSLEnabled is lower-cased like the Settings flags, so a stored "True"
                    ' becomes "true".
                    SSLEnabled = Trim(read("SSLEnabled")).ToLower
                    LabName = Trim(read("NAME"))
                    LabAddress = Trim(read("Address"))
                    If Not IsDBNull(read("Timing")) Then
                        LabTime = Trim(read("Timing"))
                    Else
                        LabTime = ""
                    End If

                    If Not IsDBNull(read("Phone")) Then
                        LabTel = Trim(read("Phone"))
                    Else
                        LabTel = ""
                    End If

                    ' EmailBody comes from the Settings rows read first, so this default applies
                    ' only when Settings had no EmailBody row or a blank one. With several Client
                    ' rows, the first row's LabName fixes the text, because EmailBody is no longer
                    ' blank after that.
                    If Trim(EmailBody) = "" Then
                        EmailBody = "Please see the attached Test Report from " & LabName
                    End If


                End While
            End If
            ' The web database is named by the Client row (Server, UserID, Password, DB); its port
            ' is the same ini value as the local server's.
            CnWeb = New MySqlConnection("server=" & WebServer & ";Port=" & MySQLPort & ";user id=" & WebUid & ";password=" & WebPwd & ";database=" & WebDB)
            ' Features is compared as the text "1", "2" or "3". Each value sets the same group of
            ' menu items, except UserAdmin, which only "1" hides; any other value leaves every
            ' item in its designer state. For example, "2" keeps tlsAcc and the activity logs
            ' disabled but enables locations, doctors, screen lock, customers and reports, while
            ' "3" enables them all. The CBC listen item is hidden in all three cases.
            If Features = "1" Then
                tlsAcc.Enabled = False
                UserAdmin.Visible = False
                CBCLISTENToolStripMenuItem.Visible = False
                ActivityLogsToolStripMenuItem.Enabled = False

                Locations.Enabled = False
                DoctorsList.Enabled = False

                LockScreen1.Enabled = False
                TlsCustomer.Visible = True
                TlsCustomer.Enabled = False
                tlsReport.Enabled = False

            ElseIf Features = "2" Then
                tlsAcc.Enabled = False
                CBCLISTENToolStripMenuItem.Visible = False
                ActivityLogsToolStripMenuItem.Enabled = False

                Locations.Enabled = True
                DoctorsList.Enabled = True
                LockScreen1.Enabled = True
                TlsCustomer.Visible = True
                TlsCustomer.Enabled = True
                tlsReport.Enabled = True

            ElseIf Features = "3" Then
                tlsAcc.Enabled = True
                CBCLISTENToolStripMenuItem.Visible = False
                ActivityLogsToolStripMenuItem.Enabled = True

                Locations.Enabled = True
                DoctorsList.Enabled = True
                LockScreen1.Enabled = True
                TlsCustomer.Visible = True
                TlsCustomer.Enabled = True
                tlsReport.Enabled = True
            End If

            ' Clinic picks one of three layouts. "yes" shows the lab and clinic items side by side
            ' with LABTooltem highlighted; "clinic only" hides the lab editing and export items
            ' and both switch buttons; any other value shows the lab items and hides the clinic
            ' menu.
            If Clinic = "yes" Then
                ClinicToolStripMenuItem.Visible = True
                LABTooltem.BackColor = Color.DeepSkyBlue
                CLINICToolItem.BackColor = Color.Lavender
                LABTooltem.Visible = True
                CLINICToolItem.Visible = True
                dtRpt.Visible = True
                TestEdit.Visible = True
                TestGroupEditer.Visible = True
                TestEdit.Visible = True
                TestGroupEditer.Visible = True
                EditDefaultValuesToolStripMenuItem.Visible = True
                tlsSpecialTests.Visible = True
                Antibiotics.Visible = True
                EXPORTPRICELISTToolStripMenuItem.Visible = True
                EXPORTCUSTOMERDATAToolStripMenuItem.Visible = True
                tlsAcc.Visible = True
            ElseIf Clinic = "clinic only" Then
                ClinicToolStripMenuItem.Visible = True
                dtRpt.Visible = False
                TestEdit.Visible = False
                TestGroupEditer.Visible = False
                EditDefaultValuesToolStripMenuItem.Visible = False
                tlsSpecialTests.Visible = False
                Antibiotics.Visible = False
                EXPORTPRICELISTToolStripMenuItem.Visible = False
                EXPORTCUSTOMERDATAToolStripMenuItem.Visible = False
                tlsAcc.Visible = False
                LABTooltem.Visible = False
                CLINICToolItem.Visible = False
            Else
                ClinicToolStripMenuItem.Visible = False
                LABTooltem.Visible = False
                CLINICToolItem.Visible = False
                dtRpt.Visible = True
                TestEdit.Visible = True
                TestGroupEditer.Visible = True
                TestEdit.Visible = True
                TestGroupEditer.Visible = True
                EditDefaultValuesToolStripMenuItem.Visible = True
                tlsSpecialTests.Visible = True
                Antibiotics.Visible = True
                EXPORTPRICELISTToolStripMenuItem.Visible = True
                EXPORTCUSTOMERDATAToolStripMenuItem.Visible = True
                tlsAcc.Visible = True

            End If

            ' This runs after the Clinic block, so it can hide the culture items even when that
            ' block has just made them visible. Moved above it, this step would be undone by the
            ' Clinic block.
            If EnableCulture = "no" Then
                tlsSpecialTests.Visible = False
                Antibiotics.Visible = False
            End If

            ' The same Clinic value chooses the day-view source: clinic_dayview for "clinic only",
            ' and DayView otherwise. Both branches fill DGW1 by identical rules.
            If Clinic = "clinic only" Then
                read.Close()
                ' Only rows whose date, formatted by MySQL as %d-%b-%Y, equals the calendar date
                ' formatted as dd-MMM-yyyy are returned. The calendar date uses the invariant
                ' culture so its English month names match MySQL's. %h is the 12-hour clock
                ' with no AM/PM, so 14:30 shows as 02:30.
                Query = "SELECT  BillNo, Name,Age,Status, date_format(`Date`,_utf8'%h:%i') as Time FROM `" & ClientID & "`.`clinic_dayview` where  date_format(`Date`, _utf8'%d-%b-%Y')='" & Calendar1.SelectionRange.Start.Date.ToString("dd-MMM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' "
                cmd = New MySqlCommand(Query, cn)
                read = cmd.ExecuteReader
                ' The grid is cleared even when the query returns nothing, so a day with no bills
                ' leaves the grid empty.
                DGW1.Rows.Clear()
                If read.HasRows Then
                    Dim Remark As String

                    While read.Read()
                        ' STATUS is read as text, and rows whose status is "-1" are left out of
                        ' the grid entirely.
                        Remark = read("STATUS")

                        If Not Remark = "-1" Then
                            ' The array order fixes the grid columns (0 BillNo, 1 Name, 2 Age, 3
                            ' Time), and the colour rules below address cells 0 and 1 by index.
                            raw = {read("BillNo"), read("NAME"), read("Age"), read("Time")}
                            DGW1.Rows.Add(CType(raw, Object()))
                            ' The bill number cell turns green for statuses 1, 5, 6, 7 and 9 and
                            ' red for any other status, for example "6a" or "2".
                            If Remark = "1" Or Remark = "5" Or Remark = "6" Or Remark = "7" Or Remark = "9" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(0).Style.ForeColor = Color.Green
                            Else
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(0).Style.ForeColor = Color.Red
                            End If
                            ' The name cell is red for 5 and 2, green for 6, 6a, 7 and 3, and red
                            ' otherwise. Status "5", for example, gives a green bill number with a
                            ' red name.
                            If Remark = "5" Or Remark = "2" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Red
                            ElseIf Remark = "6" Or Remark = "6a" Or Remark = "7" Or Remark = "3" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Green

                            Else
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Red

                            End If
                            ' Status 9 overrides the name colour set above, turning it green, and
                            ' shades the whole row light blue; every other row gets a white
                            ' background.
                            If Remark = "9" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Green
                                DGW1.Rows(DGW1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightBlue
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(0).Style.ForeColor = Color.Green
                            Else
                                DGW1.Rows(DGW1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.White

                            End If
                        End If
                    End While
                    ' The count excludes the skipped "-1" rows. When the query returns no rows,
                    ' the label keeps its previous text.
                    LblStatus.Text = DGW1.Rows.Count
                End If
            Else
                read.Close()
                ' DayView serves every Clinic value other than "clinic only", including "yes". The
                ' date filter and the 12-hour time format match the clinic query above.
                Query = "SELECT  BillNo, Name,Age,Status, date_format(`Date`,_utf8'%h:%i') as Time FROM `" & ClientID & "`.`DayView` where  date_format(`Date`, _utf8'%d-%b-%Y')='" & Calendar1.SelectionRange.Start.Date.ToString("dd-MMM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "' "
                cmd = New MySqlCommand(Query, cn)
                read = cmd.ExecuteReader
                DGW1.Rows.Clear()
                If read.HasRows Then
                    Dim Remark As String

                    While read.Read()
                        Remark = read("STATUS")

                        If Not Remark = "-1" Then
                            raw = {read("BillNo"), read("NAME"), read("Age"), read("Time")}
                            DGW1.Rows.Add(CType(raw, Object()))
                            ' The colour rules repeat the clinic branch case for case, so a status
                            ' shows the same colours in either view.
                            If Remark = "1" Or Remark = "5" Or Remark = "6" Or Remark = "7" Or Remark = "9" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(0).Style.ForeColor = Color.Green
                            Else
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(0).Style.ForeColor = Color.Red
                            End If
                            If Remark = "5" Or Remark = "2" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Red
                            ElseIf Remark = "6" Or Remark = "6a" Or Remark = "7" Or Remark = "3" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Green

                            Else
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Red

                            End If
                            If Remark = "9" Then
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(1).Style.ForeColor = Color.Green
                                DGW1.Rows(DGW1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightBlue
                                DGW1.Rows(DGW1.Rows.Count - 1).Cells(0).Style.ForeColor = Color.Green
                            Else
                                DGW1.Rows(DGW1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.White

                            End If
                        End If
                    End While
                    LblStatus.Text = DGW1.Rows.Count
                End If
            End If

            ' Closed here only on success; Finally disposes the connection in every case.
            cn.Close()

        Catch myerror As MySqlException

            ' Error number 1042 is handled apart from every other MySqlException. DlgDB opens
            ' showing the current IPAddress; after it closes, whatever IPAddress and MySQLPort
            ' then hold is written to the ini file if both are non-empty, and the program ends so
            ' the next start reads the saved values.
            If myerror.Number = 1042 Then
                DlgDB.TxtIP.Text = IPAddress
                DlgDB.ShowDialog()
                If IPAddress <> "" And MySQLPort <> "" Then
                    writeIni(iniFile, "ServerDetails", "IPAddress", IPAddress)

                    writeIni(iniFile, "ServerDetails", "MySQLPort", MySQLPort)
                End If

                ' End stops the application at once, so the code after the Try block does not run
                ' for this error.
                MsgBox("Please open the Software again")
                End
            Else
                ' For other database errors the message is shown. Retry runs this method again
                ' once this connection is released; Cancel carries on with only the settings read
                ' before the error.
                RetryLoad = (MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning) = DialogResult.Retry)
            End If
        Finally
            ' Runs on success and on a caught error, and also before any other exception leaves
            ' the method, so the connection is released before a retry builds a new one at the top
            ' of the method.
            cn.Dispose()
        End Try
        ' The retry is a recursive call that repeats the whole load, ini reading included. Return
        ' skips the ClearSelection below because the nested call reaches it itself. Each Retry
        ' adds one more nested call until a load succeeds or Cancel is chosen.
        If RetryLoad Then
            LoadSettings()
            Return
        End If

        ' Reached after success or after Cancel, so the grid is left with no row selected, whether
        ' it was refilled or left as it was.
        DGW1.ClearSelection()

    End Sub


End Class
