' Two standalone helpers: one reads a drive's volume serial number through the Scripting
' FileSystemObject COM object, and the other stores a value under a registry key, creating the key
' when needed. Neither depends on the other or on shared state.
Imports System.IO
Imports Microsoft.Win32

Module Module1
    ''' <summary>
    ''' With no DriveLetter the drive comes from the current directory, e.g. C:\work gives
    ''' GetDriveName C:. The result is the serial as an unsigned 32-bit value, or -1 when the drive
    ''' is not ready.
    ''' </summary>
    Public Function GetDriveSerialNumber(Optional ByVal DriveLetter As String = "") As Long
        Dim objFSO As New Scripting.FileSystemObject
        Dim objDrive As Object
        Dim lngSerialNumber As Long
        Dim x As String = Directory.GetCurrentDirectory()

        If DriveLetter <> "" Then
            objDrive = objFSO.GetDrive(DriveLetter)
        Else
            objDrive = objFSO.GetDrive(objFSO.GetDriveName(x))
        End If

        With objDrive
            If .IsReady Then
                ' The serial is read as the unsigned number it is, so -1 can only mean the drive was
                ' not ready.
                lngSerialNumber = .SerialNumber And &HFFFFFFFFL
            Else
                lngSerialNumber = -1
            End If
        End With

        objDrive = Nothing
        objFSO = Nothing

        GetDriveSerialNumber = lngSerialNumber
    End Function
    ''' <summary>
    ''' Maps the RegistryHive value to its base key, opens SubKeyName writable or creates it, then
    ''' sets the value. Any exception, such as denied access, returns False. A hive value not listed
    ''' leaves hivekey Nothing, so the first call on it throws and also returns False.
    ''' </summary>
    Public Function WriteToRegistry(ByVal ParentKeyHive As RegistryHive, _
    ByVal SubKeyName As String, ByVal ValueName As String, ByVal Value As Object) As Boolean
        'true if successful
        Dim hivekey As RegistryKey = Nothing
        Dim RegKey As RegistryKey
        'Determine KeyHive
        Try
            Select Case ParentKeyHive
                Case RegistryHive.ClassesRoot
                    hivekey = Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    hivekey = Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    hivekey = Registry.CurrentUser
                Case RegistryHive.DynData
                    hivekey = Registry.DynData
                Case RegistryHive.LocalMachine
                    hivekey = Registry.LocalMachine
                Case RegistryHive.PerformanceData
                    hivekey = Registry.PerformanceData
                Case RegistryHive.Users
                    hivekey = Registry.Users
            End Select
            'Open subkey with write rights
            RegKey = hivekey.OpenSubKey(SubKeyName, True)
            'Create SubKey if it doesn't exist
            If RegKey Is Nothing Then
                RegKey = hivekey.CreateSubKey(SubKeyName)
            End If
            'Save Value
            RegKey.SetValue(ValueName, Value)
            RegKey.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Module
