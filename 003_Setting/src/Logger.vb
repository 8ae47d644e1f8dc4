''' <summary>
''' Appends timestamped, level-tagged lines to a per-day-of-month log file under the common
''' application data folder. The public level methods only choose a level and forward the message
''' and optional exception to WriteLog, which builds the path, rotates files and writes the line.
''' Rotation relies on naming by day of month and deleting tomorrow's file, so about one month of
''' logs is kept. Every failure is swallowed inside WriteLog, so logging cannot raise an error to
''' the caller.
''' </summary>
Public Class Logger

    ''' <summary>
    ''' Used as the base of the file name until a constructor argument or FileBaseName replaces it.
    ''' </summary>
    Dim m_FileName As String = "Logger"
    Const m_Extension As String = ".log"

    '重要度
    Const Trace_ As Integer = 0 'Trace:開発用の詳細トレース、極小
    Const Information_ As Integer = 1 'Info:通常の情報メッセージ、小
    Const Debug_ As Integer = 2 'Debug:デバッグ情報、中
    Const Warning_ As Integer = 3 'Warning:警告
    Const Severe_ As Integer = 4 'Severe:致命的な問題の発生

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="name">ファイル名（拡張子を除く）</param>
    Public Sub New(ByVal name As String)
        ' A Nothing name concatenates as an empty string in VB, giving a file such as "_14.log",
        ' the same as the setter's empty case.
        m_FileName = name
    End Sub

    ''' <summary>
    ''' ファイル名（拡張子を除く）
    ''' </summary>
    Public Property FileBaseName() As String
        Get
            Return (m_FileName)
        End Get
        Set(ByVal Value As String)
            ' Nothing is stored as an empty string, so the getter never returns Nothing after a
            ' set.
            If Value Is Nothing Then
                m_FileName = ""
            Else
                m_FileName = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' トレースログ　(レベル：極小）
    ''' </summary>
    ''' <param name="msg">出力メッセージ</param>
    Public Sub Trace(ByVal msg As String)
        WriteLog(msg, Trace_)
    End Sub

    ''' <summary>
    ''' デバッグログ　(レベル：中）
    ''' </summary>
    ''' <param name="msg">出力メッセージ</param>
    ''' <param name="ex">Exception</param>
    Public Sub Debug(ByVal msg As String, Optional ByVal ex As Exception = Nothing)
        WriteLog(msg, Debug_, ex)
    End Sub

    ''' <summary>
    ''' インフォメーションログ　(レベル：小）
    ''' </summary>
    ''' <param name="msg">出力メッセージ</param>
    Public Sub Information(ByVal msg As String)
        WriteLog(msg, Information_)
    End Sub

    ''' <summary>
    ''' ワーニングログ（警告ログ）
    ''' </summary>
    ''' <param name="msg">出力メッセージ</param>
    ''' <param name="ex">Exception</param>
    Public Sub Warning(ByVal msg As String, Optional ByVal ex As Exception = Nothing)
        WriteLog(msg, Warning_, ex)
    End Sub

    ''' <summary>
    ''' アラーム
    ''' </summary>
    ''' <param name="msg">出力メッセージ</param>
    ''' <param name="ex">Exception</param>
    Public Sub Alerm(ByVal msg As String, Optional ByVal ex As Exception = Nothing)
        ' Severe level, written with the "[Err]" tag.
        WriteLog(msg, Severe_, ex)
    End Sub

    ''' <summary>
    ''' ログ出力
    ''' </summary>
    ''' <param name="msg">出力メッセージ</param>
    ''' <param name="lvl">ログレベル</param>
    ''' <param name="ex">Exception</param>
    Private Sub WriteLog(ByVal msg As String, ByVal lvl As Integer, Optional ByVal ex As Exception = Nothing)
        ' This outer Try covers path building, folder creation and the delete, so any failure
        ' silently drops the line.
        Try
            ' A single timestamp drives both the file name and the line, so an entry written at
            ' midnight goes to the file that matches its own time.
            Dim dt As DateTime = Now

            '保存先フォルダの確保
            Dim sFilePath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Lanvozo\Dialer\log"
            ' CreateDirectory also creates missing parent folders, and does nothing when the
            ' folder exists.
            System.IO.Directory.CreateDirectory(sFilePath)

            ' With the default name on the 14th, this writes Logger_14.log and deletes
            ' Logger_15.log, removing last month's file before its day comes round again.
            Dim sFileName As String = sFilePath & "\" & m_FileName & "_" & dt.ToString("dd") & m_Extension

            'ファイルが1か月で上書きされるよう翌日のファイルを削除する
            System.IO.File.Delete(sFilePath & "\" & m_FileName & "_" & dt.AddDays(1).ToString("dd") & m_Extension)

            Dim preFmt As String = ""

            ' Levels only select the prefix; no level is filtered out. An unknown value is tagged
            ' "[---]".
            Select Case lvl
                Case Trace_ : preFmt = "[Trc]: "
                Case Debug_ : preFmt = "[Dbg]: "
                Case Information_ : preFmt = "[Inf]: "
                Case Warning_ : preFmt = "[War]: "
                Case Severe_ : preFmt = "[Err]: "
                Case Else : preFmt = "[---]: "
            End Select

            ' Produces, for example, "2000/01/14 09:05:03.120 [Inf]: started".
            Dim str As String = dt.ToString("yyyy/MM/dd HH:mm:ss.fff") & " " & preFmt & msg

            If ex IsNot Nothing Then
                ' The exception's full ToString, including the stack trace, follows on a new
                ' tab-indented line.
                str += vbNewLine & vbTab & ex.ToString
            End If

            'ファイルへの書き込み
            Dim writer As System.IO.StreamWriter = Nothing
            Try
                ' Opens in append mode with UTF-8. A byte order mark is written only when the file
                ' is first created.
                writer = New System.IO.StreamWriter(sFileName, True, System.Text.Encoding.UTF8)
                writer.WriteLine(str)
            Catch ex2 As Exception

            Finally
                ' Close in Finally releases the file handle even if WriteLine fails, so the next
                ' call can open the file again.
                If writer IsNot Nothing Then
                    writer.Close()
                End If
            End Try
        Catch ex1 As Exception

        End Try
    End Sub

End Class
