' Reads and writes the dialer's settings in INI files through the Win32 private-profile functions.
' All members are shared, so the file paths are fixed once per process and every call goes
' straight to disk with no caching. Per-machine settings (pc, tel, sip, plan sections) live in one
' file under the common application data folder, and per-key entries (key, defaultIcon, command)
' live in a second file beside it. The connection method alone comes from a file in the
' executable's folder. Each getter falls back to a built-in default when the file, section or
' entry is missing, and each setter trims the value before writing it.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO

Public Class Common
    ''' <summary>
    ''' Declared without Auto, so strings are marshalled as ANSI. The result is nonzero on success
    ''' and 0 on failure, and the callers below pass that result straight back.
    ''' </summary>
    Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileString" ( _
        ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Copies at most nSize characters into the builder, including the terminating null, so longer
    ''' values come back truncated. If the section, entry or file is absent, lpDefault is copied
    ''' instead.
    ''' </summary>
    Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" ( _
        ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Returns nDefault when the entry is missing. A value that does not start with digits reads as
    ''' 0.
    ''' </summary>
    Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" ( _
        ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' This folder is in the all-users application data area, so the settings are shared by every
    ''' user on the machine. The trailing backslash lets file names be appended directly.
    ''' </summary>
    Private Shared iniDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Lanvozo\Dialer\"
    ''' <summary>
    ''' This is the folder the application was started from. Only IniGetMethod reads from it.
    ''' </summary>
    Private Shared iniExePath As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase
    Private Shared iniDataName As String = iniDataPath & "Dialer.ini"
    Private Shared iniExeName As String = iniExePath & "Dialer.ini"
    ''' <summary>
    ''' Holds one section per caller-supplied key, each with key, defaultIcon and command entries.
    ''' </summary>
    Private Shared iniRegiName As String = iniDataPath & "Registory.ini"


    ''' <summary>
    ''' The caller's key is the section name and "key" is the entry name. Returns an empty string
    ''' when either is absent.
    ''' </summary>
    Public Shared Function IniGetKey(ByVal key As String) As String
        Dim strname As New StringBuilder
        strname.Capacity = 256

        ' Makes sure the data folder exists before the profile call. CreateDirectory does nothing
        ' if the folder is already there.
        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        ' The character count returned is ignored; the value is read back from the builder.
        GetPrivateProfileString(key, "key", "", strname, strname.Capacity, iniRegiName)
        Return strname.ToString
    End Function

    ''' <summary>
    ''' Same lookup as IniGetKey, but for the defaultIcon entry of the given section.
    ''' </summary>
    Public Shared Function IniGetDefaultIcon(ByVal key As String) As String
        Dim strname As New StringBuilder
        strname.Capacity = 256

        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString(key, "defaultIcon", "", strname, strname.Capacity, iniRegiName)
        Return strname.ToString
    End Function

    ''' <summary>
    ''' Same lookup as IniGetKey, but for the command entry of the given section.
    ''' </summary>
    Public Shared Function IniGetCommand(ByVal key As String) As String
        Dim strname As New StringBuilder
        strname.Capacity = 256

        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString(key, "command", "", strname, strname.Capacity, iniRegiName)
        Return strname.ToString
    End Function

    ''' <summary>
    ''' Returns 0 when the dialog entry is absent, so callers see 0 until a value has been saved.
    ''' </summary>
    Public Shared Function IniGetDialog() As Integer

        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        Return GetPrivateProfileInt("pc", "dialog", 0, iniDataName)

    End Function
    Public Shared Function IniGetPcip() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("pc", "ip", "0.0.0.0", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' Defaults to 1, not 0, when the position entry is absent.
    ''' </summary>
    Public Shared Function IniGetPosition() As Integer

        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        Return GetPrivateProfileInt("pc", "position", 1, iniDataName)

    End Function
    Public Shared Function IniGetTelip() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("tel", "ip", "0.0.0.0", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' Reads the exten entry of the tel section; returns an empty string when none is stored.
    ''' </summary>
    Public Shared Function IniGetTelno() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("tel", "exten", "", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' Returns the literal "default" when no context is configured.
    ''' </summary>
    Public Shared Function IniGetContext() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("tel", "context", "default", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    Public Shared Function IniGetSipip() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("sip", "ip", "127.0.0.1", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' Returns a built-in user name when none has been saved.
    ''' </summary>
    Public Shared Function IniGetSipUser() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("sip", "user", "mark", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' Returns a built-in password when the entry is absent. The stored value is plain INI text.
    ''' </summary>
    Public Shared Function IniGetSipPass() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("sip", "password", "mysecret", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' Defaults to 5038 when the entry is absent. A saved value such as "5060abc" reads as 5060.
    ''' </summary>
    Public Shared Function IniGetSipPort() As Integer

        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        Return GetPrivateProfileInt("sip", "port", 5038, iniDataName)

    End Function
    ''' <summary>
    ''' Returns an empty string when no alertinfo entry is stored.
    ''' </summary>
    Public Shared Function IniGetAlertInfo() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("sip", "alertinfo", "", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' An empty result means no dialing prefix is configured.
    ''' </summary>
    Public Shared Function IniGetPrefix() As String
        Dim strname As New StringBuilder
        strname.Capacity = 256


        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        GetPrivateProfileString("plan", "prefix", "", strname, strname.Capacity, iniDataName)
        Return strname.ToString

    End Function
    ''' <summary>
    ''' Reads from Dialer.ini in the executable's folder, not the data folder, and creates no
    ''' folder. "AMI" is returned when the global method entry is absent.
    ''' </summary>
    Public Shared Function IniGetMethod() As String
        Dim strName As New StringBuilder
        strName.Capacity = 256

        GetPrivateProfileString("global", "method", "AMI", strName, strName.Capacity, iniExeName)
        Return strName.ToString

    End Function

    ''' <summary>
    ''' Setters trim surrounding spaces before writing, so " 1001 " is stored as "1001". A Nothing
    ''' value throws on Trim before anything is written.
    ''' </summary>
    Public Shared Function IniSetKey(ByVal key As String, ByVal setvalue As String) As Integer
        If Not (System.IO.File.Exists(iniDataPath)) Then
            System.IO.Directory.CreateDirectory(iniDataPath)

        End If
        Return WritePrivateProfileString(key, "key", setvalue.Trim, iniRegiName)
    End Function
    ''' <summary>
    ''' Writes to the same per-key file and section layout that IniGetDefaultIcon reads.
    ''' </summary>
    Public Shared Function IniSetDefaultIcon(ByVal key As String, ByVal setvalue As String) As Integer
        Return WritePrivateProfileString(key, "defaultIcon", setvalue.Trim, iniRegiName)
    End Function
    Public Shared Function IniSetCommand(ByVal key As String, ByVal setvalue As String) As Integer
        Return WritePrivateProfileString(key, "command", setvalue.Trim, iniRegiName)
    End Function
    ''' <summary>
    ''' Numeric settings are taken as strings and stored as text. IniGetDialog parses them back, so
    ''' "1" saved here reads as 1.
    ''' </summary>
    Public Shared Function IniSetDialog(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("pc", "dialog", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetPcip(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("pc", "ip", setvalue.Trim, iniDataName)
    End Function
    ''' <summary>
    ''' Read back by IniGetPosition, which treats an absent entry as 1.
    ''' </summary>
    Public Shared Function IniSetPosition(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("pc", "position", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetTelip(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("tel", "ip", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetTelno(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("tel", "exten", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetContext(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("tel", "context", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetSipip(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("sip", "ip", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetSipUser(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("sip", "user", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetSipPass(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("sip", "password", setvalue.Trim, iniDataName)
    End Function
    ''' <summary>
    ''' Stored as text and parsed by IniGetSipPort; a non-numeric value reads back as 0.
    ''' </summary>
    Public Shared Function IniSetSipPort(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("sip", "port", setvalue.Trim, iniDataName)
    End Function
    Public Shared Function IniSetAlertInfo(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("sip", "alertinfo", setvalue.Trim, iniDataName)
    End Function
    ''' <summary>
    ''' Writing an empty string stores an empty entry, which IniGetPrefix returns as "".
    ''' </summary>
    Public Shared Function IniSetPrefix(ByVal setvalue As String) As Integer
        Return WritePrivateProfileString("plan", "prefix", setvalue.Trim, iniDataName)
    End Function

End Class
