''' <summary>
''' Appends timestamped, level-tagged lines to daily log files named base_dd.log under the common
''' application data log folder, one file per day of the month. Each public method only picks a
''' level and forwards to WriteLog. WriteLog writes every level with no filtering and swallows all
''' errors, so logging never throws into the caller.
''' </summary>
Public Class Logger

    ''' <summary>
    ''' Base of the file names; AMI sets it to AMIDialer before logging.
    ''' </summary>
    Private m_FileName As String = "Logger"
    Const m_Extension As String = ".log"

    Const Trace_ As Integer = 0
    Const Information_ As Integer = 1
    Const Debug_ As Integer = 2
    Const Warning_ As Integer = 3
    Const Severe_ As Integer = 4

    Sub New()
    End Sub

    Sub New(ByVal name As String)
        m_FileName = name
    End Sub

    Public Property FileBaseName As String      ' （拡張子なし）
        Get
            Return m_FileName
        End Get
        Set(value As String)
            ' A Nothing name is stored as "", giving files such as _05.log.
            If value Is Nothing Then
                m_FileName = ""
            Else
                m_FileName = value
            End If
        End Set
    End Property

    ''' <summary>
    '''      ログに記録する
    ''' </summary>
    ''' <param name="msg">ログメッセージ</param>
    Public Sub Trace(msg As String)
        WriteLog(msg, Trace_)
    End Sub

    ''' <summary>
    '''      ログに記録する
    ''' </summary>
    ''' <param name="msg">ログメッセージ</param>
    Public Sub Debug(msg As String, Optional ex As Exception = Nothing)
        WriteLog(msg, Debug_, ex)
    End Sub

    ''' <summary>
    '''      ログに記録する
    ''' </summary>
    ''' <param name="msg">ログメッセージ</param>
    Public Sub Information(msg As String)
        WriteLog(msg, Information_)
    End Sub

    ''' <summary>
    '''      ログに記録する
    ''' </summary>
    ''' <param name="msg">ログメッセージ</param>
    Public Sub Warning(msg As String, Optional ex As Exception = Nothing)
        WriteLog(msg, Warning_, ex)
    End Sub

    ''' <summary>
    '''      ログに記録する
    ''' </summary>
    ''' <param name="msg">ログメッセージ</param>
    Public Sub Alerm(msg As String, Optional ex As Exception = Nothing)
        WriteLog(msg, Severe_, ex)
    End Sub


    Private Sub WriteLog(ByVal msg As String, ByVal lvl As Integer, Optional ByVal ex As Exception = Nothing)
        Try
            Dim dtNow As DateTime = Now
            Dim logFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\Lanvozo\Dialer\log"
            System.IO.Directory.CreateDirectory(logFolder)
            Dim path As String = logFolder + "\" & m_FileName & "_" & dtNow.ToString("dd") & m_Extension
            ' Removing tomorrow's day-number file keeps about a month of logs: on the 14th, the
            ' 15.log file from last month is deleted, so if anything was logged on the 14th, the
            ' 15th starts a fresh file.
            Call System.IO.File.Delete(logFolder + "\" & m_FileName & "_" & dtNow.AddDays(1).ToString("dd") & m_Extension)

            Dim lvlMsg As String = ""
            Select Case lvl
                Case Trace_ : lvlMsg = "[Trc]: "
                Case Debug_ : lvlMsg = "[Dbg]: "
                Case Information_ : lvlMsg = "[Inf]: "
                Case Warning_ : lvlMsg = "[War]: "
                Case Severe_ : lvlMsg = "[Err]: "
                Case Else : lvlMsg = "[---]: "
            End Select
            ' Each line is local time to milliseconds, a label such as [Err]: for Alerm, then the
            ' message; an exception follows on a new tab-indented line with its full ToString.
            Dim str As String = dtNow.ToString("yyyy/MM/dd HH:mm:ss.fff") & " " & lvlMsg & msg
            If ex IsNot Nothing Then str &= vbCrLf & vbTab & ex.ToString
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                ' True appends to the day's file in UTF-8. A write failure, such as a locked file,
                ' is dropped by the inner Catch, and the Finally still closes the writer.
                writer = New System.IO.StreamWriter(path, True, System.Text.Encoding.UTF8)
                writer.WriteLine(str)
            Catch ex1 As Exception

            Finally
                If writer IsNot Nothing Then
                    writer.Close()
                End If
            End Try

        Catch ex2 As Exception
        End Try
    End Sub

End Class
