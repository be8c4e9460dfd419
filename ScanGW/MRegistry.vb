Imports Microsoft.Win32

Public Module MRegistry

    Private Const RegistryBase As String = "SOFTWARE\TELMEDOR\ScanGWK\"
    ''' <summary>
    ''' Opens or creates, with write access, the key named after the service's display name, so each
    ''' service instance keeps its own log level, scanners and alias. Creation happens when the
    ''' module is first touched, so that first access needs write access to HKLM.
    ''' </summary>
    Public regKey As RegistryKey = Registry.LocalMachine.CreateSubKey(RegistryBase & Service1.GetDisplayServiceName())
    ''' <summary>
    ''' Unlike regKey, this key does not include the service name, so every service instance reads
    ''' and writes the same global parameters.
    ''' </summary>
    Public regParameterKey As RegistryKey = Registry.LocalMachine.CreateSubKey(RegistryBase & "parameters")

    ' Dictionary of all possible global parameters with their default value
    ' If a null is used as data for the default value the parameter will not be initialized
    Private parameterDefaultValues As Dictionary(Of String, String) = _
        New Dictionary(Of String, String) From {
            {"CALL_TRANSACTION_FROM_TABLE", "CALL_TRANSACTION_FROM_TABLE"}
        }

    ''' <summary>
    ''' Liest den Licence Type aus der Registry
    ''' </summary>
    Public ReadOnly Property LicType() As String
        Get
            Try
                ' Any failure to open or read, such as a missing key or no write access, gives
                ' "NONE". A missing LicType value under an existing key gives Nothing instead.
                Return CType(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegistryBase, True).GetValue("LicType"), String)
            Catch ex As Exception
                Return "NONE"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Convert a string to ELogLevel
    ''' </summary>
    ''' <param name="pLogLevel">String to convert</param>
    ''' <returns>ELogLevel</returns>
    Public Function ConvertLogLevel(ByVal pLogLevel As String) As ELogLevel

        If IsNothing(pLogLevel) Then
            Return ELogLevel.None
        End If

        ' This check has to come before Substring(0, 1), which throws on an empty string.
        If pLogLevel.Length <= 0 Then
            Return ELogLevel.None
        End If

        ' Only the first character counts and case is ignored, so "Warn" gives Warnings and "3x"
        ' gives Information. Anything unmatched gives None.
        Select Case (pLogLevel.ToUpper().Substring(0, 1))
            Case "N", "0"
                Return ELogLevel.None
            Case "E", "1"
                Return ELogLevel.Errors
            Case "W", "2"
                Return ELogLevel.Warnings
            Case "I", "3"
                Return ELogLevel.Information
            Case "A", "4"
                Return ELogLevel.All
        End Select

        Return ELogLevel.None

    End Function

    ''' <summary>
    ''' Convert a ELogLevel to string
    ''' </summary>
    ''' <param name="pLogLevel">ELogLevel to convert</param>
    ''' <returns>String representation of pLogLevel</returns>
    Public Function ConvertLogLevel(ByVal pLogLevel As ELogLevel) As String

        ' A value outside the enum matches no case and returns Nothing.
        Select Case pLogLevel
            Case ELogLevel.None
                Return "n"
            Case ELogLevel.Errors
                Return "e"
            Case ELogLevel.Warnings
                Return "w"
            Case ELogLevel.Information
                Return "i"
            Case ELogLevel.All
                Return "a"
        End Select

    End Function

    ''' <summary>
    ''' Represents the entry for the log level
    ''' </summary>
    Public Property LogLevel() As ELogLevel
        Get
            Try
                ' The whole value is compared, not just its first letter, so "warn" gives None
                ' here. A missing value makes ToUpper throw, and the Catch turns that into None.
                Select Case CType(regKey.GetValue("loglevel"), String).ToUpper()
                    Case "N", "0"
                        Return ELogLevel.None
                    Case "E", "1"
                        Return ELogLevel.Errors
                    Case "W", "2"
                        Return ELogLevel.Warnings
                    Case "I", "3"
                        Return ELogLevel.Information
                    Case "A", "4"
                        Return ELogLevel.All
                End Select

                Return ELogLevel.None
            Catch ex As Exception
                Return ELogLevel.None
            End Try

        End Get
        Set(ByVal value As ELogLevel)
            ' These single lowercase letters are the codes the getter and ConvertLogLevel(String)
            ' read back.
            Select Case value
                Case ELogLevel.None
                    regKey.SetValue("loglevel", "n", RegistryValueKind.String)
                Case ELogLevel.Errors
                    regKey.SetValue("loglevel", "e", RegistryValueKind.String)
                Case ELogLevel.Warnings
                    regKey.SetValue("loglevel", "w", RegistryValueKind.String)
                Case ELogLevel.Information
                    regKey.SetValue("loglevel", "i", RegistryValueKind.String)
                Case ELogLevel.All
                    regKey.SetValue("loglevel", "a", RegistryValueKind.String)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Represents the entry for the global service alias
    ''' </summary>
    Public Property ServiceAlias() As String
        Get
            Try
                Return CType(regKey.GetValue("alias"), String)
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' Gives a list of all scanner which are registered in the registry
    ''' </summary>
    Public ReadOnly Property ScannerIdentifiers() As List(Of String)
        Get
            Try
                Dim i As Integer
                Dim result As New List(Of String)
                ' CreateSubKey makes "scanner" if it is missing, so even a read needs write access
                ' and may add the key.
                Dim k As RegistryKey = regKey.CreateSubKey("scanner")
                Dim arr() As String = k.GetSubKeyNames()

                For i = 0 To arr.Length - 1
                    result.Add(arr(i))
                Next i

                Return result
            Catch ex As Exception
                Return New List(Of String)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gives a list of all manual scanners which are registered in the registry
    ''' </summary>
    Public ReadOnly Property ManualScanners() As List(Of Scanner)
        Get
            Try

                Dim entry As Scanner
                Dim k As RegistryKey = regKey.CreateSubKey("scanner")
                Dim result As New List(Of Scanner)
                For Each s As String In k.GetSubKeyNames
                    ' CreateSubKey is used for reading too, so it opens each existing scanner key
                    ' writable.
                    Dim sc As RegistryKey = k.CreateSubKey(s)

                    Dim ip As Object = sc.GetValue("ipaddress")
                    Dim port As Object = sc.GetValue("port")

                    ' Scanners with no ipaddress value, or an empty one, are skipped. Scanners
                    ' only lists every subkey.
                    If Not String.IsNullOrEmpty(ip) Then
                        entry = New Scanner()
                        entry.ScannerId = s
                        entry.WebService = CType(sc.GetValue("webservice"), String)
                        entry.IpAddress = CType(sc.GetValue("ipaddress"), String)
                        entry.Port = CType(sc.GetValue("port"), String)
                        result.Add(entry)
                    End If
                    sc.Close()
                Next
                k.Close()

                Return result
            Catch ex As Exception
                Return New List(Of Scanner)
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Gives a list of all configurated scanners
    ''' </summary>
    ''' <returns>List of scanners</returns>
    Public ReadOnly Property Scanners() As List(Of Scanner)
        Get
            Try
                Dim entry As Scanner
                Dim result As New List(Of Scanner)
                Dim k As RegistryKey = regKey.CreateSubKey("scanner")
                For Each s As String In k.GetSubKeyNames
                    Dim sc As RegistryKey = k.CreateSubKey(s)
                    entry = New Scanner()
                    entry.ScannerId = s
                    entry.WebService = CType(sc.GetValue("webservice"), String)
                    entry.IpAddress = CType(sc.GetValue("ipaddress"), String)
                    entry.Port = CType(sc.GetValue("port"), String)
                    result.Add(entry)
                    sc.Close()
                Next
                k.Close()

                Return result
            Catch ex As Exception
                Return New List(Of Scanner)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Gives the webservice of the given scanner
    ''' </summary>
    ''' <param name="pScannerName">Name of the scanners</param>
    ''' <value>WebserviceUrl</value>
    ''' <returns>WebserviceUrl</returns>
    Public ReadOnly Property WebService(ByVal pScannerName As String) As String
        Get
            Try
                ' An unknown scanner name, with no subkey to open, or a null name throws and
                ' returns "".
                Return CType(regKey.CreateSubKey("scanner").OpenSubKey(pScannerName).GetValue("webservice"), String)
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    Public Property LicenceKey() As String
        Get
            Try
                ' Reads the base key shared by all services. Convert.ToString turns a missing
                ' value into an empty string rather than Nothing.
                Return Convert.ToString(Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RegistryBase).GetValue("licencekey"))
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            regKey.SetValue("licencekey", value, RegistryValueKind.String)
        End Set
    End Property

    Public Property Kunde() As String
        Get
            Try
                Return Convert.ToString(Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RegistryBase).GetValue("CIDK"))
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            regKey.SetValue("CIDK", value, RegistryValueKind.String)
        End Set
    End Property

    Public Property KundeName() As String
        Get
            Try
                Return Convert.ToString(Microsoft.Win32.Registry.LocalMachine.CreateSubKey(RegistryBase).GetValue("costumer"))
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            regKey.SetValue("costumer", value, RegistryValueKind.String)
        End Set
    End Property

    ''' <summary>
    ''' Gives the default value of the given global Parameter.
    ''' </summary>
    Public Function GetParameterDefaultValue(ByVal name As GlobalParameter) As String
        Return GetParameterDefaultValue(name.ToString())
    End Function

    ''' <summary>
    ''' Gives the default value of the given global Parameter.
    ''' </summary>
    Public Function GetParameterDefaultValue(ByVal name As String) As String

        Try
            ' An unknown or null name makes the indexer throw, and that is turned into Nothing.
            Return parameterDefaultValues(name)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Checks if the Global Parameter has a default value.
    ''' </summary>
    Public Function IsGlobalParameterWithDefault(ByVal name As String)
        Return parameterDefaultValues.ContainsKey(name)
    End Function

    ''' <summary>
    ''' Gives the value of a global parameter. 
    ''' If no parameter value is assigend, the default value will be returned.
    ''' </summary>
    Public Function GetGlobalParameter(ByVal name As GlobalParameter) As String

        Return GetGlobalParameter(name.ToString())

    End Function

    ''' <summary>
    ''' Gives the value of a global parameter. 
    ''' If no parameter value is assigend, the default value will be returned.
    ''' </summary>
    Public Function GetGlobalParameter(ByVal name As String) As String


        Dim value As Object = regParameterKey.GetValue(name)

        ' The default is used only when the value is absent. A stored empty string counts as set
        ' and is returned as is.
        If IsNothing(value) Then
            value = GetParameterDefaultValue(name)
        End If

        Return value

    End Function

    ''' <summary>
    ''' Sets the value of a global parameter.
    ''' </summary>
    Public Sub SetGlobalParameter(ByVal name As GlobalParameter, ByVal value As String)

        SetGlobalParameter(name.ToString(), value)

    End Sub

    ''' <summary>
    ''' Sets the value of a global parameter
    ''' </summary>
    Public Sub SetGlobalParameter(ByVal name As String, ByVal value As String)

        ' Passing a null value throws. The String value is stored as REG_SZ.
        regParameterKey.SetValue(name, value)
        ' Flush writes the change through right away, so other processes reading the shared key
        ' see it.
        regParameterKey.Flush()

    End Sub

    ''' <summary>
    ''' Deletes a value in the global parameter registry
    ''' </summary>
    Public Sub DeleteGlobalParameter(ByVal name As GlobalParameter)

        ' This overload throws ArgumentException when the value does not exist. The String
        ' overload ignores that case and also flushes.
        regParameterKey.DeleteValue(name.ToString())

    End Sub

    ''' <summary>
    ''' Deletes a value in the global parameter registry
    ''' </summary>
    Public Sub DeleteGlobalParameter(ByVal name As String)

        regParameterKey.DeleteValue(name, False)
        regParameterKey.Flush()

    End Sub

    ''' <summary>
    ''' Gives back a list of all keys
    ''' </summary>
    Public Function GetGlobalParameterNames() As List(Of String)

        ' Stored names come first, then each enum name not already stored. For example, if only
        ' "X" is stored, the result is {"X", "CALL_TRANSACTION_FROM_TABLE"}.
        Dim values As List(Of String) = regParameterKey.GetValueNames().ToList()

        For Each a As String In [Enum].GetNames(GetType(GlobalParameter))
            If Not values.Contains(a) Then
                values.Add(a)
            End If
        Next

        Return values

    End Function

    ''' <summary>
    ''' Gives back a list of all parameters
    ''' </summary>
    Public Function GetGlobalParameters() As Dictionary(Of String, String)

        Dim values As New Dictionary(Of String, String)

        For Each value As String In GetGlobalParameterNames()
            ' Add throws on a duplicate key, so this relies on the duplicate check in
            ' GetGlobalParameterNames.
            values.Add(value, GetGlobalParameter(value))
        Next

        Return values

    End Function

    ''' <summary>
    ''' GlobalParameter - Default value: CALL_TRANSACTION_FROM_TABLE
    ''' </summary>
    Public Enum GlobalParameter
        ''' <summary>
        ''' Member names become registry value names through ToString, so renaming a member stops it
        ''' from finding values already stored under the old name.
        ''' </summary>
        CALL_TRANSACTION_FROM_TABLE
    End Enum

    ''' <summary>
    ''' Represents a possible log level
    ''' </summary>
    Public Enum ELogLevel
        ''' <summary>
        ''' Declaration order gives the values 0 to 4, which match the digit codes "0" to "4"
        ''' accepted by the readers.
        ''' </summary>
        None
        Errors
        Warnings
        Information
        All
    End Enum

    ''' <summary>
    ''' Represents a table name
    ''' 
    ''' Default: CALL_TRANSACTION_FROM_TABLE
    ''' </summary>
    Public Property CALL_TRANSACTION_FROM_TABLE() As String
        Get

            ' Return the default value if it is not initialized
            Dim value As String = GetGlobalParameter("CALL_TRANSACTION_FROM_TABLE")

            ' GetGlobalParameter already falls back to the dictionary default, so this branch is
            ' reached only when that dictionary has no entry for the name.
            If IsNothing(value) Then
                Return "CALL_TRANSACTION_FROM_TABLE"
            Else
                Return value
            End If

        End Get
        Set(ByVal value As String)
            SetGlobalParameter("CALL_TRANSACTION_FROM_TABLE", value)
        End Set
    End Property


End Module
