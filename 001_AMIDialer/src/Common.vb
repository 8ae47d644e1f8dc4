' Reads and writes the dialer's settings in INI files through the Win32 private-profile functions.
' Dialer.ini in the common application data folder holds the pc, tel, sip and plan settings.
' Dialer.ini in the program's folder holds the global method. Registory.ini in the data folder
' gives each caller-supplied key its own section with key, defaultIcon and command entries. Every
' getter passes a default that comes back when the entry is absent, and every setter trims its
' value and writes it as text.
Imports System.Text


Public Class Common

    'INIファイル書き込み用のDLL関数
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" (
    ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    'INIファイル読み取り用のDLL関数
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" (
    ByVal lpAppName As String, ByVal lpKeyName As String,
    ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder,
    ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    'INIファイル読み取り用のDLL関数
    Public Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" (
    ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    '定数宣言
    Private Shared iniDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Lanvozo\Dialer\"
    ''' <summary>
    ''' ApplicationBase is the folder the program was started from, so iniExeName sits beside the
    ''' executable.
    ''' </summary>
    Private Shared iniExePath As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase
    Private Shared iniDataName As String = iniDataPath + "Dialer.ini"
    Private Shared iniExeName As String = iniExePath + "Dialer.ini"
    Private Shared iniRegiName As String = iniDataPath + "Registory.ini"

    '取得関数群
    Public Shared Function IniGetKey(ByVal key As String) As String

        Dim getSt As New StringBuilder()
        ' Capacity is also handed to the API as nSize, so at most 255 characters are returned.
        getSt.Capacity = 256
        ' Makes sure the data folder exists before the profile call; CreateDirectory leaves an
        ' existing folder untouched.
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString(key, "key", "", getSt, getSt.Capacity, iniRegiName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetDefaultIcon(ByVal key As String) As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString(key, "defaultIcon", "", getSt, getSt.Capacity, iniRegiName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetCommand(ByVal key As String) As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString(key, "command", "", getSt, getSt.Capacity, iniRegiName)

        Return getSt.ToString()

    End Function

    ''' <summary>
    ''' Reads from the program-folder Dialer.ini and falls back to AMI; it does not touch the data
    ''' folder, since it reads nothing from it.
    ''' </summary>
    Public Shared Function IniGetMethod() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256

        GetPrivateProfileString("global", "method", "AMI", getSt, getSt.Capacity, iniExeName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetDialog() As Integer

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Dialog falls back to 0 and position to 1 when never saved.
        Return GetPrivateProfileInt("pc", "dialog", 0, iniDataName)

    End Function

    Public Shared Function IniGetPcip() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("pc", "ip", "0.0.0.0", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetPosition() As Integer

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        Return GetPrivateProfileInt("pc", "position", 1, iniDataName)

    End Function

    Public Shared Function IniGetTelip() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("tel", "ip", "0.0.0.0", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetTelno() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Main passes this value to AMIDial as the Originate channel; it is empty when unset.
        GetPrivateProfileString("tel", "exten", "", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetContext() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Falls back to the context name "default".
        GetPrivateProfileString("tel", "context", "default", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetSipip() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Falls back to the loopback address, so an unconfigured install looks for the manager on
        ' the same machine.
        GetPrivateProfileString("sip", "ip", "127.0.0.1", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetSipUser() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' User and password fall back to built-in values, so a login is attempted even on an
        ' unconfigured machine.
        GetPrivateProfileString("sip", "user", "mark", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetSipPass() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "password", "mysecret", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetSipPort() As Integer

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' 5038 is the usual AMI TCP port and is returned when no port is saved.
        Return GetPrivateProfileInt("sip", "port", 5038, iniDataName)

    End Function

    Public Shared Function IniGetAlertInfo() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' An empty value makes Main send no Variable line with the Originate.
        GetPrivateProfileString("sip", "alertinfo", "", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function

    Public Shared Function IniGetPrefix() As String

        Dim getSt As New StringBuilder()
        getSt.Capacity = 256
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Main puts this in front of the digits it dials; the empty default leaves the number
        ' unchanged.
        GetPrivateProfileString("plan", "prefix", "", getSt, getSt.Capacity, iniDataName)

        Return getSt.ToString()

    End Function


    '書込関数群
    Public Shared Function IniSetKey(ByVal key As String, ByVal setvalue As String) As Integer

        ' The Registory.ini setters write under the caller's section; Trim removes surrounding
        ' spaces, so " 5 " is stored as "5".
        Return WritePrivateProfileString(key, "key", setvalue.Trim, iniRegiName)

    End Function

    Public Shared Function IniSetDefaultIcon(ByVal key As String, ByVal setvalue As String) As Integer

        Return WritePrivateProfileString(key, "defaultIcon", setvalue.Trim, iniRegiName)

    End Function

    Public Shared Function IniSetCommand(ByVal key As String, ByVal setvalue As String) As Integer

        Return WritePrivateProfileString(key, "command", setvalue.Trim, iniRegiName)

    End Function

    Public Shared Function IniSetDialog(ByVal setvalue As String) As Integer

        Return WritePrivateProfileString("pc", "dialog", setvalue.Trim, iniDataName)

    End Function

    Public Shared Function IniSetPcip(ByVal setvalue As String) As Integer

        Return WritePrivateProfileString("pc", "ip", setvalue.Trim, iniDataName)

    End Function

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

    Public Shared Function IniSetSipPort(ByVal setvalue As String) As Integer

        ' The port is stored as text and IniGetSipPort reads it back as an integer.
        Return WritePrivateProfileString("sip", "port", setvalue.Trim, iniDataName)

    End Function

    Public Shared Function IniSetAlertInfo(ByVal setvalue As String) As Integer

        Return WritePrivateProfileString("sip", "alertinfo", setvalue.Trim, iniDataName)

    End Function

    Public Shared Function IniSetPrefix(ByVal setvalue As String) As Integer

        Return WritePrivateProfileString("plan", "prefix", setvalue.Trim, iniDataName)

    End Function

End Class
