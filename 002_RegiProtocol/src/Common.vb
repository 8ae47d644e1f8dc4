' Reads and writes the program's settings and its saved URI scheme backups through the Win32
' private profile (INI) functions, with one shared function per entry. Three INI files are used.
' The scheme backup file and the settings file live in a folder under the common application data
' folder, and the method name comes from an INI beside the executable. Most getters first make
' sure the data folder exists and then ask the API for the entry with a fixed default. Setters
' trim the value and write it back.
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft
Imports System.Text

Public Class Common

    'Ini操作の宣言
    <DllImport("KERNEL32.DLL")>
    Public Shared Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Copies at most nSize minus one characters plus a terminator into lpReturnedString and
    ''' returns the count copied. When the section or key is missing, lpDefault is copied instead.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)>
    Public Shared Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Returns nDefault when the key is missing; otherwise the stored text is parsed as an integer.
    ''' </summary>
    <DllImport("KERNEL32.DLL", CharSet:=CharSet.Auto)>
    Public Shared Function GetPrivateProfileInt(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    End Function

    'データファイルパス
    Private Shared iniDataPath As String = String.Concat(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "\Lanvozo\Dialer\")
    ''' <summary>
    ''' Folder the application was started from. Only the method setting is read from the INI kept
    ''' there.
    ''' </summary>
    Private Shared iniExePath As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase
    Private Shared iniDataName As String = iniDataPath & "Dialer.ini"
    Private Shared iniExeName As String = iniExePath & "Dialer.ini"
    ''' <summary>
    ''' Holds one section per URI scheme with key, defaultIcon and command entries, which
    ''' RegiProtocol uses to restore a scheme later.
    ''' </summary>
    Private Shared iniRegiName As String = iniDataPath & "Registory.ini"

    'iniから情報取得
    Public Shared Function IniGetKey(ByVal key As String) As String
        Dim values As New Text.StringBuilder
        ' A capacity of 256 limits each read to 255 characters, so longer stored values come back
        ' truncated.
        values.Capacity = 256

        ' Directory.CreateDirectory does nothing when the folder already exists, so this step only
        ' makes sure the folder is present before the API touches a file in it.
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Yields "yes", "no", or an empty string when the scheme was never saved. UnRegist treats
        ' these three results differently.
        GetPrivateProfileString(key, "key", "", values, values.Capacity, iniRegiName)
        Return values.ToString
    End Function
    Public Shared Function IniGetDefaultIcon(ByVal key As String) As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Empty means no foreign icon was recorded, either because the scheme had none or because
        ' the registry already held this program's own icon when it was saved.
        GetPrivateProfileString(key, "defaultIcon", "", values, values.Capacity, iniRegiName)
        Return values.ToString
    End Function
    Public Shared Function IniGetCommand(ByVal key As String) As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Empty under the same conditions as the icon: nothing recorded yet, or the recorded
        ' command was empty.
        GetPrivateProfileString(key, "command", "", values, values.Capacity, iniRegiName)
        Return values.ToString
    End Function

    'iniから情報取得
    Public Shared Function IniGetMethod() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        ' Read from the INI beside the executable rather than the data folder, so no folder is
        ' created here. "AMI" is returned when the entry is absent.
        GetPrivateProfileString("global", "method", "AMI", values, values.Capacity, iniExeName)
        Return values.ToString
    End Function

    'iniから情報取得
    Public Shared Function IniGetDialog() As Integer
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Integer settings go through GetPrivateProfileInt with fixed defaults: dialog 0 and
        ' position 1.
        Return GetPrivateProfileInt("pc", "dialog", 0, iniDataName)
    End Function
    Public Shared Function IniGetPcip() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("pc", "ip", "0.0.0.0", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetPosition() As Integer
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        Return GetPrivateProfileInt("pc", "position", 1, iniDataName)
    End Function
    Public Shared Function IniGetTelip() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("tel", "ip", "0.0.0.0", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetTelno() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' The extension has no default, so an unset entry reads as an empty string.
        GetPrivateProfileString("tel", "exten", "", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetContext() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' "default" is returned when no context is stored.
        GetPrivateProfileString("tel", "context", "default", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetSipip() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' Falls back to the loopback address when no SIP host is stored.
        GetPrivateProfileString("sip", "ip", "127.0.0.1", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetSipUser() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "user", "mark", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetSipPass() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "password", "mysecret", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetSipPort() As Integer
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' IniSetSipPort stores the port as text and it is read back here as an integer, 5038 when
        ' absent.
        Return GetPrivateProfileInt("sip", "port", 5038, iniDataName)
    End Function
    Public Shared Function IniGetAlertInfo() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        GetPrivateProfileString("sip", "alertinfo", "", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function
    Public Shared Function IniGetPrefix() As String
        Dim values As New Text.StringBuilder
        values.Capacity = 256

        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If

        ' The dialing prefix has no default, so an unset entry reads as an empty string.
        GetPrivateProfileString("plan", "prefix", "", values, values.Capacity, iniDataName)
        Return values.ToString
    End Function

    'iniに情報書き込み
    Public Shared Function IniSetKey(ByVal key As String, ByVal setvalue As String) As Integer
        ' WritePrivateProfileString creates the file and section when they are missing. It returns
        ' nonzero on success and 0 on failure. The value is trimmed first, so a Nothing argument
        ' throws. The API does not create a missing folder, so this first write of a save makes the
        ' data folder as the getters do.
        If System.IO.File.Exists(iniDataPath) = False Then
            System.IO.Directory.CreateDirectory(iniDataPath)
        End If
        IniSetKey = WritePrivateProfileString(key, "key", setvalue.Trim(), iniRegiName)
    End Function
    Public Shared Function IniSetDefaultIcon(ByVal key As String, ByVal setvalue As String) As Integer
        ' Unlike IniSetKey, this setter and the ones below do not create the data folder
        ' themselves. They rely on an earlier getter or IniSetKey call having made it. SaveRegist
        ' meets this by calling IniSetKey or IniGetKey before it writes the icon or command.
        IniSetDefaultIcon = WritePrivateProfileString(key, "defaultIcon", setvalue.Trim(), iniRegiName)
    End Function
    Public Shared Function IniSetCommand(ByVal key As String, ByVal setvalue As String) As Integer
        IniSetCommand = WritePrivateProfileString(key, "command", setvalue.Trim(), iniRegiName)
    End Function

    'iniに情報書き込み
    Public Shared Function IniSetDialog(ByVal setvalue As String) As Integer
        ' Numeric settings are passed as text. IniGetDialog reads this value back with
        ' GetPrivateProfileInt, so the value should be integer text.
        IniSetDialog = WritePrivateProfileString("pc", "dialog", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetPcip(ByVal setvalue As String) As Integer
        IniSetPcip = WritePrivateProfileString("pc", "ip", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetPosition(ByVal setvalue As String) As Integer
        ' Read back as an integer by IniGetPosition, which returns 1 when the entry is absent.
        IniSetPosition = WritePrivateProfileString("pc", "position", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetTelip(ByVal setvalue As String) As Integer
        IniSetTelip = WritePrivateProfileString("tel", "ip", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetTelno(ByVal setvalue As String) As Integer
        IniSetTelno = WritePrivateProfileString("tel", "exten", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetContext(ByVal setvalue As String) As Integer
        IniSetContext = WritePrivateProfileString("tel", "context", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetSipip(ByVal setvalue As String) As Integer
        IniSetSipip = WritePrivateProfileString("sip", "ip", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetSipUser(ByVal setvalue As String) As Integer
        IniSetSipUser = WritePrivateProfileString("sip", "user", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetSipPass(ByVal setvalue As String) As Integer
        ' Written as plain text, like every other entry in the settings INI.
        IniSetSipPass = WritePrivateProfileString("sip", "password", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetSipPort(ByVal setvalue As String) As Integer
        IniSetSipPort = WritePrivateProfileString("sip", "port", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetAlertInfo(ByVal setvalue As String) As Integer
        IniSetAlertInfo = WritePrivateProfileString("sip", "alertinfo", setvalue.Trim(), iniDataName)
    End Function
    Public Shared Function IniSetPrefix(ByVal setvalue As String) As Integer
        IniSetPrefix = WritePrivateProfileString("plan", "prefix", setvalue.Trim(), iniDataName)
    End Function
End Class
