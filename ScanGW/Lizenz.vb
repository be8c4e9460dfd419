Option Strict Off
Imports System.Security.Cryptography
Imports System.Net
Imports System.Management
Imports System.Environment
Imports System.Numerics


Module Lizenz

    ''' <summary>
    ''' Prefixes every string that is hashed to form the expected key, so changing it changes the
    ''' expected value for every key.
    ''' </summary>
    Private Const ProductName As String = "SCANGWK"
    ''' <summary>
    ''' Holds the "dd.MM.yyyy" text rebuilt from the key's date digits. It is only written when a
    ''' key's first eight hex digits match.
    ''' </summary>
    Private _timestamp As String
    ''' <summary>
    ''' Twenty flags indexed by the Features values 0 to 19. CheckOffline fills them from key bits,
    ''' and the Feature property bounds-checks reads. They are never cleared, so a failed check
    ''' leaves the values from an earlier successful one in place.
    ''' </summary>
    Private _feature(19) As Boolean
    Private _isvalid As Boolean = False

    ''' <summary>
    ''' Becomes True once CheckOffline receives a non-empty response. A later empty response does
    ''' not reset it.
    ''' </summary>
    Private _keyexist As Boolean = False
    Public ReadOnly Property KeyExist As Boolean
        Get
            Return _keyexist
        End Get
    End Property
    ''' <summary>
    ''' Returns the MAC of the first IP-enabled adapter in WMI enumeration order, or an empty string
    ''' if there is none. On any WMI exception it returns the current user name instead, so PCID
    ''' then depends on the logged-in user.
    ''' </summary>
    Function GetMacAddress() As String
        Try
            Dim objMgtClass As New Management.ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim objMgtCol As Management.ManagementObjectCollection = objMgtClass.GetInstances()
            For Each objMgtObj As Management.ManagementObject In objMgtCol
                If CBool(objMgtObj("IPEnabled")) = True Then
                    Return objMgtObj("MacAddress").ToString
                End If
            Next
            Return String.Empty
        Catch ex As Exception
            Return My.User.Name
        End Try

    End Function

    ''' <summary>
    ''' Keeps overwriting strProcessor, so with several processors the last one enumerated wins. A
    ''' missing ProcessorID value throws inside the loop, and that, like any WMI failure, falls back
    ''' to the computer name.
    ''' </summary>
    Function GetProcessorID() As String
        Dim objMOS As ManagementObjectSearcher
        Dim objMOC As ManagementObjectCollection
        Dim objMO As ManagementObject
        Dim strProcessor As String
        Try
            'Win32_Processor class
            objMOS = New ManagementObjectSearcher("Select * from Win32_Processor")
            objMOC = objMOS.Get()
            strProcessor = String.Empty
            'Check for each processor
            For Each objMO In objMOC
                strProcessor = objMO("ProcessorID").ToString
            Next
            Return strProcessor
        Catch ex As Exception
            Return My.Computer.Name
        End Try

    End Function


    ''' <summary>
    ''' Encodes the text as ASCII (non-ASCII characters become '?'), hashes it with MD5 and renders
    ''' it as uppercase hex, because Hex yields uppercase. The result is always 32 characters.
    ''' </summary>
    Public Function MD5StringHash(ByVal strString As String) As String
        Dim theMd5 As New MD5CryptoServiceProvider
        Dim data() As Byte
        Dim arrHashedBytes() As Byte
        Dim s_MD5Hash As String = ""
        Dim s_Temp As String = ""
        Dim i As Integer
        Dim iLen As Integer

        data = System.Text.Encoding.ASCII.GetBytes(strString)
        arrHashedBytes = theMd5.ComputeHash(data)
        iLen = arrHashedBytes.Length - 1
        For i = 0 To iLen
            s_Temp = Hex(arrHashedBytes(i))
            ' Pads single-digit bytes, for example 0x0A gives "A" and becomes "0A". Every byte
            ' must take exactly two characters, or the fixed Substring offsets used in
            ' CheckOffline would shift.
            If Len(s_Temp) = 1 Then
                s_Temp = "0" & s_Temp
            End If
            s_MD5Hash = s_MD5Hash & s_Temp
        Next i

        Return s_MD5Hash
    End Function


    Public ReadOnly Property PCID As String
        Get
            ' Recomputed on every read, so each access queries WMI twice and hashes three times.
            Return MD5StringHash(MD5StringHash(GetMacAddress) & MD5StringHash(GetProcessorID))
        End Get
    End Property

    Public ReadOnly Property Licensed As Boolean
        Get
            ' Needs the Licensed flag plus either UnlimitedRunTime or an expiry still in the
            ' future. Before any successful check all flags are False, so this is False.
            If (Feature(Features.UnlimitedRunTime) Or (ExpireDate.Subtract(Now()).TotalSeconds > 0)) And Feature(Features.Licensed) = True Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property
    Public ReadOnly Property TestLicense As Boolean
        Get
            ' Uses the same time rule but requires the Licensed flag to be clear. Before any check
            ' the default Date makes the difference negative, so this is False.
            If (Feature(Features.UnlimitedRunTime) Or (ExpireDate.Subtract(Now()).TotalSeconds > 0)) And Feature(Features.Licensed) = False Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property


    Public ReadOnly Property Feature(ByVal featureID As Features) As Boolean
        Get
            ' Out-of-range IDs, for example 20 or -1, return False instead of throwing.
            If featureID < 20 And featureID > -1 Then
                Return _feature(featureID)
            Else
                Return False
            End If
        End Get
    End Property
    Private _expiredate As Date
    Public ReadOnly Property ExpireDate As Date
        Get
            Return _expiredate
        End Get
    End Property

    ''' <summary>
    ''' Values are positions in _feature. Unnamed positions such as 2 still receive flags from a
    ''' key.
    ''' </summary>
    Public Enum Features
        UnlimitedRunTime = 0
        Licensed = 1
        ' undefined
        CGA = 3
        ' undefined
        TrialLicense = 19
    End Enum

    ''' <summary>
    ''' Chooses what the expected hash is bound to: standard uses the machine's PCID, and company
    ''' uses the customer ID and name.
    ''' </summary>
    Enum LicenseMode
        standard = 0            'single KEY
        company = 1             'multiple Key (PCID independend, static)
    End Enum

    ''' <summary>
    ''' Compares only the first eight hex digits and sets no module state. Its standard mode hashes
    ''' PCID together with the service name.
    ''' </summary>
    Function CheckKey___OLD(pLicenseMode As LicenseMode, pResponse As String, pKunde As String, pServiceName As String, pKundeName As String) As Boolean
        If (Not String.IsNullOrWhiteSpace(pResponse)) And (Not String.IsNullOrWhiteSpace(pKunde)) And (Not String.IsNullOrWhiteSpace(pServiceName)) Then

            Dim tocheck As String = Nothing
            Select Case pLicenseMode

                Case LicenseMode.standard
                    tocheck = ProductName & MD5StringHash(PCID & pServiceName) & pKunde

                Case LicenseMode.company
                    tocheck = ProductName & MD5StringHash(MD5StringHash(pKunde) & MD5StringHash(pKunde)) & pKunde

            End Select


            ' Substring(0, 8) throws ArgumentOutOfRangeException when pResponse has fewer than
            ' eight characters.
            If MD5StringHash(tocheck).Substring(0, 8) = pResponse.Substring(0, 8) Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Uses company mode when a customer name is given and machine-bound standard mode otherwise.
    ''' The answer comes from Licensed, so it reflects whatever flags and expiry CheckOffline left
    ''' behind.
    ''' </summary>
    Public Function CheckKey(pResponse As String, pKunde As String, pKundeName As String) As Boolean
        Dim mod_ As LicenseMode = LicenseMode.standard
        If Not String.IsNullOrEmpty(pKundeName) Then
            mod_ = LicenseMode.company
        End If
        CheckOffline(mod_, pResponse, pKunde, pKundeName)

        If Licensed Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the expected key as the MD5 of a mode-specific string. It accepts the response when
    ''' the first eight hex digits match, then decodes feature flags from bit differences and the
    ''' expiry date from XORed digits. The response must be all hex and at least 32 characters, or
    ''' the parsing and Substring calls throw.
    ''' </summary>
    Sub CheckOffline(pLicenseMode As LicenseMode, pResponse As String, pKunde As String, pKundeName As String)


        If Not String.IsNullOrEmpty(pResponse) Then
            _keyexist = Not String.IsNullOrEmpty(pResponse)
            Dim tocheck As String
            Select Case pLicenseMode

                Case LicenseMode.standard
                    tocheck = ProductName & MD5StringHash(PCID) & pKunde
                Case LicenseMode.company
                    ' Company mode cannot bind to an empty customer ID. It exits before any flag
                    ' or date is touched.
                    If String.IsNullOrEmpty(pKunde) Then
                        _isvalid = False
                        Exit Sub
                    End If
                    tocheck = ProductName & MD5StringHash(MD5StringHash(pKunde) & MD5StringHash(pKundeName)) & pKunde

            End Select
            Dim myFeature() As Boolean = {False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False}

            Dim responseKey As String = MD5StringHash(tocheck)
            Dim responseKeyN As System.Numerics.BigInteger = System.Numerics.BigInteger.Abs(BigInteger.Parse(responseKey, System.Globalization.NumberStyles.HexNumber))
            If pResponse.Substring(0, 8) = responseKey.Substring(0, 8) Then
                'Vergleich von Feature:
                _isvalid = True

                ' A HexNumber parse reads a leading digit of 8 to F as a set sign bit, so either
                ' value may come out negative.
                Dim key As System.Numerics.BigInteger = BigInteger.Parse(pResponse, System.Globalization.NumberStyles.HexNumber)
                Dim keyMD5 As System.Numerics.BigInteger = BigInteger.Parse(responseKey, System.Globalization.NumberStyles.HexNumber)

                Dim featureheader As BigInteger = BigInteger.Parse(responseKey.Substring(14), System.Globalization.NumberStyles.HexNumber)

                Dim timestampKey As System.Numerics.BigInteger = BigInteger.Parse(pResponse.Substring(14), System.Globalization.NumberStyles.HexNumber)

                ' IntToBin yields the magnitude's bits, so the lengths vary. A leading hex digit
                ' of 1 to 7 gives at most 127 bits, and a leading digit of 8 to F gives up to 128.
                Dim keyN As String = IntToBin(keyMD5)
                Dim keyNS As String = IntToBin(key)
                'letzten 5 Bytes need to shift to fit length
                Dim b As Integer = 127 - keyN.Length
                ' l works out to keyN.Length - 96. For example, 127 bits give b = 0 and l = 31, so
                ' bits 31 to 50 from the left are compared.
                Dim l As Integer = 31 - b
                Dim ki As Integer
                Dim pi As Integer
                Dim pr As Integer


                For i = 0 To 19
                    ' A flag is set where the expected and supplied bit strings differ at the same
                    ' offset from their own left ends.
                    _feature(i) = (keyN.Substring(l + i, 1) <> keyNS.Substring(l + i, 1))
                Next

                Dim retY(7) As Integer
                'now the time
                For i = 0 To 7 Step 2
                    ki = Integer.Parse(responseKey.Substring(24 + i, 2), System.Globalization.NumberStyles.HexNumber)
                    pi = Integer.Parse(pResponse.Substring(24 + i, 2), System.Globalization.NumberStyles.HexNumber)
                    pr = ki Xor pi
                    retY(i) = pr \ 16
                    retY(i + 1) = pr Mod 16
                Next

                ' A nibble above 9 produces two characters here, which makes the following
                ' ParseExact fail.
                _timestamp = retY(0).ToString & retY(1).ToString & "." & retY(2).ToString & retY(3).ToString & "." & retY(4).ToString & retY(5).ToString & retY(6).ToString & retY(7).ToString()
                ' With a Nothing provider the current culture is used. An invalid day or month
                ' throws FormatException out of CheckOffline.
                _expiredate = Date.ParseExact(_timestamp, "dd.MM.yyyy", Nothing)

            Else
                _isvalid = False


            End If

        Else
            _isvalid = False

        End If

    End Sub

    ''' <summary>
    ''' Always checks in company mode. A null response clears validity, and a response shorter than
    ''' nine characters returns early with an optional message. Passing the length check does not
    ''' guarantee the 32 characters CheckOffline needs.
    ''' </summary>
    Public Sub Initialize(pKunde As String, response As String, pServiceName As String, pkundeName As String, Optional silent As Boolean = False)
        If IsNothing(response) Then
            _isvalid = False
            Exit Sub

        Else
            If response.Length < 9 Then
                If Not silent Then MsgBox("NOK: LK too short: " & response.ToString)
                Exit Sub

            End If
        End If
        CheckOffline(LicenseMode.company, response, pKunde, pkundeName)
        If (Licensed) And (Not silent) Then
            ' Shown only when Licensed holds after the check and silent is False.
            MsgBox("Licensed for: " & pkundeName & "    " & _expiredate)
        End If


    End Sub

    Public Function Initialize_old(pKunde As String, pPassword As String, pServiceName As String) As String


        Dim sKey As String = Nothing

        ' Standard-mode binding string that includes the service name, as in CheckKey___OLD.
        Dim tocheck As String = ProductName & MD5StringHash(PCID & pServiceName) & pKunde
        Dim objWebClient As New WebClient()

        Dim myFeature() As Boolean = {False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False, False}
        Dim i As Integer
        Dim result As Object

        For i = 0 To 19
            myFeature(i) = 0
        Next
        Try
            ' This ServicePointManager setting is process-wide and affects every later HTTP
            ' request.
            ServicePointManager.Expect100Continue = False

            If IsNothing(result) Then
                sKey = Nothing
            Else
                sKey = result.licenseKey
            End If


        Catch ex As Exception

        End Try

        If IsNothing(sKey) Then
            Return Nothing


        Else

            Dim responseKey As String = MD5StringHash(tocheck)
            Dim responseKeyN As System.Numerics.BigInteger = System.Numerics.BigInteger.Abs(BigInteger.Parse(responseKey, System.Globalization.NumberStyles.HexNumber))

            If IsNothing(sKey) Then
                _isvalid = False
                Return Nothing
            ElseIf sKey.Length < 9 Then
                Return Nothing
            Else

                ' Decodes flags and date exactly as in CheckOffline. sKey is returned whether or
                ' not the prefix matched.
                If sKey.Substring(0, 8) = responseKey.Substring(0, 8) Then
                    'Vergleich von Feature:
                    _isvalid = True
                    Dim key As System.Numerics.BigInteger = BigInteger.Parse(sKey, System.Globalization.NumberStyles.HexNumber)
                    Dim keyMD5 As System.Numerics.BigInteger = BigInteger.Parse(responseKey, System.Globalization.NumberStyles.HexNumber)

                    Dim featureheader As BigInteger = BigInteger.Parse(responseKey.Substring(14), System.Globalization.NumberStyles.HexNumber)
                    Dim timestampKey As System.Numerics.BigInteger = BigInteger.Parse(sKey.Substring(14), System.Globalization.NumberStyles.HexNumber)

                    Dim keyN As String = IntToBin(keyMD5)
                    Dim keyNS As String = IntToBin(key)
                    'letzten 5 Bytes need to shift to fit length
                    Dim b As Integer = 127 - keyN.Length
                    Dim l As Integer = 31 - b
                    Dim ki As Integer
                    Dim pi As Integer
                    Dim pr As Integer


                    For i = 0 To 19
                        _feature(i) = (keyN.Substring(l + i, 1) <> keyNS.Substring(l + i, 1))
                    Next

                    Dim retY(7) As Integer
                    'now the time
                    For i = 0 To 7 Step 2
                        ki = Integer.Parse(responseKey.Substring(24 + i, 2), System.Globalization.NumberStyles.HexNumber)
                        pi = Integer.Parse(sKey.Substring(24 + i, 2), System.Globalization.NumberStyles.HexNumber)
                        pr = ki Xor pi
                        retY(i) = pr \ 16
                        retY(i + 1) = pr Mod 16
                    Next

                    _timestamp = retY(0).ToString & retY(1).ToString & "." & retY(2).ToString & retY(3).ToString & "." & retY(4).ToString & retY(5).ToString & retY(6).ToString & retY(7).ToString()
                    _expiredate = Date.ParseExact(_timestamp, "dd.MM.yyyy", Nothing)
                Else
                    _isvalid = False
                End If
                Return sKey

            End If
        End If


    End Function

    ''' <summary>
    ''' Builds the binary digits with the most significant bit first, and zero yields "0". For a
    ''' negative input the absolute remainder and truncating Divide produce the magnitude's bits, so
    ''' 6 and -6 both give "110".
    ''' </summary>
    Private Function IntToBin(ByVal IntegerNumber As Numerics.BigInteger) As String
        Dim RestNumber As BigInteger = 0
        IntToBin = "" 'loeschen eventl. bestehender Resultate
        Dim tmp As BigInteger = IntegerNumber

        Do
            RestNumber = BigInteger.Abs(tmp Mod 2)
            IntToBin = RestNumber.ToString() + IntToBin
            tmp = BigInteger.Divide(tmp, 2) 'Ganzzahldivision wegen Mod002
        Loop While Not tmp = 0

    End Function

    ''' <summary>
    ''' Reads the digits from right to left, weighting each one by 2^(i-1). For example, "110" gives
    ''' 0*1 + 1*2 + 1*4 = 6.
    ''' </summary>
    Private Function BinToInt(ByVal BinaryNumber As String) As BigInteger
        Dim binLength As Integer = Len(BinaryNumber)
        Dim result As Numerics.BigInteger = New BigInteger(0)
        For i = 1 To binLength
            ' The ^ operator returns a Double, so each weight is exact only while it fits in a
            ' Double's 53-bit mantissa.
            result += New BigInteger(Val(Mid(BinaryNumber, binLength - i + 1, 1)) * (2 ^ (i - 1)))
        Next
        Return result
    End Function

End Module
