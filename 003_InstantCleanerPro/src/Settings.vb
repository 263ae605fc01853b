' Keeps the application's settings in the registry, mostly under one key in HKEY_CURRENT_USER with
' Preferences and Extensions subkeys, plus a few system locations: the Run key, the
' memory-management key and shell verbs under the classes root. Each typed read or write opens its
' key through an Open helper, which creates the key when it is missing. The key is closed before
' the call returns, so no handle is held between calls. Trial state is kept as two encoded dates
' and an offset counter, and CanTry, DaysRemaining and CleansRemaining all derive their results
' from those stored values.
Imports Microsoft.Win32
Imports InstantCleanerPro.Extensibility
Imports InstantCleanerPro.Shredding
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports System.IO
Imports System.Security.Permissions
Imports System.Globalization

Class Settings
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Root path under HKEY_CURRENT_USER; the Preferences and Extensions subkey paths are built by
    ''' appending to it.
    ''' </summary>
    Private Const g_strRegKey As String = "Software\InstantCleaner Pro"

    ''' <summary>
    ''' Returns a writable handle to the root key, creating the key on first use so callers get a
    ''' handle even on a fresh profile; every caller closes the handle it receives.
    ''' </summary>
    Private Shared Function OpenRegKey() As RegistryKey
        Dim lKey As RegistryKey = Registry.CurrentUser.OpenSubKey(g_strRegKey, True)
        If lKey Is Nothing Then
            Return Registry.CurrentUser.CreateSubKey(g_strRegKey)
        Else
            Return lKey
        End If
    End Function

#Region "Reading and Writing Values"

    Public Shared Sub WriteInteger(ByVal name As String, ByVal value As Integer)
        'Opens the root Registry Key for InstantCleaner
        Dim key As RegistryKey = Settings.OpenRegKey()

        key.SetValue(name, value)
        key.Close()
    End Sub

    ''' <summary>
    ''' A missing value reads as 0.
    ''' </summary>
    Public Shared Function ReadInteger(ByVal name As String) As Integer
        'Opens the root Registry Key for InstantCleaner
        Dim key As RegistryKey = Settings.OpenRegKey()

        Dim value As Integer = CType(key.GetValue(name, 0), Integer)
        key.Close()

        Return value
    End Function

    ''' <summary>
    ''' Booleans are stored as DWORD 1 or 0 rather than as text, so both ReadBoolean and ReadInteger
    ''' can read them back.
    ''' </summary>
    Public Shared Sub WriteBoolean(ByVal name As String, ByVal value As Boolean)
        'Opens the root Registry Key for InstantCleaner
        Dim key As RegistryKey = Settings.OpenRegKey()

        If value = True Then
            key.SetValue(name, 1)
        Else
            key.SetValue(name, 0)
        End If

        key.Close()
    End Sub

    ''' <summary>
    ''' A missing value reads as 0 and therefore False; any nonzero stored number gives True.
    ''' </summary>
    Public Shared Function ReadBoolean(ByVal name As String) As Boolean
        'Opens the root Registry Key for InstantCleaner
        Dim key As RegistryKey = Settings.OpenRegKey()

        Dim value As Boolean = CType(key.GetValue(name, 0), Boolean)
        key.Close()

        Return value
    End Function

    Public Shared Sub WriteString(ByVal name As String, ByVal value As String)
        'Opens the root Registry Key for InstantCleaner
        Dim key As RegistryKey = Settings.OpenRegKey()

        key.SetValue(name, value)
        key.Close()
    End Sub

    ''' <summary>
    ''' A missing value reads as String.Empty, so callers test Length rather than checking for
    ''' Nothing.
    ''' </summary>
    Public Shared Function ReadString(ByVal name As String) As String
        'Opens the root Registry Key for InstantCleaner
        Dim key As RegistryKey = Settings.OpenRegKey()

        Dim value As String = CStr(key.GetValue(name, String.Empty))
        key.Close()

        Return value
    End Function

#End Region

#Region "Opening keys"
    ''' <summary>
    ''' Same open-or-create pattern as OpenRegKey, applied to the Preferences subkey.
    ''' </summary>
    Private Shared Function OpenRegKeyPrefs() As RegistryKey
        Dim lKey As RegistryKey = Registry.CurrentUser.OpenSubKey(g_strRegKeyPrefs, True)
        If lKey Is Nothing Then
            Return Registry.CurrentUser.CreateSubKey(g_strRegKeyPrefs)
        Else
            Return lKey
        End If
    End Function

    ''' <summary>
    ''' Same open-or-create pattern as OpenRegKey, applied to the Extensions subkey.
    ''' </summary>
    Private Shared Function OpenRegKeyExt() As RegistryKey
        Dim lKey As RegistryKey = Registry.CurrentUser.OpenSubKey(g_strRegKeyExt, True)
        If lKey Is Nothing Then
            Return Registry.CurrentUser.CreateSubKey(g_strRegKeyExt)
        Else
            Return lKey
        End If
    End Function
#End Region

#Region "Preferences"

    Private Const g_strRegKeyPrefs As String = g_strRegKey & "\Preferences"

    ''' <summary>
    ''' CInt(True) is -1 in Visual Basic, so Math.Abs maps True to 1 and False to 0. This is the
    ''' same 1/0 layout that ReadPreference and SetLeftOverOption use.
    ''' </summary>
    Public Shared Sub WritePreference(ByVal name As String, ByVal value As Boolean)
        Dim key As RegistryKey = Settings.OpenRegKeyPrefs()
        key.SetValue(name, Math.Abs(CInt(value)))
        key.Close()
    End Sub

    Public Shared Sub WriteTernaryPreference(ByVal name As String, ByVal value As Boolean)
        Dim key As RegistryKey = Settings.OpenRegKeyPrefs()
        ' Stores True as 0 (1 + -1) and False as 1 (1 + 0). ReadTernaryPreference returns the raw
        ' number, and a missing value also reads 0.
        key.SetValue(name, (1 + CInt(value)))
        key.Close()
    End Sub

    ''' <summary>
    ''' Any nonzero stored number counts as True, and a missing value gives False.
    ''' </summary>
    Public Shared Function ReadPreference(ByVal name As String) As Boolean
        Dim key As RegistryKey = Settings.OpenRegKeyPrefs()
        Dim value As Boolean = (CType(key.GetValue(name, 0), Integer) <> 0)
        key.Close()
        Return value
    End Function

    ''' <summary>
    ''' Returns the raw number without turning it into a Boolean, so callers can tell a stored 1
    ''' (written as False) from 0 (written as True or never written).
    ''' </summary>
    Public Shared Function ReadTernaryPreference(ByVal name As String) As Integer
        Dim key As RegistryKey = Settings.OpenRegKeyPrefs()
        Dim value As Integer = CType(key.GetValue(name, 0), Integer)
        key.Close()
        Return value
    End Function

#End Region

#Region "Extensions"
    Private Const g_strRegKeyExt As String = g_strRegKey & "\Extensions"

    ''' <summary>
    ''' Each extension gets one string value keyed by its lowercased assembly path. The value holds
    ''' "enabled:uninstalling" as two digits; for example, an enabled extension that is being
    ''' uninstalled is stored as "1:1".
    ''' </summary>
    Public Shared Sub WriteExtensionInfo(ByVal info As ExtensionInfo)
        Dim key As RegistryKey = Settings.OpenRegKeyExt()
        Dim name As String = info.AssemblyPath.ToLower
        Dim value As String = String.Format("{0}:{1}", IIf(info.Enabled, 1, 0), _
            IIf(info.Uninstalling, 1, 0))
        key.SetValue(name, value)
        key.Close()
    End Sub

    ''' <summary>
    ''' The name is lowercased to match how WriteExtensionInfo keys the value. A missing value falls
    ''' back to "1:0", so an extension never seen before reads as enabled and not uninstalling. Only
    ''' a three-character value is parsed; any other length keeps Enabled True and leaves
    ''' Uninstalling as the new object has it.
    ''' </summary>
    Public Shared Function ReadExtensionInfo(ByVal name As String) As ExtensionInfo
        Dim key As RegistryKey = Settings.OpenRegKeyExt()
        Dim fromReg As New ExtensionInfo
        Dim value As String = CType(key.GetValue(name.ToLower, "1:0"), String)
        key.Close()

        fromReg.Enabled = True
        ' AssemblyPath keeps the caller's casing, not the lowercased registry name.
        fromReg.AssemblyPath = name
        Try
            If value.Length = 3 Then
                Dim parts() As String = value.Split(":"c)
                fromReg.Enabled = parts(0) = "1"
                fromReg.Uninstalling = parts(1) = "1"
            End If
        Catch
        End Try

        Return fromReg
    End Function
#End Region

    ''' <summary>
    ''' Mirrors an option into Preferences as 1 or 0, so it can be read with ReadPreference.
    ''' Registry errors are swallowed so that a failure here does not interrupt the caller.
    ''' </summary>
    Public Shared Sub SetLeftOverOption(ByVal strName As String, ByVal value As Boolean)
        Try
            Dim Key As RegistryKey = Settings.OpenRegKeyPrefs()
            If value Then
                Key.SetValue(strName, 1)
            Else
                Key.SetValue(strName, 0)
            End If
            Key.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' CodeBase is a file URI; Uri.LocalPath turns it into a file-system path, and its directory is
    ''' returned.
    ''' </summary>
    Public Shared ReadOnly Property ApplicationDirectory() As String
        Get
            Dim lPath As String = GetType(Settings).Assembly.CodeBase
            Dim localPath As String
            Dim lUri As Uri = New Uri(lPath)
            localPath = lUri.LocalPath
            Return System.IO.Path.GetDirectoryName(localPath)
        End Get
    End Property

    ''' <summary>
    ''' The quoted executable path followed by the /background switch; StartWithWindows writes this
    ''' command to the Run key.
    ''' </summary>
    Public Shared ReadOnly Property ExecutablePath() As String
        Get
            Return String.Format("""{0}"" /background", ExecutablePathClean)
        End Get
    End Property

    ''' <summary>
    ''' Builds the path to InstantCleanerPro.exe in the assembly's directory, or returns
    ''' String.Empty when no directory can be taken from the path.
    ''' </summary>
    Public Shared ReadOnly Property ExecutablePathClean() As String
        Get
            Dim lPath As String = GetType(Settings).Assembly.CodeBase
            Dim localPath As String
            Dim lUri As Uri = New Uri(lPath)
            localPath = lUri.LocalPath
            lPath = System.IO.Path.GetDirectoryName(localPath)
            If lPath IsNot Nothing AndAlso lPath.Length > 0 Then
                Return System.IO.Path.Combine(lPath, "InstantCleanerPro.exe")
            Else
                Return String.Empty
            End If
        End Get
    End Property

#Region "XOR Trial Protection"

    ''' <summary>
    ''' Reverses WriteHelper. It Base64-decodes the stored text, XORs each byte with the same
    ''' constant, reads the bytes as ASCII Base64 text, decodes that, and takes the first eight
    ''' bytes as a UTC file time. An empty entry sets CanTry to False, which writes
    ''' DateTime.MaxValue to both date entries, and then returns DateTime.MinValue. Malformed text
    ''' throws, so callers wrap this in Try.
    ''' </summary>
    Private Shared Function ReadHelper(ByVal entry As String) As DateTime
        Dim rawDate As String = Settings.ReadString(entry)
        If rawDate Is Nothing OrElse rawDate.Length = 0 Then
            CanTry = False
            Return DateTime.MinValue
        End If

        Dim xorred() As Byte = System.Convert.FromBase64String(rawDate)
        Dim i As Integer

        For i = 0 To xorred.Length - 1
            xorred(i) = xorred(i) Xor CByte(&HAF)
        Next i

        Dim nonXory As String = System.Text.Encoding.ASCII.GetString(xorred)
        Dim bytes() As Byte = System.Convert.FromBase64String(nonXory)

        Dim longDate As Long = BitConverter.ToInt64(bytes, 0)
        Return DateTime.FromFileTimeUtc(longDate)
    End Function

    ''' <summary>
    ''' Encodes a date in two layers. The UTC file time's eight bytes become Base64 text, that
    ''' text's ASCII bytes are each XORed with a constant, and the result is Base64-encoded again so
    ''' it fits in a registry string. Errors are swallowed, which leaves the previous value in
    ''' place.
    ''' </summary>
    Private Shared Sub WriteHelper(ByVal entry As String, ByVal value As DateTime)
        Try
            Dim bytes() As Byte
            Dim xorred() As Byte
            Dim nonXory As String
            Dim i As Integer

            bytes = BitConverter.GetBytes(value.ToFileTimeUtc)
            nonXory = System.Convert.ToBase64String(bytes)
            xorred = System.Text.Encoding.ASCII.GetBytes(nonXory)
            For i = 0 To xorred.Length - 1
                xorred(i) = xorred(i) Xor CByte(&HAF)
            Next i
            nonXory = System.Convert.ToBase64String(xorred)

            Settings.WriteString(entry, nonXory)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Days left in the trial, counted from the installation date. Returns -1 when the clock is
    ''' earlier than either stored date (including the MaxValue dates written by setting CanTry to
    ''' False) or when reading fails. Example: an install 3 days and 5 hours ago gives Days = 3, so
    ''' 7 - 3 = 4; after 9 days the result is -2.
    ''' </summary>
    Public Shared ReadOnly Property DaysRemaining() As Integer
        Get
            Try
                Dim installation As DateTime = ReadHelper(InstallationDateEntry)
                Dim lastRun As DateTime = ReadHelper(LastRunDateEntry)

                If DateTime.UtcNow < lastRun OrElse DateTime.UtcNow < installation Then
                    Return -1
                End If

                Dim installDiff As TimeSpan = DateTime.UtcNow.Subtract(installation)
                Return TrialDays - installDiff.Days
            Catch
            End Try
            Return -1
        End Get
    End Property
    ''' <summary>
    ''' The count is stored with CleanTBEmpty added to it. A missing value reads as 0, giving 0 -
    ''' 6537 = -6537, which the getter clamps to 0.
    ''' </summary>
    Private Const CleanTBEmpty As Integer = 6537
    Private Const CleanTBFull As Integer = 14

    ''' <summary>
    ''' Setting 5 stores 6542, and reading subtracts 6537 to return 5. A decoded count equal to
    ''' CleanTBEmpty (a stored 13074) returns CleanTBFull, 14, instead. Negative counts and read
    ''' failures return 0.
    ''' </summary>
    Public Shared Property CleansRemaining() As Integer
        Get
            Try
                Dim count As Integer = ReadInteger(CleansRemainingEntry) - CleanTBEmpty
                If count = CleanTBEmpty Then
                    Return CleanTBFull
                ElseIf count < 0 Then
                    Return 0
                Else
                    Return count
                End If
            Catch
            End Try
            Return 0
        End Get
        Set(ByVal value As Integer)
            Try
                WriteInteger(CleansRemainingEntry, CleanTBEmpty + value)
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' True only when the current UTC time is not before either stored date, at most TrialDays
    ''' whole days have passed since installation, and CleansRemaining is above zero; any failure
    ''' gives False. Setting True records now as the last-run date. Setting False writes
    ''' DateTime.MaxValue to both dates, so every later check fails because the clock is before
    ''' them.
    ''' </summary>
    Public Shared Property CanTry() As Boolean
        Get
            Try
                Dim installation As DateTime = ReadHelper(InstallationDateEntry)
                Dim lastRun As DateTime = ReadHelper(LastRunDateEntry)
                Dim result As Boolean = False

                If DateTime.UtcNow >= lastRun AndAlso DateTime.UtcNow >= installation Then
                    Dim installDiff As TimeSpan = DateTime.UtcNow.Subtract(installation)
                    ' The comparison is <=, so day 7 still passes: 7 days and 23 hours gives Days
                    ' = 7.
                    result = (installDiff.Days <= TrialDays)
                Else
                    result = False
                End If

                Return (result AndAlso CleansRemaining > 0)
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(ByVal value As Boolean)
            If value Then
                WriteHelper(Settings.LastRunDateEntry, DateTime.UtcNow)
            Else
                WriteHelper(InstallationDateEntry, DateTime.MaxValue)
                WriteHelper(LastRunDateEntry, DateTime.MaxValue)
            End If
        End Set
    End Property
    Private Const TrialDays As Integer = 7

    Public Const RememberScanPrefs As String = "RememberScanPrefs"
    Public Const ShowWelcomePage As String = "ShowWelcomePage"
    Public Const ShowWelcomeShredPage As String = "ShowWelcomeShredPage"
    Public Const ShowConfirmationDialog As String = "ShowConfirmationDialog"

    ''' <summary>
    ''' InstallationDateEntry and LastRunDateEntry hold dates encoded by WriteHelper, and
    ''' CleansRemainingEntry holds the offset count used by CleansRemaining.
    ''' </summary>
    Public Const InstallationDateEntry As String = "ScanPrefsData"
    Public Const LastRunDateEntry As String = "AutoUpdateConfig"
    Public Const CleansRemainingEntry As String = "AutoUpdateLastRun"

    Public Shared ReadOnly Property IsRegistered() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region

    Private Const MinimizeToTrayEntry As String = "MinimizeToTrayNotClose"

#Region "USER"
    Private Const g_strRegKeySessionManager As String = "SYSTEM\CurrentControlSet\Control\Session Manager\Memory Management"
    Private Const ClearPageFileEntry As String = "ClearPageFileAtShutdown"
    Private Const g_strRegKeyRun As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    Private Const StartWithWindowsEntry As String = "InstantCleanerPro"
    Private Const g_strRegAppNameOld As String = "regedit"
    Private Const g_strRegAppCmdOld As String = "/s ""{0}"""
    Private Const g_strRegAppName As String = "reg"
    Private Const g_strRegAppCmd As String = "add ""HKLM\SYSTEM\CurrentControlSet\Control\Session Manager\Memory Management"" /v ClearPageFileAtShutdown /t REG_DWORD /d {0} /f"
    Private Const g_strRegAppCmd2 As String = "import ""{0}"""

    ''' <summary>
    ''' Vista and later use the current user's Run key, and earlier systems use the machine-wide
    ''' one. The getter only checks whether the entry exists, not which command it holds.
    ''' </summary>
    Public Shared Property StartWithWindows() As Boolean
        Get
            Dim reg As RegistryKey

            If Helper.IsMinWindowsVista() Then
                reg = Registry.CurrentUser.OpenSubKey(g_strRegKeyRun)
            Else
                reg = Registry.LocalMachine.OpenSubKey(g_strRegKeyRun)
            End If

            Dim bStartWithWindows As Boolean = (reg.GetValue(StartWithWindowsEntry) IsNot Nothing)

            reg.Close()

            Return bStartWithWindows
        End Get
        Set(ByVal value As Boolean)
            Dim reg As RegistryKey

            If Helper.IsMinWindowsVista() Then
                reg = Registry.CurrentUser.OpenSubKey(g_strRegKeyRun, True)
            Else
                reg = Registry.LocalMachine.OpenSubKey(g_strRegKeyRun, True)
            End If

            ' Enabling writes the quoted path with /background. DeleteValue with False does not
            ' throw when the entry is already absent. The new state is then mirrored into
            ' Preferences under "StartWithWindows".
            If value Then
                reg.SetValue(StartWithWindowsEntry, ExecutablePath)
            Else
                reg.DeleteValue(StartWithWindowsEntry, False)
            End If

            reg.Close()

            SetLeftOverOption("StartWithWindows", value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike ReadBoolean, a missing value defaults to 1 here, so minimizing to the tray is on
    ''' until it is turned off.
    ''' </summary>
    Public Shared Property MinimizeToTray() As Boolean
        Get
            Dim hKey As RegistryKey = Settings.OpenRegKey()
            Dim value As Boolean = CType(hKey.GetValue(MinimizeToTrayEntry, 1), Boolean)
            hKey.Close()
            Return value
        End Get
        Set(ByVal value As Boolean)
            Settings.WriteBoolean(MinimizeToTrayEntry, value)
        End Set
    End Property

    Public Const Always As Integer = 1
    Public Const FirstTime As Integer = 0
    Public Const DoNot As Integer = 2
    ''' <summary>
    ''' Fallback that ScheduleScansTime returns when no time has been stored.
    ''' </summary>
    Public Shared ReadOnly UnixEpoch As New Date(1970, 1, 1)

#End Region

    Private Const ClearHistoryOnCloseEntry As String = "ClearHistoryOnClose"
    Public Shared Property ClearHistoryOnClose() As Boolean
        Get
            Return Settings.ReadBoolean(ClearHistoryOnCloseEntry)
        End Get
        Set(ByVal value As Boolean)
            Settings.WriteBoolean(ClearHistoryOnCloseEntry, value)
        End Set
    End Property

    Private Const CheckBeforeScansEntry As String = "CheckBeforeScans"
    Public Shared Property CheckBeforeScans() As Boolean
        Get
            Return Settings.ReadBoolean(CheckBeforeScansEntry)
        End Get
        Set(ByVal value As Boolean)
            Settings.WriteBoolean(CheckBeforeScansEntry, value)
        End Set
    End Property

    ' Clear Pagefile
    Public Shared Property ClearPagefile() As Boolean
        Get
            ' Opens the machine key read-only; a missing value reads as 0 and therefore False.
            Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey(g_strRegKeySessionManager, False)
            Dim bClearPagefile As Boolean = CType(reg.GetValue(ClearPageFileEntry, 0), Boolean)

            reg.Close()
            Return bClearPagefile
        End Get
        Set(ByVal value As Boolean)
            ' Tries a direct write first. If that throws, for example when the process cannot
            ' write to HKEY_LOCAL_MACHINE, then on XP or later it runs reg.exe through
            ' Helper.RunElevated to set the same value name as a 1 or 0 DWORD.
            Try
                Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey(g_strRegKeySessionManager, True)
                If value Then
                    reg.SetValue(ClearPageFileEntry, 1)
                Else
                    reg.SetValue(ClearPageFileEntry, 0)
                End If
                reg.Close()
            Catch
                If Helper.IsMinWindowsXP() Then
                    Dim command As String
                    command = String.Format(g_strRegAppCmd, IIf(value, 1, 0))
                    Helper.RunElevated(g_strRegAppName, command, True, True)
                End If
            End Try
        End Set
    End Property

    Private Const ScheduleScansEntry As String = "ScheduleScans"
    Public Shared Property ScheduleScans() As Boolean
        Get
            Return Settings.ReadBoolean(ScheduleScansEntry)
        End Get
        Set(ByVal value As Boolean)
            Settings.WriteBoolean(ScheduleScansEntry, value)
        End Set
    End Property

    Private Const AutoShutdownEntry As String = "AutoShutdown"
    Public Shared Property AutoShutdown() As Boolean
        Get
            Return Settings.ReadBoolean(AutoShutdownEntry)
        End Get
        Set(ByVal value As Boolean)
            Settings.WriteBoolean(AutoShutdownEntry, value)
        End Set
    End Property

    Private Const ScheduleScansDayEntry As String = "ScheduleScansDay"
    Public Shared Property ScheduleScansDay() As Integer
        Get
            Return Settings.ReadInteger(ScheduleScansDayEntry)
        End Get
        Set(ByVal value As Integer)
            Settings.WriteInteger(ScheduleScansDayEntry, value)
        End Set
    End Property

    Private Const ScheduleScansTimeEntry As String = "ScheduleScansTime"
    Public Shared Property ScheduleScansTime() As Date
        Get
            ' The time is stored as UTC ticks in invariant-culture text, so it parses the same way
            ' under any regional settings. The rebuilt Date has an unspecified kind, which
            ' ToLocalTime treats as UTC, so the round trip returns the local time that was set. An
            ' empty string returns UnixEpoch without conversion.
            Dim ticks As String = Settings.ReadString(ScheduleScansTimeEntry)
            If ticks.Length = 0 Then Return Settings.UnixEpoch
            Dim tick As Long = CType(ticks, Long)
            Dim d As New Date(tick)
            Return d.ToLocalTime()
        End Get
        Set(ByVal value As Date)
            value = value.ToUniversalTime()
            Settings.WriteString(ScheduleScansTimeEntry, value.Ticks.ToString(CultureInfo.InvariantCulture))
        End Set
    End Property

    ' Automatic Updates
    Private Const AutoUpdateEntry As String = "AutoUpdate"
    Public Shared Property AutoUpdate() As Boolean
        Get
            Return Settings.ReadBoolean(AutoUpdateEntry)
        End Get
        Set(ByVal value As Boolean)
            Settings.WriteBoolean(AutoUpdateEntry, value)
        End Set
    End Property

    Private Const AutoUpdateMethodEntry As String = "AutoUpdateMethod"
    Public Shared Property AutoUpdateMethod() As Integer
        Get
            Return Settings.ReadInteger(AutoUpdateMethodEntry)
        End Get
        Set(ByVal value As Integer)
            Settings.WriteInteger(AutoUpdateMethodEntry, value)
        End Set
    End Property

    ''' <summary>
    ''' Typed view of AutoUpdateMethod; a missing value reads as 0 and is cast to AutoUpdateType
    ''' value 0.
    ''' </summary>
    Public Shared Property AutoUpdateMethodType() As AutoUpdateType
        Get
            Return CType(AutoUpdateMethod, AutoUpdateType)
        End Get
        Set(ByVal value As AutoUpdateType)
            AutoUpdateMethod = value
        End Set
    End Property

    Private Const ShredderMethodEntry As String = "ShredderMethod"
    Public Shared Property ShredderMethod() As Integer
        Get
            Return Settings.ReadInteger(ShredderMethodEntry)
        End Get
        Set(ByVal value As Integer)
            Settings.WriteInteger(ShredderMethodEntry, value)
        End Set
    End Property

    ''' <summary>
    ''' Typed view of ShredderMethod; a missing value reads as 0 and is cast to ShredderType value
    ''' 0.
    ''' </summary>
    Public Shared Property ShredderMethodType() As ShredderType
        Get
            Return CType(ShredderMethod, ShredderType)
        End Get
        Set(ByVal value As ShredderType)
            ShredderMethod = value
        End Set
    End Property

    Private Const LoggingMethodEntry As String = "LoggingMethod"
    Public Shared Property LoggingMethod() As Integer
        Get
            Return Settings.ReadInteger(LoggingMethodEntry)
        End Get
        Set(ByVal value As Integer)
            Settings.WriteInteger(LoggingMethodEntry, value)
        End Set
    End Property

#Region "Integrate into Shell Explorer"
    ''' <summary>
    ''' Shell keys under HKEY_CLASSES_ROOT, where "*" applies to every file type and "Folder"
    ''' applies to folders.
    ''' </summary>
    Public Shared ReadOnly g_strShRegTypes() As String = {"*", "Folder"}
    Public Const g_strShRegPathFormat As String = "{0}\shell\shred"
    Public Const g_strShRegPathCmdFormat As String = "{0}\shell\shred\command"
    Public Const g_strShRegEntry As String = "&Erase permanently..."
    ''' <summary>
    ''' The shell replaces %1 with the path of the clicked item.
    ''' </summary>
    Public Const g_strShRegCmdEntry As String = """{0}"" /shred ""%1"""

    ''' <summary>
    ''' Reports True only when the shred verb key exists for both types; if either key is missing
    ''' the result is False.
    ''' </summary>
    Public Shared Property IntegrateExplorer() As Boolean
        Get
            Dim bGood As Boolean = True
            Dim type As String
            Dim path As String
            Dim key As RegistryKey
            For Each type In g_strShRegTypes
                path = String.Format(g_strShRegPathFormat, type)
                key = Registry.ClassesRoot.OpenSubKey(path)
                bGood = (bGood AndAlso key IsNot Nothing)
                If key IsNot Nothing Then key.Close()
            Next
            Return bGood
        End Get
        Set(ByVal value As Boolean)
            Try
                Dim tempFile As String
                Dim command As String
                Dim resourceName As String

                If value Then
                    resourceName = "InstantCleanerPro.shred-in.reg"
                Else
                    resourceName = "InstantCleanerPro.shred-out.reg"
                End If

                ' The .reg text comes from an embedded resource; when the resource is missing, the
                ' setter does nothing.
                Dim stream As Stream = GetType(Settings).Assembly.GetManifestResourceStream(resourceName)
                If stream Is Nothing Then Exit Property
                Dim reader As New StreamReader(stream)
                Dim regText As String = reader.ReadToEnd()
                reader.Close()

                ' The resource text is a format string with {0} standing for the executable path.
                ' Backslashes are doubled because .reg string data escapes them. Any literal
                ' braces in the resource must also be doubled, or String.Format throws and the
                ' whole change is dropped.
                regText = String.Format(regText, Settings.ExecutablePathClean.Replace("\", "\\"))

                tempFile = System.IO.Path.GetTempFileName()
                Dim sw As New StreamWriter(tempFile, False) ' False = overwrite it
                sw.Write(regText)
                sw.Close()


                ' regedit with /s imports the file without prompting.
                command = String.Format(g_strRegAppCmdOld, tempFile)
                Helper.RunElevated(g_strRegAppNameOld, command, True, False)
                ' The import has ended, so its temporary file goes.
                File.Delete(tempFile)

                ' Re-reads the getter so that Preferences records the state that actually
                ' resulted, not the one that was requested.
                SetLeftOverOption("IntegrateExplorer", IntegrateExplorer)
            Catch
            End Try
        End Set
    End Property
#End Region

    Private Const RecycleBinHotkeyEntry As String = "RecycleBinHotkey"
    ''' <summary>
    ''' Stored as two integer Keys values joined by a colon; for example, Keys.Control and Keys.A
    ''' are stored as "131072:65". A missing value returns Keys.None for both. If parsing fails
    ''' partway, the keys already read are kept.
    ''' </summary>
    Public Shared Property RecycleBinHotkey() As Keys()
        Get
            Dim retval() As Keys = {Keys.None, Keys.None}
            Try
                Dim vals As String = Settings.ReadString(RecycleBinHotkeyEntry)
                If vals.Length > 0 Then
                    Dim pieces() As String = vals.Split(":"c)
                    retval(0) = CType(pieces(0), Keys)
                    retval(1) = CType(pieces(1), Keys)
                End If
            Catch
            End Try
            Return retval
        End Get
        Set(ByVal value() As Keys)
            ' The setter needs an array with at least two elements; any extra elements are
            ' ignored.
            Settings.WriteString(RecycleBinHotkeyEntry, String.Format("{0}:{1}", CType(value(0), Integer), CType(value(1), Integer)))
        End Set
    End Property

    Private Const GlobalHotkeyEntry As String = "GlobalHotkey"
    ''' <summary>
    ''' Uses the same storage format and fallback as RecycleBinHotkey, under its own entry.
    ''' </summary>
    Public Shared Property GlobalHotkey() As Keys()
        Get
            Dim retval() As Keys = {Keys.None, Keys.None}
            Try
                Dim vals As String = Settings.ReadString(GlobalHotkeyEntry)
                If vals.Length > 0 Then
                    Dim pieces() As String = vals.Split(":"c)
                    retval(0) = CType(pieces(0), Keys)
                    retval(1) = CType(pieces(1), Keys)
                End If
            Catch
            End Try
            Return retval
        End Get
        Set(ByVal value() As Keys)
            Settings.WriteString(GlobalHotkeyEntry, String.Format("{0}:{1}", CType(value(0), Integer), CType(value(1), Integer)))
        End Set
    End Property
End Class
