Imports System.Runtime.InteropServices

Module modPortList

    ' native win32 definitions
    Structure SP_DEVINFO_DATA '12 / 20
        ''' <summary>
        ''' This must be set to the marshalled size of the structure before SetupDiEnumDeviceInfo.
        ''' Because Reserved is an IntPtr, that size depends on pointer width, so it is computed
        ''' with Marshal.SizeOf at run time.
        ''' </summary>
        Public MySize As Integer
        Public ClassGuid As Guid
        Public Flags As Integer
        Public Reserved As IntPtr
    End Structure
    Public Const INVALID_HANDLE_VALUE As Long = -1
    Public Enum DEVICEFLAGS
        ''' <summary>
        ''' DIGCF_PRESENT is the only flag used below, and it limits the list to devices currently
        ''' present.
        ''' </summary>
        DIGCF_PRESENT = 2
        DIGCF_ALLCLASSES = 4
        DIGCF_PROFILE = 8
        DIGCF_DEVICEINTERFACE = &H10
    End Enum
    ' win32 API calls
    Declare Function SetupDiGetClassDevs Lib "setupapi.dll" Alias "SetupDiGetClassDevsA" (ByRef ClassGuid As Guid, ByVal Enumerator As String, ByVal hwndParent As IntPtr, ByVal flags As UInt32) As IntPtr
    Declare Function SetupDiDestroyDeviceInfoList Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr) As Integer
    Declare Function SetupDiGetDeviceRegistryProperty Lib "setupapi.dll" Alias "SetupDiGetDeviceRegistryPropertyA" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInfoData As SP_DEVINFO_DATA, ByVal aProperty As UInt32, ByRef PropertyRegDataType As Int32, ByVal PropertyBuffer As String, ByVal PropertyBufferSize As UInt32, ByRef RequiredSize As UInt32) As Boolean
    Declare Function SetupDiEnumDeviceInfo Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByVal MemberIndex As Int32, ByRef DeviceInfoData As SP_DEVINFO_DATA) As Boolean


    Public Enum SetupErrors
        ERROR_INSUFFICIENT_BUFFER = 122
        ERROR_INVALID_DATA = 13
        ERROR_NO_MORE_ITEMS = 259
    End Enum

    Public Enum DEVICEPROPERTYINDEX
        SPDRP_DEVICEDESC = &H0
        SPDRP_HARDWAREID = &H1
        SPDRP_COMPATIBLEIDS = &H2
        SPDRP_SERVICE = &H4
        SPDRP_CLASS = &H7
        SPDRP_CLASSGUID = &H8
        SPDRP_DRIVER = &H9
        SPDRP_CONFIGFLAGS = &HA
        SPDRP_MFG = &HB
        SPDRP_FRIENDLYNAME = &HC
        SPDRP_LOCATION_INFORMATION = &HD
        SPDRP_PHYSICAL_DEVICE_OBJECT_NAME = &HE
        SPDRP_CAPABILITIES = &HF
        SPDRP_UI_NUMBER = &H10
        SPDRP_UPPERFILTERS = &H11
        SPDRP_LOWERFILTERS = &H12
        SPDRP_BUSTYPEGUID = &H13
        SPDRP_LEGACYBUSTYPE = &H14
        SPDRP_BUSNUMBER = &H15
        SPDRP_ENUMERATOR_NAME = &H16
        SPDRP_SECURITY = &H17
        SPDRP_SECURITY_SDS = &H18
        SPDRP_DEVTYPE = &H19
        SPDRP_EXCLUSIVE = &H1A
        SPDRP_CHARACTERISTICS = &H1B
        SPDRP_ADDRESS = &H1C
    End Enum
    Public Enum REGPROPERTYTYPES
        REG_SZ = 1
        REG_EXPAND_SZ = 2
        REG_BINARY = 3
        REG_DWORD_LITTLE_ENDIAN = 4   ' (same as REG_DWORD)
        REG_DWORD_BIG_ENDIAN = 5
        REG_DWORD = REG_DWORD_LITTLE_ENDIAN
        REG_MULTI_SZ = 7
    End Enum

    ' win32 registry calls to generate serialnumber
    ' when using win7, the serial number generated is also chipset dependant!
    Declare Function SetupDiOpenDevRegKey Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, _
        ByRef DeviceInfoData As SP_DEVINFO_DATA, _
        ByVal Scope As UInt32, _
        ByVal HwProfile As UInt32, _
        ByVal KeyType As UInt32, _
      ByVal samDesired As Int32) As IntPtr

    Public Const DICS_FLAG_GLOBAL As Long = 1
    Public Const DIREG_DEV As Long = &H1
    Private Const READ_CONTROL = &H20000
    Private Const KEY_QUERY_VALUE As Integer = &H1
    Private Const KEY_SET_VALUE As Integer = &H2
    Private Const KEY_CREATE_SUB_KEY As Integer = &H4
    Private Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Private Const KEY_NOTIFY As Integer = &H10
    Private Const KEY_CREATE_LINK As Integer = &H20
    ''' <summary>
    ''' Combines the read access bits and clears the create bits, which are not set anyway:
    ''' &amp;H20000 Or &amp;H1 Or &amp;H8 Or &amp;H10 gives &amp;H20019.
    ''' </summary>
    Public Const KEY_READ As Integer = (((READ_CONTROL Or KEY_QUERY_VALUE Or _
    KEY_ENUMERATE_SUB_KEYS Or KEY_NOTIFY) And (Not _
    KEY_CREATE_SUB_KEY)) And (Not KEY_CREATE_LINK))

    Declare Function RegQueryValueEx Lib "advapi32" Alias "RegQueryValueExA" (ByVal hKey As IntPtr, ByVal lpValueName As String, _
        ByVal lpReserved As IntPtr, ByRef lpType As IntPtr, ByVal lpData As String, ByRef lpcbData As IntPtr) As Integer

    Declare Function RegCloseKey Lib "advapi32" (ByVal hKey As IntPtr) As Integer

    ''' <summary>
    ''' Reads one device registry property as a string. A first call with no buffer and size 0 fills
    ''' in the property type and required length; its expected failure ERROR_INSUFFICIENT_BUFFER
    ''' leads to a second call with a buffer of that length. A missing property
    ''' (ERROR_INVALID_DATA), or a first call that succeeds, gives an empty string, and any other
    ''' failure throws.
    ''' </summary>
    Private Function GetSetupRegSetting(ByVal hDevInfo As IntPtr, ByVal DID As SP_DEVINFO_DATA, ByVal RegSetting As Integer) As String
        Dim okdataRegSetting As Boolean = False
        Dim returnvalue As String = ""
        Dim buffer As String = ""
        Dim length As Integer
        Dim dataRegSetting As Integer
        Dim requiredLength As Integer
        Dim Win32Err As SetupErrors
        Dim ex As Exception

        okdataRegSetting = SetupDiGetDeviceRegistryProperty(hDevInfo, DID, RegSetting, dataRegSetting, Nothing, 0, length)

        If okdataRegSetting = False Then
            Win32Err = Err.LastDllError
            If Win32Err = SetupErrors.ERROR_INSUFFICIENT_BUFFER Then
                ' Registry property retrieved
                Select Case dataRegSetting
                    ' String-like types are read straight into a null-filled string buffer of the
                    ' reported length.
                    Case REGPROPERTYTYPES.REG_SZ, REGPROPERTYTYPES.REG_EXPAND_SZ, REGPROPERTYTYPES.REG_BINARY, REGPROPERTYTYPES.REG_MULTI_SZ
                        ' variable convert to string
                        buffer = StrDup(length, vbNullChar)

                        Try
                            okdataRegSetting = SetupDiGetDeviceRegistryProperty(hDevInfo, DID, RegSetting, dataRegSetting, buffer, Len(buffer), length)
                        Catch ex
                            MsgBox(ex.Message)
                        End Try
                    Case REGPROPERTYTYPES.REG_DWORD_LITTLE_ENDIAN, REGPROPERTYTYPES.REG_DWORD_BIG_ENDIAN
                        buffer = StrDup(length, vbNullChar)
                        okdataRegSetting = SetupDiGetDeviceRegistryProperty(hDevInfo, DID, RegSetting, dataRegSetting, buffer, Len(requiredLength), length)
                        buffer = requiredLength
                        requiredLength += 1
                    Case Else
                End Select
                If okdataRegSetting = True Then
                    ' The reported length includes the terminating null: "USB Serial (COM3)" gives
                    ' 18, and Left keeps the 17 visible characters.
                    returnvalue = Left(buffer, length - 1)  ' return datas, except ending zero char
                Else
                    Throw New Exception("Error while getting Registryproperty")
                End If
            ElseIf Win32Err = SetupErrors.ERROR_INVALID_DATA Then
                ' Registry Property don't exists for this device
            Else
                ' This exception and the one above end up in the On Error handler of
                ' getSerialPortlist.
                Throw New Exception("Error, can't get Registryproperty")   ' one error, raise exeption
            End If
        End If

        Return returnvalue

    End Function


    ''' <summary>
    ''' Lists present devices of the given setup class. For each device it reads the friendly-name
    ''' property and the PortName value from the device registry key. The device is kept only when
    ''' both are non-empty and the port name starts with "COM". Any error jumps to errHandler, which
    ''' returns the ports gathered so far.
    ''' </summary>
    Public Function getSerialPortlist(ByVal guid As Guid, Optional ByVal sort As Boolean = True) As ArrayList
        Dim deviceIndex As Integer
        Dim regkeynt As Long
        Dim result As Long
        Dim DeviceInfoData As SP_DEVINFO_DATA
        Dim buffer As String
        Dim bufferSize As Long
        Dim typ As Long
        Dim comPorts As New ArrayList
        Dim retValNt As Boolean
        Dim DevicePortName As String
        Dim DeviceFriendlyName As String
        Dim hDevInfo As IntPtr

        On Error GoTo errHandler

        ' Initialize the SP_DEVINFO_DATA structure.
        ' SP_DEVINFO_DATA structure
        DeviceInfoData = New SP_DEVINFO_DATA
        With DeviceInfoData
            .MySize = Marshal.SizeOf(GetType(SP_DEVINFO_DATA))
        End With

        ' get all devices which support serial.  the type for all serial ports is
        ' {86E0D1E0-8089-11D0-9CE4-08003E301F73}
        ' or use the description {4D36E978-E325-11CE-BFC1-08002BE10318}
        ' or use the description {4d36e978-e325-11ce-bfc1-08002be10318}
        hDevInfo = SetupDiGetClassDevs(guid, Nothing, Nothing, DEVICEFLAGS.DIGCF_PRESENT)

        ' An invalid device list handle yields an empty list.
        If hDevInfo = CType(INVALID_HANDLE_VALUE, IntPtr) Then
            Return comPorts
        End If

        ' enumerate device by index
        deviceIndex = 0
        Do
            DeviceFriendlyName = ""
            DevicePortName = ""

            ' enumerate devices.
            retValNt = SetupDiEnumDeviceInfo(hDevInfo, deviceIndex, DeviceInfoData)
            ' SetupDiEnumDeviceInfo fails once deviceIndex passes the last device, and that ends
            ' the loop.
            If retValNt = False Then Exit Do

            '
            ' retrieve the friendly name
            '
            DeviceFriendlyName = GetSetupRegSetting(hDevInfo, DeviceInfoData, DEVICEPROPERTYINDEX.SPDRP_FRIENDLYNAME)

            ' get the port name of the device from the registry key.
            regkeynt = SetupDiOpenDevRegKey(hDevInfo _
                                          , DeviceInfoData _
                                          , DICS_FLAG_GLOBAL _
                                          , 0 _
                                          , DIREG_DEV _
                                          , KEY_READ)

            If regkeynt <> INVALID_HANDLE_VALUE Then
                ' allocate stringbuffer
                buffer = StrDup(1024, Chr(0))

                ' allocate buffersize in bytes!
                bufferSize = 1024
                ' bufferSize goes in as the buffer size in bytes and comes back as the byte count
                ' actually stored.
                result = RegQueryValueEx(regkeynt, "PortName", IntPtr.Zero, typ, buffer, bufferSize)
                If result = 0 Then
                    ' A trailing null is dropped: "COM3" plus null gives bufferSize 5, character 5
                    ' is Chr(0), and Left keeps "COM3".
                    If bufferSize > 0 AndAlso Asc(Mid(buffer, bufferSize, 1)) = 0 Then  ' when using sys file, pName string is endZero (total string length - 1)
                        buffer = Left(buffer, bufferSize - 1)
                    Else                                        ' when using xp inf file, pName string is not endZero (total string length)
                        buffer = Left(buffer, bufferSize)
                    End If
                    DevicePortName = buffer

                End If
                ' The key is closed whether or not the query succeeded.
                result = RegCloseKey(regkeynt)
            End If

            ' add to array only if valid port name
            If (DeviceFriendlyName <> "") And (DevicePortName <> "") Then
                ' After trimming, CompareMethod.Text makes the "COM" prefix check
                ' case-insensitive, so "com5" is kept and "LPT1" is left out.
                If StrComp(Left(Trim(DevicePortName), 3), "COM", CompareMethod.Text) = 0 Then
                    ' The port name read from PortName is passed first and the friendly-name
                    ' property second.
                    comPorts.Add(New Comport(DevicePortName, DeviceFriendlyName))
                End If
            End If

            deviceIndex += 1
        Loop

        ' The device list is freed on the normal exit path.
        SetupDiDestroyDeviceInfoList(hDevInfo)

        Return comPorts


errHandler:
        ' This is reached through On Error, frees a device list that was opened and returns
        ' whatever ports were added before the error.
        If hDevInfo <> IntPtr.Zero Then SetupDiDestroyDeviceInfoList(hDevInfo)
        Return comPorts 'on error
    End Function

    Function getSerialPortlist(Optional ByVal sort As Boolean = True) As ArrayList
        ' Default class GUID, the one also named in the comment above the SetupDiGetClassDevs
        ' call.
        Dim serialPortClassGuid As New Guid("4d36e978-e325-11ce-bfc1-08002be10318")
        Return getSerialPortlist(serialPortClassGuid, sort)
    End Function

    Function getSerialPortlist_alt() As ArrayList
        ' The other GUID from that comment, enumerated as an alternative device class.
        Dim serialPortClassGuid As New Guid("86E0D1E0-8089-11D0-9CE4-08003E301F73")
        Return getSerialPortlist(serialPortClassGuid)
    End Function

    ''' <summary>
    ''' Enumerates the ports afresh on every call and compares Portname exactly.
    ''' </summary>
    Public Function searchComPort(ByVal portName As String)
        Dim port As Comport

        For Each port In getSerialPortlist()
            If port.Portname = portName Then Return True
        Next

        Return False
    End Function

    Function findPriretraPort() As Comport
        Dim port As Comport

        For Each port In getSerialPortlist()
            ' Returns the first port whose FriendlyName matches the wildcard pattern, or Nothing
            ' when none does.
            If port.FriendlyName Like "*Priretra*" Then Return port
        Next

        Return Nothing
    End Function

    ''' <summary>creates a list of port names from a serial port list</summary>
    Function getPortNamesFromPortList(ByVal portList As ArrayList) As String()
        Dim i As Integer
        ' An empty list gives an upper bound of -1, which makes a zero-length array.
        Dim portNames(portList.Count - 1) As String

        For i = 0 To portList.Count - 1
            ' portname is resolved late-bound on each ArrayList element.
            portNames(i) = portList(i).portname
        Next

        Return portNames

    End Function

    ''' <summary>
    ''' Order-independent check: both lists have the same length and every name of the first is
    ''' found in the second, so {"COM1","COM3"} and {"COM3","COM1"} count as identical.
    ''' </summary>
    Function portNameListsIdentical(ByVal portNames1 As String(), ByVal portNames2 As String()) As Boolean
        Dim s As String

        If portNames1.Length <> portNames2.Length Then Return False

        For Each s In portNames1
            If Array.IndexOf(portNames2, s) < 0 Then Return False
        Next

        Return True
    End Function


End Module
