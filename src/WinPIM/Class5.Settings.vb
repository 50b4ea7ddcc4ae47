Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Text
Imports Microsoft.Win32

Namespace WinPIM
    ' Settings live in three stores:
    ' - per-user options in <data folder>\setting10_<user>.INI (smethod_86 / smethod_87);
    ' - app-wide values (registration, recent data folders, detected components) in the registry
    '   under "VB and VBA Program Settings\WinPIM", or in winpim.ini beside the program when it
    '   runs from a portable install (smethod_1 / smethod_2); the "CyveRo" brand name some callers
    '   pass reads and writes the same values;
    ' - raw registry keys for file and mail client associations (SetRegistryKeyAndValue ...).
    ' GetSetting/SaveSetting with three arguments are per-user options, with four app-wide values.
    Partial Friend Module Class5
        Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
        Public Const HKEY_CURRENT_USER As Integer = &H80000001
        Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002

        Private Const AppSettingsKey As String = "Software\VB and VBA Program Settings\WinPIM\"
        Private ReadOnly iniLock As New Object
        Private ReadOnly iniFiles As New Dictionary(Of String, KeyValuePair(Of Date, Dictionary(Of String, Dictionary(Of String, String))))(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Reads a per-user option.</summary>
        Public Function smethod_86(ByVal section As String, ByVal key As String, Optional ByVal defaultValue As Object = "") As String
            Return smethod_3(section, key, CStr(defaultValue), 0, UserSettingsFile())
        End Function

        ''' <summary>Writes a per-user option.</summary>
        Public Sub smethod_87(ByVal section As String, ByVal key As String, ByVal value As Object)
            StoreIniValue(UserSettingsFile(), section, key, value)
        End Sub

        ''' <summary>Reads an app-wide value.</summary>
        Public Function smethod_1(ByVal appName As String, ByVal section As String, ByVal key As String, Optional ByVal defaultValue As Object = "") As String
            If IsPortableMode Then Return smethod_3(section, key, CStr(defaultValue), 0, PortableSettingsFile())
            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(AppSettingsKey & section)
                If regKey Is Nothing Then Return CStr(defaultValue)
                Return CStr(regKey.GetValue(key, CStr(defaultValue)))
            End Using
        End Function

        ''' <summary>Writes an app-wide value.</summary>
        Public Sub smethod_2(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal value As Object)
            If IsPortableMode Then
                StoreIniValue(PortableSettingsFile(), section, key, value)
                Return
            End If
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(AppSettingsKey & section)
                regKey.SetValue(key, CStr(value))
            End Using
        End Sub

        Public Function GetSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As Object) As String
            Return smethod_86(section, key, defaultValue)
        End Function

        Public Function GetSetting(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As Object) As String
            Return smethod_1(appName, section, key, defaultValue)
        End Function

        Public Sub SaveSetting(ByVal section As String, ByVal key As String, ByVal value As Object)
            smethod_87(section, key, value)
        End Sub

        Public Sub SaveSetting(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal value As Object)
            smethod_2(appName, section, key, value)
        End Sub

        ''' <summary>The program runs from a portable install: winpim.ini beside it says UseINI=1.</summary>
        Public ReadOnly Property IsPortableMode As Boolean
            Get
                Return smethod_3("Setting", "UseINI", "0", 0, PortableSettingsFile()) = "1"
            End Get
        End Property

        Private Function UserSettingsFile() As String
            Return DataFolder & "setting10_" & string_4 & ".INI"
        End Function

        Private Function PortableSettingsFile() As String
            Return string_29 & "winpim.ini"
        End Function

        ''' <summary>Reads a value of an INI file (size is the longest value the caller takes).</summary>
        Public Function smethod_3(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal size As Integer, ByVal fileName As String) As String
            SyncLock iniLock
                Dim entries As Dictionary(Of String, String) = Nothing
                Dim value As String = Nothing
                If LoadIniSections(fileName).TryGetValue(section, entries) AndAlso entries.TryGetValue(key, value) Then
                    If size > 0 AndAlso value.Length > size Then value = value.Substring(0, size)
                    Return value
                End If
                Return defaultValue
            End SyncLock
        End Function

        Private Sub StoreIniValue(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As Object)
            SyncLock iniLock
                Dim sections As Dictionary(Of String, Dictionary(Of String, String)) = LoadIniSections(fileName)
                Dim entries As Dictionary(Of String, String) = Nothing
                If Not sections.TryGetValue(section, entries) Then
                    entries = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    sections(section) = entries
                End If
                entries(key) = Replace(Replace(CStr(value), vbCr, " "), vbLf, " ")
                Dim text As New StringBuilder
                For Each sectionEntry As KeyValuePair(Of String, Dictionary(Of String, String)) In sections
                    text.Append("[" & sectionEntry.Key & "]" & vbCrLf)
                    For Each entry As KeyValuePair(Of String, String) In sectionEntry.Value
                        text.Append(entry.Key & "=" & entry.Value & vbCrLf)
                    Next
                Next
                IO.File.WriteAllText(fileName, text.ToString(), Encoding.Default)
                iniFiles(fileName) = New KeyValuePair(Of Date, Dictionary(Of String, Dictionary(Of String, String)))(IO.File.GetLastWriteTimeUtc(fileName), sections)
            End SyncLock
        End Sub

        ' The sections of an INI file, read again when the file changed on disk.
        Private Function LoadIniSections(ByVal fileName As String) As Dictionary(Of String, Dictionary(Of String, String))
            Dim stamp As Date = Date.MinValue
            If IO.File.Exists(fileName) Then stamp = IO.File.GetLastWriteTimeUtc(fileName)
            Dim cached As KeyValuePair(Of Date, Dictionary(Of String, Dictionary(Of String, String))) = Nothing
            If iniFiles.TryGetValue(fileName, cached) AndAlso cached.Key = stamp Then Return cached.Value
            Dim sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
            If stamp <> Date.MinValue Then
                Dim entries As Dictionary(Of String, String) = Nothing
                For Each line As String In IO.File.ReadAllLines(fileName, Encoding.Default)
                    Dim text As String = line.Trim()
                    If text.StartsWith("[") AndAlso text.EndsWith("]") Then
                        Dim name As String = text.Substring(1, text.Length - 2)
                        If Not sections.TryGetValue(name, entries) Then
                            entries = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                            sections(name) = entries
                        End If
                    ElseIf entries IsNot Nothing AndAlso text.IndexOf("="c) > 0 Then
                        entries(text.Substring(0, text.IndexOf("="c)).Trim()) = text.Substring(text.IndexOf("="c) + 1)
                    End If
                Next
            End If
            iniFiles(fileName) = New KeyValuePair(Of Date, Dictionary(Of String, Dictionary(Of String, String)))(stamp, sections)
            Return sections
        End Function

        Private Function RegistryHive(ByVal hive As Integer) As RegistryKey
            Select Case hive
                Case HKEY_CLASSES_ROOT : Return Registry.ClassesRoot
                Case HKEY_LOCAL_MACHINE : Return Registry.LocalMachine
                Case &H80000003 : Return Registry.Users
                Case Else : Return Registry.CurrentUser
            End Select
        End Function

        ''' <summary>Writes a registry value (associations, default mail client); False when the key
        ''' cannot be written.</summary>
        Public Function SetRegistryKeyAndValue(ByVal hive As Integer, ByVal keyPath As String, ByVal valueName As String, ByVal value As String) As Boolean
            Try
                Using regKey As RegistryKey = RegistryHive(hive).CreateSubKey(keyPath)
                    regKey.SetValue(valueName, value)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads a registry string value; False when the key or value is missing.</summary>
        Public Function RegQueryString(ByVal hive As Integer, ByVal keyPath As String, ByVal valueName As String, ByRef value As String) As Boolean
            Try
                Using regKey As RegistryKey = RegistryHive(hive).OpenSubKey(keyPath)
                    If regKey Is Nothing Then Return False
                    Dim data As Object = regKey.GetValue(valueName)
                    If data Is Nothing Then Return False
                    value = CStr(data)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes a string value under an open registry key.</summary>
        Public Sub SaveRegKey(ByVal regKey As RegistryKey, ByVal valueName As String, ByVal value As String)
            regKey.SetValue(valueName, value)
        End Sub

        ''' <summary>A password as it is stored in the settings, and back. Text that was not stored
        ''' this way comes back unchanged.</summary>
        Public Function StringEncode(ByVal text As String) As String
            If text = "" Then Return ""
            Return "~" & Convert.ToBase64String(Encoding.UTF8.GetBytes(text))
        End Function

        Public Function StringDecode(ByRef text As String) As String
            If text IsNot Nothing AndAlso text.StartsWith("~") Then
                Try
                    text = Encoding.UTF8.GetString(Convert.FromBase64String(text.Substring(1)))
                Catch ex As FormatException
                End Try
            End If
            Return text
        End Function

        ''' <summary>Asks the vendor's directory for the database server of an account (command
        ''' "Get2"). That service is not part of the program and no address for it is set, so
        ''' every lookup finds nothing ("").</summary>
        Public Function LookupServer(ByVal command As String, ByVal account As String, ByVal password As String, ByVal extra As String, ByVal showErrors As Boolean) As String
            Return ""
        End Function
    End Module
End Namespace
