' Works out which license tier the add-in runs at, and keeps the answer for 60 seconds.
' LicenseLevel first reads the organization, serial and install date from the machine registry and
' tries the serial against a chain of CDkey checks, each with its own modulus and seed. If that
' fails, it reads a License.ini beside the executing assembly and repeats the chain on that data.
' Every exit path stores the level and the time in the module fields, so a silent call within 60
' seconds returns the stored level without re-reading anything. RemoveFileName supplies the folder
' used to find License.ini.
Option Strict Off
Option Explicit On
Module Common_Functions
	Private Const bIsBeta As Boolean = False
	Private Const lBetaLevel As Short = 3    '0=Inactive Beta 1=ToCs, 2=Series and ToCs, 3=Full SelriNex Layout Manager
	Private Const dBetaExpiration As Date = #6/15/2010#
	''' <summary>
	''' Time of the last finished check; its default Date value is older than any cache window, so
	''' the first call always does the full check.
	''' </summary>
	Private m_dLicenseChecked As Date
	''' <summary>
	''' Level found by that check, returned unchanged by the cache path in LicenseLevel.
	''' </summary>
	Private m_lLicenseLevel As FENDEVEXLicense
	
	''' <summary>
	''' PopupStatus True forces a fresh check even inside the cache window and lets each failure
	''' exit show a message box; False stays silent and may return the stored level.
	''' </summary>
	Public Function LicenseLevel(Optional ByRef PopupStatus As Boolean = False) As FENDEVEXLicense
		'Returns the ESLicense Level for this application
		Dim sMsg As String
		Dim cultureInfo As System.Globalization.CultureInfo
		Dim sDefSerial As String

        On Error GoTo ErrorHandler

		Dim oKey As New CDkey
		Dim oCrp As New CryptoX

        Dim lAdminLevel As Integer = 0

        'First check to see if we have already done this check recently to avoid resource issues
        If Not PopupStatus Then
            ' Cache test: after a check stamped at 10:00:00, a silent call at 10:00:45 returns
            ' m_lLicenseLevel, while one at 10:01:05 re-reads the registry.
            If m_dLicenseChecked > DateAdd(DateInterval.Second, -60, Now) Then
                lAdminLevel = m_lLicenseLevel
                GoTo ExitOK
            End If
        End If

        'Check Software Registration
        Dim expirationDate As Date
        Dim sInstallDate As String
        Dim sSerialNumber As String
        Dim strCompanyName As String
        Dim objRegRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        ' The key is opened read-only under HKLM; a missing key, organization, serial or install
        ' date each jumps straight to the License.ini fallback.
        Dim objRegKey As Microsoft.Win32.RegistryKey = objRegRoot.OpenSubKey("Software\SelriNex\SelriNexLayoutManager", False)
        If objRegKey Is Nothing Then GoTo CheckitLikeBeta
        strCompanyName = CStr(objRegKey.GetValue("Organization Name"))
        If strCompanyName = "" Then GoTo CheckitLikeBeta
        sSerialNumber = CStr(objRegKey.GetValue("Serial Number"))
        ' Dashes are removed, so a serial stored in dashed groups is compared as one unbroken
        ' string.
        sSerialNumber = Replace(sSerialNumber, "-", "")
        If sSerialNumber = "" Then GoTo CheckitLikeBeta
        sInstallDate = CStr(objRegKey.GetValue("Installation Date"))
        If sInstallDate = "" Then GoTo CheckitLikeBeta

        ' Dates are parsed with en-US rules so the month/day order does not depend on the user's
        ' locale; "4/15/2006" reads as April 15.
        cultureInfo = New System.Globalization.CultureInfo("en-US")
        Dim incstallationDate As Date
        'check first for std format for glistr Date = "4/15/2006"
        incstallationDate = System.Convert.ToDateTime(sInstallDate, cultureInfo)
        If IsDate(incstallationDate) = False Then
            'try a differrent format "15042006"
            Dim tmpIstDate As String
            ' Reorders a day-first string with a separator at position 3 into month-day-year, so
            ' "15.04.2006" becomes "04-15-2006".
            tmpIstDate = Mid(sInstallDate, 4, 2) & "-" & Left(sInstallDate, 2) & "-" & Right(sInstallDate, 4)
            Dim tmppIstDate As Date
            tmppIstDate = System.Convert.ToDateTime(tmpIstDate, cultureInfo)
            If IsDate(tmppIstDate) Then
                incstallationDate = tmppIstDate
            Else
                GoTo CheckitLikeBeta
            End If
        End If

        'Calculate Beta Software Period if Applicable
        expirationDate = DateAdd(DateInterval.Day, 30, DateValue(CStr(incstallationDate)))

        ' A "DEMO" serial is not tested itself; the key is read from a second registry value
        ' instead and checked against a date 30 days after installation, so an install on
        ' 4/15/2006 gives an expiration of 5/15/2006.
        If StrComp(sSerialNumber, "DEMO", vbTextCompare) = 0 Then
            objRegKey = objRegRoot.OpenSubKey("Software\Classes\PYPRI\CLSID", False)
            If objRegKey Is Nothing Then GoTo CheckitLikeBeta
            sDefSerial = CStr(objRegKey.GetValue("HJ"))
            sDefSerial = Replace(sDefSerial, "-", "")
            If sDefSerial = "" Then GoTo CheckitLikeBeta
        End If

        If StrComp(sSerialNumber, "DEMO", vbTextCompare) = 0 Then
            'Create DC0 Key
            oKey.Modulus = 943
            ' CDOkay grants Pro, CDExpired exits with the expired message at Viewer, and any other
            ' status falls through to License.ini.
            Select Case oKey.Status(strCompanyName, sDefSerial, expirationDate, "YOUR_DEMO_KEY_SEED")
                Case CDkey.CDStatus.CDOkay
                    lAdminLevel = FENDEVEXLicense.FENDEVEXPro
                    GoTo ExitOK
                Case CDkey.CDStatus.CDExpired
                    lAdminLevel = FENDEVEXLicense.FENDEVEXViewer
                    GoTo ExitwLicError
                Case Else
                    lAdminLevel = FENDEVEXLicense.FENDEVEXViewer
                    GoTo CheckitLikeBeta
            End Select
        Else
            'Create DC1 Key
            oKey.Modulus = 164
            Select Case oKey.Status(strCompanyName, sSerialNumber, #12/31/2020#, "YOUR_TOCS_KEY_SEED")
                Case CDkey.CDStatus.CDOkay
                    lAdminLevel = FENDEVEXLicense.FENDEVEXBasic
                    GoTo ExitOK
                Case CDkey.CDStatus.CDExpired
                    lAdminLevel = FENDEVEXLicense.FENDEVEXViewer
                    GoTo ExitwLicError
            End Select
            'Create AC1 Key
            oKey.Modulus = 686
            Select Case oKey.Status(strCompanyName, sSerialNumber, #12/31/2020#, "YOUR_SERIES_KEY_SEED")
                Case CDkey.CDStatus.CDOkay
                    lAdminLevel = FENDEVEXLicense.FENDEVEXAdvanced
                    GoTo ExitOK
                Case CDkey.CDStatus.CDExpired
                    lAdminLevel = FENDEVEXLicense.FENDEVEXViewer
                    GoTo ExitwLicError
            End Select
            'Create Test VIEWER Key
            oKey.Modulus = 485
            Select Case oKey.Status(strCompanyName, sSerialNumber, #12/31/2020#, "YOUR_FULL_KEY_SEED")
                Case CDkey.CDStatus.CDOkay
                    lAdminLevel = FENDEVEXLicense.FENDEVEXPro
                    GoTo ExitOK
                Case CDkey.CDStatus.CDExpired
                    lAdminLevel = FENDEVEXLicense.FENDEVEXViewer
                    GoTo ExitwLicError
                Case Else
                    LicenseLevel = FENDEVEXLicense.FENDEVEXViewer
                    ' A serial that fails all three tiers but reads "VIEWER" in any case exits as
                    ' a valid registration; any other serial continues to the License.ini check.
                    If StrComp(sSerialNumber, "VIEWER", vbTextCompare) = 0 Then
                        GoTo ExitOK
                    End If
            End Select
        End If

' Fallback source, reached whenever the registry lacks data or no registry key matched:
' License.ini in the executing assembly's folder.
CheckitLikeBeta:
        '#Check if license.ini file exists
        Dim strLicenseFilePath As String
        Dim strLicensefilename As String

        strLicenseFilePath = System.Reflection.Assembly.GetExecutingAssembly.Location
        strLicenseFilePath = RemoveFileName(strLicenseFilePath)
        strLicensefilename = strLicenseFilePath & "License.ini"

        ' Dir returns "" when the file is absent, and the code then goes straight to the
        ' invalid-registration exit.
        If Dir(strLicensefilename) <> "" Then
            'open file and read information and
            Dim strArr As Object
            ' File number 1 is used directly; the whole file is read in one InputString of LOF(1)
            ' characters and closed before parsing.
            FileOpen(1, strLicensefilename, OpenMode.Input)
            Dim TmpStr As String
            TmpStr = InputString(1, LOF(1))
            FileClose(1)

            'split data into compnay, serial number, installation data
            '#if data OK then Check if we
            strArr = Split(TmpStr, vbCrLf)
            ' The file needs at least four CRLF-separated lines in fixed order (APPLICATION,
            ' ORGANIZATION_NAME, SERIAL_NUMBER, INSTALLATION_DATE); a file with bare LF line ends
            ' splits into one element and fails this test.
            If UBound(strArr) >= 3 Then
                ' The APPLICATION line must match in full, ignoring case; the other lines only
                ' need to start with their key prefix.
                If StrComp(strArr(0), "APPLICATION=SelriNex Layout Manager", vbTextCompare) = 0 And StrComp(Left(strArr(1), 18), "ORGANIZATION_NAME=", vbTextCompare) = 0 And StrComp(Left(strArr(2), 14), "SERIAL_NUMBER=", vbTextCompare) = 0 And StrComp(Left(strArr(3), 18), "INSTALLATION_DATE=", vbTextCompare) = 0 Then
                    'read data from array
                    Dim strTmp As String
                    strTmp = CStr(strArr(1))
                    ' Keeps the text after the first "=" and trims it, so "ORGANIZATION_NAME= My
                    ' Org " gives "My Org".
                    strCompanyName = Trim(Right(strTmp, Len(strTmp) - InStr(strTmp, "=")))

                    strTmp = CStr(strArr(2))
                    sSerialNumber = Trim(Right(strTmp, Len(strTmp) - InStr(strTmp, "=")))
                    sSerialNumber = Replace(sSerialNumber, "-", "")

                    strTmp = CStr(strArr(3))
                    Dim strDate As String
                    strDate = Trim(Right(strTmp, Len(strTmp) - InStr(strTmp, "=")))
                    '#check if data is OK and check license information
                    'Create DC1 Key

                    If StrComp(sSerialNumber, "VIEWER", vbTextCompare) = 0 Then
                        ' Unlike the registry path, a "VIEWER" serial here is accepted before any
                        ' key is tried.
                        lAdminLevel = FENDEVEXLicense.FENDEVEXViewer
                        GoTo ExitOK
                    Else
                        ' Same tier chain as the registry path, but only CDOkay is acted on here;
                        ' an expired tier just moves on to the next check.
                        oKey.Modulus = 164
                        Select Case oKey.Status(strCompanyName, sSerialNumber, #12/31/2020#, "YOUR_TOCS_KEY_SEED")
                            Case CDkey.CDStatus.CDOkay
                                lAdminLevel = FENDEVEXLicense.FENDEVEXBasic
                                GoTo ExitOK
                        End Select
                        'Create AC1 Key
                        oKey.Modulus = 686
                        Select Case oKey.Status(strCompanyName, sSerialNumber, #12/31/2020#, "YOUR_SERIES_KEY_SEED")
                            Case CDkey.CDStatus.CDOkay
                                lAdminLevel = FENDEVEXLicense.FENDEVEXAdvanced
                                GoTo ExitOK
                        End Select
                        'Create Test VIEWER Key
                        oKey.Modulus = 485
                        Select Case oKey.Status(strCompanyName, sSerialNumber, #12/31/2020#, "YOUR_FULL_KEY_SEED")
                            Case CDkey.CDStatus.CDOkay
                                lAdminLevel = FENDEVEXLicense.FENDEVEXPro
                                GoTo ExitOK
                        End Select
                        ' The install date is parsed only after the fixed-date tiers fail, because
                        ' only the demo check uses it.
                        incstallationDate = System.Convert.ToDateTime(strDate, cultureInfo)
                        If IsDate(incstallationDate) = False Then
                            'try a differrent format "15042006"
                            Dim tmpIstDate As String
                            tmpIstDate = Mid(CStr(strDate), 4, 2) & "-" & Left(CStr(strDate), 2) & "-" & Right(CStr(strDate), 4)
                            Dim tmppIstDate As Date
                            tmppIstDate = System.Convert.ToDateTime(tmpIstDate, cultureInfo)
                            If IsDate(tmppIstDate) Then
                                incstallationDate = tmppIstDate
                            End If
                        End If
                        expirationDate = DateAdd(DateInterval.Day, 30, DateValue(CStr(incstallationDate)))


                        ' Here the demo key is the serial itself, with the same
                        ' install-plus-30-days expiration as the registry path.
                        oKey.Modulus = 943
                        Select Case oKey.Status(strCompanyName, sSerialNumber, expirationDate, "YOUR_DEMO_KEY_SEED")
                            Case CDkey.CDStatus.CDOkay
                                lAdminLevel = FENDEVEXLicense.FENDEVEXPro
                                GoTo ExitOK
                            Case CDkey.CDStatus.CDExpired
                                lAdminLevel = FENDEVEXLicense.FENDEVEXViewer
                                GoTo ExitwLicError
                        End Select

                    End If
                End If
            End If
        End If

        ' Reached when nothing matched or License.ini is missing or malformed; the message appears
        ' only with PopupStatus, and the result is whatever lAdminLevel holds at this point.
        sMsg = "Invalid Registration Information for the SelriNex Layout Manager extension!  License level set to VIEWER."
        If PopupStatus Then
            MsgBox(sMsg, 16 + 0, "Invalid License Information!")
        End If
        LicenseLevel = lAdminLevel
        ' Failures are stored too, so silent callers within the next 60 seconds get the same
        ' answer without re-reading the registry or the file.
        m_dLicenseChecked = Now()
        m_lLicenseLevel = lAdminLevel
        Exit Function

' Shared success exit; no message is shown, even with PopupStatus.
ExitOK:
        sMsg = "Valid Registration"
        LicenseLevel = lAdminLevel
        m_dLicenseChecked = Now()                         'Last that we checked
        m_lLicenseLevel = lAdminLevel                   'Last level we found
        Exit Function

' Reached only on CDExpired, after lAdminLevel has been set to Viewer.
ExitwLicError:
        If PopupStatus Then
            sMsg = "Evaluation period for the SelriNex Layout Manager extension has expired!  License level set to VIEWER."
            MsgBox(sMsg, 16 + 0, "Evaluation Period Has Expired!")
        End If
        LicenseLevel = lAdminLevel
        m_dLicenseChecked = Now()                         'Last that we checked
        m_lLicenseLevel = lAdminLevel                   'Last level we found
        Exit Function

' Any runtime error, such as Convert.ToDateTime failing on an unparseable date, lands here and
' returns the level reached so far.
ErrorHandler:
        sMsg = "Error attempting to check Software Registration.  License level set to VIEWER. Description: " & Err.Description
        If PopupStatus Then
            MsgBox(sMsg, 16 + 0, "License Manager Error!")
        End If
        LicenseLevel = lAdminLevel
        m_dLicenseChecked = Now()                         'Last that we checked
        m_lLicenseLevel = lAdminLevel                   'Last level we found
        Exit Function
    End Function

	''' <summary>
	''' Drops the last path segment and keeps a trailing backslash: "C:\a\b.dll" gives "C:\a\". For
	''' "\\srv\share\x.dll" the empty leading segments are skipped and "\\" is put back, giving
	''' "\\srv\share\". Input with no backslash gives "\", but a "/" path (as Mono gives) keeps
	''' its folder with a trailing "/": "/a/b.dll" gives "/a/".
	''' </summary>
	Private Function RemoveFileName(ByVal sPath As String) As String
		'Take a string of directories and an assumed file name, and return the path minus file name
		Dim sTemp() As String
		Dim iCounter As Short
		
		' Paths that use only "/" are cut after the last "/" and returned here, skipping the
		' backslash handling below.
		If InStr(sPath, "\") = 0 And InStr(sPath, "/") > 0 Then Return Left(sPath, InStrRev(sPath, "/"))
		sTemp = Split(sPath, "\")
		
		RemoveFileName = ""
		For iCounter = 0 To UBound(sTemp) - 1
			If RemoveFileName = "" Then
				RemoveFileName = sTemp(iCounter)
			Else
				RemoveFileName = RemoveFileName & "\" & sTemp(iCounter)
			End If
		Next 
		If Left(sPath, 2) = "\\" Then RemoveFileName = "\\" & RemoveFileName
		' Ensures the result can be joined straight to a file name, as LicenseLevel does with
		' "License.ini".
		If Right(RemoveFileName, 1) <> "\" Then RemoveFileName = RemoveFileName & "\"
	End Function
End Module
