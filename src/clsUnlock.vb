Imports System.IO
Imports System.Management
Imports System.Net
Imports System.Text

''' <summary>
''' Identifies the machine from WMI data (network adapter MACs, the first processor's id plus the C:
''' volume serial) and checks numeric unlock keys against MAC character sums. It also talks to a
''' licence web service by HTTP POST with a fixed NetworkCredential. Two paths reach the service:
''' CheckLicenseOnline runs synchronously and parses the reply with IsLicenseFound, while CallHome
''' starts a BackgroundWorker whose DoWork posts each MAC in turn and parses the reply with
''' IsWarrantyFound. DoWork hands its outcome to RunWorkerCompleted as a tagged string in e.Result,
''' and that handler splits it back into fields and raises WarrantyUpdate. Server replies are read
''' as uppercased KEY=VALUE lines separated by &lt;BR&gt; tags or line breaks.
''' </summary>
Public Class clsUnlock

    Public Delegate Sub LicenseGenerationErrorEventHandler(ByVal msg As String)
    Public Event LicenseGenerationError As LicenseGenerationErrorEventHandler

    ''' <summary>
    ''' Raised from the worker's completion handler with the hardware expiry, software expiry and
    ''' licence strings taken from the check-in reply; on a '0 RECORDS FOUND' error both expiry
    ''' strings are empty and the licence argument carries an error marker instead.
    ''' </summary>
    Public Delegate Sub WarrantyUpdateEventHandler(ByVal sHardwareDate As String,
                                                   ByVal sSoftwareDate As String,
                                                   ByVal sLicense As String)
    Public Event WarrantyUpdate As WarrantyUpdateEventHandler

    ''' <summary>
    ''' Returns True when iKey equals the sum of the character codes of any one adapter MAC, after
    ''' GetMACs has removed separators and the MAC is trimmed and uppercased. Example: a MAC of 00AB
    ''' gives 48+48+65+66 = 227, so iKey 227 matches. Keys of zero or below are rejected at once,
    ''' and when GetMACs returns False no MAC is compared.
    ''' </summary>
    Public Function Validate_UnlockAgainstAllMACs(ByVal iKey As Integer) As Boolean

        Dim sCurrentMAC As String = ""
        Dim iConvertedMac As Integer = 0
        Dim iTotalcharValue As Integer = 0

        If iKey > 0 Then
            ' Starts as an empty array so GetMACs can replace it through its ByRef parameter.
            Dim sMACs() As String = {}
            If GetMACs(sMACs) = True Then
                If sMACs IsNot Nothing Then
                    For Each sCurrentMAC In sMACs
                        If sCurrentMAC IsNot Nothing And sCurrentMAC.Trim = "" = False Then
                            ' Reset for each MAC so every address is scored on its own rather than
                            ' added to the previous one.
                            iConvertedMac = 0
                            iTotalcharValue = 0
                            ' Uppercasing first makes hex letters score the same whichever case
                            ' WMI reports; without it 'ab' would give 195 instead of the 131 that
                            ' 'AB' gives.
                            For Each cMacChars In sCurrentMAC.Trim.ToUpper
                                iConvertedMac = iConvertedMac + Asc(cMacChars)
                            Next cMacChars
                            ' The first matching adapter ends the search, so the order WMI returns
                            ' adapters in does not change the outcome.
                            If iConvertedMac = iKey Then
                                Return True
                            End If
                        End If
                    Next sCurrentMAC
                    Return False
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a machine identifier in sGUID from the first processor WMI returns: its UniqueId when
    ''' that property is present, otherwise its ProcessorId, with braces removed, trimmed and
    ''' uppercased, followed by the C: volume serial from getHDDID. Returns True only when the
    ''' processor part is non-empty; after a successful query every False path also clears sGUID.
    ''' </summary>
    Public Function getCpuID(ByRef sGUID As String) As Boolean
        Dim info As New ManagementObjectSearcher
        Dim coll As ManagementObjectCollection = Nothing
        Dim wmi_HD As New ManagementObject
        Dim Err As Boolean = False

        Try
            info = New ManagementObjectSearcher("Select * From Win32_Processor")
            coll = info.Get
        Catch ex As Exception
            Return False
        End Try

        If Err = True Then
            Exit Function
        End If

        Dim iTotalLoad As Integer = 0
        For Each wmi_HD In coll
            Dim sMBoardID As String = ""
            Try
                ' A UniqueId that is present but empty leaves sMBoardID empty; ProcessorId is
                ' consulted only when UniqueId is Nothing.
                If wmi_HD.Item("UniqueId") IsNot Nothing Then
                    If wmi_HD.Item("UniqueId").ToString = "" = False Then
                        sMBoardID = wmi_HD.Item("UniqueId").ToString
                    End If
                Else
                    If wmi_HD.Item("ProcessorId") IsNot Nothing Then
                        If wmi_HD.Item("ProcessorId").ToString = "" = False Then
                            sMBoardID = wmi_HD.Item("ProcessorId").ToString
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Braces are stripped so a GUID-style id such as {AB-12} contributes only AB-12.
            sMBoardID = sMBoardID.Replace("{", "")
            sMBoardID = sMBoardID.Replace("}", "")
            ' Both branches return, so only the first processor object in the collection decides
            ' the result.
            If sMBoardID.Trim = "" = False Then
                Dim sHDDID As String = getHDDID()
                ' The volume serial is empty when its lookup failed, in which case the identifier
                ' is the processor part alone.
                sGUID = sMBoardID.Trim.ToUpper & sHDDID.Trim.ToUpper

                Return True
            Else
                sGUID = ""
                Return False
            End If
        Next

        ' Reached only when the query returns no processor objects.
        sGUID = ""
        Return False

    End Function

    ''' <summary>
    ''' Reads VolumeSerialNumber of logical disk C: through a direct WMI object path and returns it
    ''' trimmed and uppercased; any failure, including a missing drive or a Nothing property, yields
    ''' an empty string instead of an exception.
    ''' </summary>
    Public Function getHDDID() As String
        Dim sHDUID As String = ""
        Try
            Dim sDriveLetter As String = "C"
            ' Only drive C is read, so this part of the identifier follows that volume's serial,
            ' which changes when the volume is reformatted.
            Dim objHD As ManagementObject = New ManagementObject("win32_logicaldisk.deviceid=""" + sDriveLetter & ":""")
            objHD.Get()
            Dim sHDSerial As String = objHD("VolumeSerialNumber").ToString
            sHDUID = sHDSerial.ToUpper.Trim
        Catch ex As Exception
            sHDUID = ""
        End Try
        Return sHDUID
    End Function

    ''' <summary>
    ''' Returns True for any non-null id containing a colon and False otherwise; a Nothing id
    ''' reaches the end without a Return, which yields the Boolean default False. Example of the
    ''' sum: 'ab:cd' is uppercased and split into AB and CD, and Asc takes the first character of
    ''' each, giving 65 + 67 = 132.
    ''' </summary>
    Public Function GenerateUnlockFromCustomerID(ByVal sCustomerID As String) As Boolean
        If sCustomerID IsNot Nothing Then

            ' Ids without a colon are rejected before any splitting.
            If sCustomerID.Contains(":") = False Then
                Return False
            End If

            If sCustomerID = Nothing = False Then
                Dim sCustID() As String
                sCustID = sCustomerID.ToUpper.Split(":")
                Dim iClientCode As Integer = 0
                Dim iCntr As Integer = 0
                For iCntr = 0 To sCustID.Length - 1
                    iClientCode = iClientCode + Asc(sCustID(iCntr))
                Next
                iCntr = 0
                sCustID = Nothing

                Return True
            End If

            Return False
        End If

    End Function

    ''' <summary>
    ''' Collects the MACAddress of every WMI network adapter whose Description does not contain RAS
    ''' in any case, strips ':', '-' and '.' from each, and hands the array back through returnMACs.
    ''' Returns True only when at least one address was collected; otherwise returnMACs is left as
    ''' the caller passed it.
    ''' </summary>
    Public Function GetMACs(ByRef returnMACs() As String) As Boolean

        Dim info As New ManagementObjectSearcher
        Dim coll As ManagementObjectCollection = Nothing
        Dim wmi_HD As New ManagementObject
        Dim Err As Boolean = False

        Try
            info = New ManagementObjectSearcher("Select * From Win32_NetworkAdapter")
            coll = info.Get
        Catch ex As Exception
            Dim sTmpE As String = ex.Message
            Return False
        End Try

        If Err = True Then
            Exit Function
        End If

        Dim aDevMacs() As String = Nothing
        Dim iCntr As Integer = 0

        For Each wmi_HD In coll
            ' Adapters lacking either property are skipped; a missing Description excludes the
            ' adapter even when it has a MAC.
            If wmi_HD.Item("MACAddress") IsNot Nothing Then
                If wmi_HD.Item("Description") IsNot Nothing Then
                    Dim sDescr As String = wmi_HD.Item("Description").ToString
                    If sDescr.Trim.ToUpper.Contains("RAS") = False Then
                        ' The array grows by one slot per accepted adapter, but iCntr advances
                        ' only after a successful read, so a failed ToString leaves that slot to
                        ' be overwritten by the next adapter, or left Nothing if it was the last.
                        ReDim Preserve aDevMacs(iCntr)
                        Try
                            aDevMacs(iCntr) = wmi_HD.Item("MACAddress").ToString
                            iCntr = iCntr + 1
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        Next

        info.Dispose()
        info = Nothing
        wmi_HD.Dispose()
        wmi_HD = Nothing

        'remove delimeters 

        Dim sTmpMac As String = ""

        If aDevMacs IsNot Nothing Then
            For iCntr = 0 To aDevMacs.Length - 1
                If aDevMacs(iCntr) IsNot Nothing Then
                    ' Example: 00:1A:2B:3C:4D:5E becomes 001A2B3C4D5E, and dash- or dot-separated
                    ' forms reduce the same way, so callers always compare bare hex digits.
                    sTmpMac = aDevMacs(iCntr).Replace(":", "")
                    sTmpMac = sTmpMac.Replace("-", "")
                    sTmpMac = sTmpMac.Replace(".", "")
                    aDevMacs(iCntr) = sTmpMac
                End If
            Next
            iCntr = 0
            sTmpMac = Nothing

            returnMACs = aDevMacs
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Posts this machine's MAC and a product name to the licence-check endpoint and reads the
    ''' reply through IsLicenseFound. A non-empty version value updates sProdVersion even when no
    ''' licence is found; a non-empty licence value is written to sLicense and makes the result
    ''' True. Any exception while sending or reading returns False, and a reply without a licence
    ''' value falls through to the end, which yields the Boolean default False.
    ''' </summary>
    Public Function CheckLicenseOnline(ByRef sLicense As String, ByVal sMAC As String, ByRef sProdVersion As String) As Boolean

        ' A blank MAC is rejected before any network work starts.
        If sMAC.Trim = "" Then
            Return False
        End If

        Dim sUrl As String = "http://www.obravia.com/lic/license-check.php"
        Dim Err As Boolean = False
        Dim req As WebRequest

        Try
            req = WebRequest.Create(sUrl)
        Catch ex As Exception
            Return False
        End Try

        If Err = True Then
            Exit Function
        End If

        req.PreAuthenticate = True

        Dim credential As NetworkCredential = New NetworkCredential("LICENSE_SERVICE_USER", "LICENSE_SERVICE_PASSWORD")
        req.Credentials = credential
        req.Method = "POST"

        'post data
        Dim sRequestData As String = ""


        Dim sProduct As String = ""
        ' The name is a fixed prefix plus the configured system name from frmMain._Settings,
        ' trimmed and uppercased.
        sProduct = "RaceData." & frmMain._Settings.SystemName.Trim.ToUpper

        If sProduct.Trim = "" Then
            sProduct = "EMPTY"
        End If

        ' The body is assembled by hand as form fields, for example id=001A2B3C4D5E followed by
        ' &name= and the product string.
        sRequestData = "id=" & sMAC.Trim.ToUpper & "&name=" & sProduct

        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(sRequestData)
        ' ContentLength must be the UTF-8 byte count written below rather than the character
        ' count; the request fails if the bytes written differ from it.
        req.ContentLength = byteArray.Length
        req.ContentType = "application/x-www-form-urlencoded"

        Dim dataStream As Stream
        Try
            dataStream = req.GetRequestStream()
        Catch ex As Exception
            Dim sTmpE As String = ex.Message
            req = Nothing
            sRequestData = Nothing
            byteArray = Nothing
            Return False
        End Try

        If Err = True Then
            Exit Function
        End If

        dataStream.Write(byteArray, 0, byteArray.Length)
        ' Closing the request stream completes the upload before GetResponse waits for the reply.
        dataStream.Close()

        'do response
        Dim resp As WebResponse = Nothing
        Try
            resp = req.GetResponse()
            Dim sTmp As String = CType(resp, HttpWebResponse).StatusDescription

            ' The status text is only written to the console; the body alone decides the result.
            Console.WriteLine(sTmp)

            dataStream = resp.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(dataStream)
            Dim responseFromServer As String = reader.ReadToEnd()

            reader.Close()
            reader.Dispose()
            reader = Nothing
            dataStream.Close()
            dataStream = Nothing
            resp.Close()
            resp = Nothing
            req = Nothing

            Dim sHard As String = ""
            Dim sSoft As String = ""

            ' sHard receives the LICENSE value and sSoft the VERSION value.
            IsLicenseFound(responseFromServer, sHard, sSoft)

            If sSoft.Trim = "" = False Then
                sProdVersion = sSoft
            End If

            If sHard.Trim = "" = False Then
                sLicense = sHard
                Return True
            End If

        Catch ex As Exception
            Dim sTmpE As String = ex.Message
            dataStream.Close()

            req = Nothing
            sRequestData = Nothing
            byteArray = Nothing
            dataStream.Close()
            Return False
        End Try

        If Err = True Then
            Exit Function
        End If

        If dataStream Is Nothing = False Then dataStream.Close()

    End Function

    ''' <summary>
    ''' Parses a check-in reply into hardware expiry, software expiry and licence values and returns
    ''' True as soon as a non-empty LICENSE value is read, so lines after it are not examined. The
    ''' reply is uppercased, &lt;BR&gt; tags become line breaks, and each line is matched by
    ''' substring in the order HARDWARE_EXPIRES, SOFTWARE_EXPIRES, LICENSE, so a line counts for the
    ''' first key it contains. Example: 'hardware_expires=H1&lt;br&gt;license=abc' sets sHardware to
    ''' H1, sLicense to ABC and returns True.
    ''' </summary>
    Private Function IsWarrantyFound(ByVal sRsp As String, ByRef sHardware As String, ByRef sSoftware As String, ByRef sLicense As String) As Boolean
        If sRsp.Trim = "" Then Return False
        ' Any occurrence of ERROR in the reply, even inside a value, makes the whole reply count
        ' as not found.
        If sRsp.Trim.ToUpper.Contains("ERROR") Then Return False

        sRsp = sRsp.Trim.ToUpper.Replace("<BR>", vbNewLine)

        Dim sRspLines() As String = sRsp.Trim.ToUpper.Split(vbNewLine)
        sRsp = Nothing
        Dim sLine As String = ""

        For Each sLine In sRspLines
            If sLine.Trim.ToUpper.Contains("HARDWARE_EXPIRES") Then
                ' A value is taken only when the line splits into exactly two parts, so a line
                ' without '=' or with a second '=' in its value is ignored and leaves the ByRef
                ' argument unchanged.
                Dim sHardVal() As String = sLine.Trim.ToUpper.Split("=")
                If sHardVal IsNot Nothing Then
                    If sHardVal.Length = 2 Then
                        If sHardVal(1) IsNot Nothing Then
                            If sHardVal(1).Trim = "" = False Then
                                sHardware = sHardVal(1).Trim.ToUpper
                            Else
                                'micro error
                            End If
                        Else
                            'micro error
                        End If
                    Else
                        'micor error
                    End If
                Else
                    'error
                End If
            ElseIf sLine.Trim.ToUpper.Contains("SOFTWARE_EXPIRES") Then
                Dim sSoftVal() As String = sLine.Trim.ToUpper.Split("=")
                If sSoftVal IsNot Nothing Then
                    If sSoftVal.Length = 2 Then
                        If sSoftVal(1) IsNot Nothing Then
                            If sSoftVal(1).Trim = "" = False Then
                                sSoftware = sSoftVal(1).Trim.ToUpper
                            Else
                                'micro error
                            End If
                        Else
                            'micro error
                        End If
                    Else
                        'micor error
                    End If
                Else
                    'error
                End If
            ElseIf sLine.Trim.ToUpper.Contains("LICENSE") Then
                Dim sLicVal() As String = sLine.Trim.ToUpper.Split("=")
                If sLicVal IsNot Nothing Then
                    If sLicVal.Length = 2 Then
                        If sLicVal(1) IsNot Nothing Then
                            If sLicVal(1).Trim = "" = False Then
                                sLicense = sLicVal(1).Trim.ToUpper

                                Return True
                            Else
                                'micro error
                            End If
                        Else
                            'micro error
                        End If
                    Else
                        'micor error
                    End If
                Else
                    'error
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Fills sLicense from lines containing LICENSE and sProductVersion from lines containing
    ''' VERSION, using the same uppercase, &lt;BR&gt;-to-line-break and exactly-one-'=' rules as
    ''' IsWarrantyFound. There is no early exit, so a later matching line overwrites an earlier one.
    ''' The arguments are left untouched when the reply is blank, contains ERROR or holds no usable
    ''' line.
    ''' </summary>
    Private Sub IsLicenseFound(ByVal sRsp As String, ByRef sLicense As String, ByRef sProductVersion As String)
        If sRsp.Trim = "" Then Exit Sub
        If sRsp.Trim.ToUpper.Contains("ERROR") Then Exit Sub

        sRsp = sRsp.Trim.ToUpper.Replace("<BR>", vbNewLine)

        Dim sRspLines() As String = sRsp.Trim.ToUpper.Split(vbNewLine)
        sRsp = Nothing
        Dim sLine As String = ""

        For Each sLine In sRspLines
            If sLine.Trim.ToUpper.Contains("LICENSE") Then
                Dim sLicVal() As String = sLine.Trim.ToUpper.Split("=")
                If sLicVal IsNot Nothing Then
                    If sLicVal.Length = 2 Then
                        If sLicVal(1) IsNot Nothing Then
                            If sLicVal(1).Trim = "" = False Then
                                sLicense = sLicVal(1).Trim.ToUpper
                            Else
                                'micro error
                            End If
                        Else
                            'micro error
                        End If
                    Else
                        'micor error
                    End If
                Else
                    'error
                End If
            End If
            ' A separate If rather than ElseIf, so a line such as LICENSE_VERSION=7 sets both
            ' outputs to 7.
            If sLine.Trim.ToUpper.Contains("VERSION") Then
                Dim sProdVersVal() As String = sLine.Trim.ToUpper.Split("=")
                If sProdVersVal IsNot Nothing Then
                    If sProdVersVal.Length = 2 Then
                        If sProdVersVal(1) IsNot Nothing Then
                            If sProdVersVal(1).Trim = "" = False Then
                                sProductVersion = sProdVersVal(1).Trim.ToUpper
                            Else
                                'micro error
                            End If
                        Else
                            'micro error
                        End If
                    Else
                        'micor error
                    End If
                Else
                    'error
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' One worker per instance; RunWorkerAsync throws InvalidOperationException while it is still
    ''' busy, so CallHome must not be called again before RunWorkerCompleted has run.
    ''' </summary>
    Private WithEvents bgCheckInWorker As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Returns at once; the check-in runs on a background thread and its outcome arrives later
    ''' through WarrantyUpdate.
    ''' </summary>
    Public Sub CallHome()
        bgCheckInWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Tries each MAC from GetMACs in turn, posting it with the application's ProductVersion to the
    ''' check-in endpoint, until IsWarrantyFound accepts a reply. The outcome reaches
    ''' RunWorkerCompleted as a string in e.Result: '[SUCCESS],Hardware=..,Software=..,License=..'
    ''' on success or an '[ERROR]' text otherwise. A failure to create the request or obtain its
    ''' stream ends the whole run, not just the current MAC.
    ''' </summary>
    Private Sub bgCheckInWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgCheckInWorker.DoWork

        ' The return value is not used; when GetMACs fails sMACs stays the empty array and the
        ' loop below does nothing.
        Dim sMACs() As String = {}
        GetMACs(sMACs)

        If sMACs IsNot Nothing Then
            For Each sCurrentMAC In sMACs
                If String.IsNullOrEmpty(sCurrentMAC) = False Then

                    Dim sUrl As String = "http://www.obravia.com/lic/check-in.php"

                    Dim req As WebRequest = Nothing

                    Dim Err As Boolean = False
                    Try
                        req = WebRequest.Create(sUrl)
                    Catch ex As Exception
                        If ex.Message Is Nothing = False Then
                            e.Result = "[ERROR] Web Error: Creating Request" & ex.Message.ToString
                        End If
                        Err = True
                    End Try

                    If Err = True Then Exit Sub

                    If req Is Nothing Then
                        Exit Sub
                    End If

                    req.PreAuthenticate = True

                    Dim credential As NetworkCredential = New NetworkCredential("LICENSE_SERVICE_USER", "LICENSE_SERVICE_PASSWORD")
                    req.Credentials = credential
                    req.Method = "POST"

                    'post data
                    Dim sRequestData As String = ""

                    ' Each attempt reports the running application's ProductVersion along with the
                    ' MAC.
                    sRequestData = "id=" & sCurrentMAC.Trim.ToUpper & "&version=" & Application.ProductVersion

                    Dim byteArray As Byte() = Encoding.UTF8.GetBytes(sRequestData)
                    req.ContentType = "application/x-www-form-urlencoded"
                    req.ContentLength = byteArray.Length

                    Dim dataStream As Stream = Nothing

                    Try
                        dataStream = req.GetRequestStream()
                    Catch ex As Exception
                        req = Nothing
                        sRequestData = Nothing
                        byteArray = Nothing
                        If ex.Message Is Nothing = False Then
                            e.Result = "[ERROR] Web Error Getting Stream" & ex.Message.ToString
                        Else
                            e.Result = "[ERROR] Web Error Getting Stream"
                        End If

                        Err = True
                    End Try

                    If Err = True Then Exit Sub

                    If dataStream Is Nothing Then
                        Exit Sub
                    End If

                    dataStream.Write(byteArray, 0, byteArray.Length)
                    dataStream.Close()

                    'do response
                    Dim resp As WebResponse = Nothing

                    Try
                        resp = req.GetResponse()
                        Dim sTmp As String = CType(resp, HttpWebResponse).StatusDescription

                        Console.WriteLine(sTmp)

                        dataStream = resp.GetResponseStream()
                        Dim reader As StreamReader = New StreamReader(dataStream)
                        Dim responseFromServer As String = reader.ReadToEnd()

                        reader.Close()
                        reader.Dispose()
                        reader = Nothing
                        dataStream.Close()
                        resp.Close()
                        resp = Nothing
                        req = Nothing

                        Dim sHard As String = ""
                        Dim sSoft As String = ""
                        Dim sLic As String = ""
                        ' On success the loop stops, so later MACs are not posted; on a rejected
                        ' reply e.Result is overwritten and the next MAC is tried, which leaves
                        ' the last MAC's reply as the reported error.
                        If IsWarrantyFound(responseFromServer, sHard, sSoft, sLic) Then
                            Dim sTmpRes As String = ""
                            ' Example: hardware H1, software S1 and licence L1 give
                            ' [SUCCESS],Hardware=H1,Software=S1,License=L1, which
                            ' RunWorkerCompleted splits on commas.
                            sTmpRes = sTmpRes & "[SUCCESS]" & ",Hardware" & "=" & sHard.ToUpper & ",Software" & "=" & sSoft.ToUpper & ",License" & "=" & sLic.ToUpper
                            e.Result = sTmpRes
                            sTmpRes = Nothing
                            ' Its Boolean result is ignored; it runs on the worker thread after
                            ' the success string is already set.
                            Call CheckCurrentVersion()
                            Exit For
                        Else
                            e.Result = "[ERROR] - " & responseFromServer.Trim.ToUpper
                        End If
                    Catch ex As Exception
                        ' A failure while reading the response is recorded in e.Result and the
                        ' loop goes on to the next MAC.
                        dataStream.Close()
                        req = Nothing
                        sRequestData = Nothing
                        byteArray = Nothing
                        If ex.Message Is Nothing = False Then
                            e.Result = "[ERROR] Web Error: Reading Response" & ex.Message.ToString
                        Else
                            e.Result = "[ERROR] Web Error: Reading Response"
                        End If
                    End Try

                    dataStream.Close()
                End If


            Next

        End If

    End Sub

    ''' <summary>
    ''' Fetches the current-version text with a GET and returns True when the body is non-empty
    ''' after trimming. Any failure creating the request or reading the response returns False.
    ''' </summary>
    Private Function CheckCurrentVersion() As Boolean
        'get current version online
        Dim sUrlCurVer As String = "http://www.obravia.com/current_version.txt"

        Dim reqCurVer As WebRequest = Nothing

        Dim Err As Boolean = False
        Try
            reqCurVer = WebRequest.Create(sUrlCurVer)
        Catch ex As Exception
            If ex.Message Is Nothing = False Then
            End If
            Err = True
        End Try

        If Err = True Then Return False

        If reqCurVer Is Nothing Then
            Return False
        End If

        reqCurVer.Method = "GET"

        Dim dataStream As Stream = Nothing
        Dim respCurVer As WebResponse = Nothing
        Dim sTmpCur As String = ""

        Try
            respCurVer = reqCurVer.GetResponse()
            Dim sTmp As String = CType(respCurVer, HttpWebResponse).StatusDescription

            Console.WriteLine(sTmp)

            dataStream = respCurVer.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(dataStream)
            ' The whole body is read as a single string.
            sTmpCur = reader.ReadToEnd()

            reader.Close()
            reader.Dispose()
            reader = Nothing
            dataStream.Close()
            respCurVer.Close()
            respCurVer = Nothing
            reqCurVer = Nothing
        Catch ex As Exception
            If dataStream IsNot Nothing Then dataStream.Close()
            reqCurVer = Nothing
            If ex.Message Is Nothing = False Then
            End If
            Err = True
        End Try

        If Err = True Then Return False

        dataStream.Close()

        ' Only emptiness is tested; any non-blank body counts as success, whatever it says.
        If sTmpCur Is Nothing = False Then
            If sTmpCur.Trim = "" = False Then
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Makes sure a fixed folder under the user's local application data exists, then starts an
    ''' asynchronous download of the upgrade image into tmpupgrade.jpg there. It returns before the
    ''' download ends, and GetUpgradeImageComplete finishes the job. Downloading to a temporary name
    ''' keeps an existing upgrade.jpg intact when the transfer fails.
    ''' </summary>
    Private Function GetUpgradeImage() As Boolean

        Dim sDirPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"



        If IO.Directory.Exists(sDirPath) = False Then
            ' CreateDirectory also builds any missing parent folders in the path.
            IO.Directory.CreateDirectory(sDirPath)
        End If

        sDirPath = sDirPath & "\tmpupgrade.jpg"


        Dim wc As New System.Net.WebClient

        Try
            If wc Is Nothing = False Then
                ' The handler is attached before the download starts so its completion cannot be
                ' missed.
                AddHandler wc.DownloadFileCompleted, AddressOf GetUpgradeImageComplete
                wc.DownloadFileAsync(New Uri("http://www.obravia.com/upgrade.jpg"), sDirPath)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Runs when the download ends and copies tmpupgrade.jpg over upgrade.jpg only for a download
    ''' that was neither cancelled nor failed and whose file is larger than 10 bytes. A failed copy,
    ''' for example to a locked destination, is swallowed and the old image stays in place.
    ''' </summary>
    Private Sub GetUpgradeImageComplete(ByVal s As Object, ByVal h As System.ComponentModel.AsyncCompletedEventArgs)
        If h IsNot Nothing Then
            If h.Cancelled = False And h.Error Is Nothing Then
                Dim sTmpDir As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\tmpupgrade.jpg"
                Dim sDestDir As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\upgrade.jpg"
                If IO.File.Exists(sTmpDir) Then
                    Dim fTmp As New FileInfo(sTmpDir)
                    If fTmp Is Nothing = False Then
                        ' Files of 10 bytes or fewer are never copied, so an empty download cannot
                        ' replace the current image.
                        If fTmp.Length > 10 Then
                            Try
                                IO.File.Copy(sTmpDir, sDestDir, True)
                            Catch ex As Exception

                            End Try
                        Else

                        End If
                        fTmp = Nothing
                    Else

                    End If
                Else

                End If
            Else

            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the tagged string from DoWork back into fields and raises WarrantyUpdate. An [ERROR]
    ''' result raises the event only when it mentions 0 RECORDS FOUND, passing empty expiries and
    ''' '[ERROR] 0 RECORDS'; other errors raise nothing. A [SUCCESS] result is split on commas and
    ''' each part is matched by substring.
    ''' </summary>
    Private Sub bgCheckInWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgCheckInWorker.RunWorkerCompleted
        Dim sRes As String = e.Result.ToString


        Dim sHardwrEnd As String = ""
        Dim sSoftEnd As String = ""
        Dim sLicEnd As String = ""

        If sRes.Trim.ToUpper.Contains("[ERROR]") Then
            If sRes.Trim.ToUpper.Contains("0 RECORDS FOUND") Then
                'set trial
                RaiseEvent WarrantyUpdate(sHardwrEnd, sSoftEnd, "[ERROR] 0 RECORDS")
            End If
            Exit Sub
        End If

        If sRes = "" = False And sRes.Contains(",") = True And sRes.Contains("[SUCCESS]") = True Then

            Dim sSplit() As String = sRes.Split(",")

            If sSplit IsNot Nothing Then
                ' With fewer than three parts the fields are not parsed, yet the event below is
                ' still raised with empty strings.
                If sSplit.Length > 2 Then
                    For Each ssTmp In sSplit
                        ' Parts are matched in the order HARDWARE, SOFTWARE, LICENSE, and the
                        ' [SUCCESS] part matches none of them. Example: HARDWARE=H1 splits into
                        ' HARDWARE and H1, so sHardwrEnd becomes H1.
                        If ssTmp.ToUpper.Contains("HARDWARE") Then
                            Dim sTmpSpltHard() As String = ssTmp.ToUpper.Split("=")
                            If sTmpSpltHard IsNot Nothing Then
                                If sTmpSpltHard.Length = 2 Then
                                    'HARDWRE=2016-04-03
                                    sHardwrEnd = sTmpSpltHard(1).ToUpper.Trim
                                End If
                            End If
                        ElseIf ssTmp.ToUpper.Contains("SOFTWARE") Then
                            Dim sTmpSpltHard() As String = ssTmp.ToUpper.Split("=")
                            If sTmpSpltHard IsNot Nothing Then
                                If sTmpSpltHard.Length = 2 Then
                                    sSoftEnd = sTmpSpltHard(1).ToUpper.Trim
                                End If
                            End If
                        ElseIf ssTmp.ToUpper.Contains("LICENSE") Then
                            Dim sTmpSpltHard() As String = ssTmp.ToUpper.Split("=")
                            If sTmpSpltHard IsNot Nothing Then
                                If sTmpSpltHard.Length = 2 Then
                                    sLicEnd = sTmpSpltHard(1).ToUpper.Trim
                                End If
                            End If
                        End If
                    Next

                End If

                RaiseEvent WarrantyUpdate(sHardwrEnd, sSoftEnd, sLicEnd)

            End If

        End If
    End Sub

End Class
