Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Stand-in for an Asterisk Manager Interface server, for trying and testing AMIDialer here. It
''' does only what AMI.AMIDial asks of a server: it greets, logs in one user, accepts originate
''' actions and prints each one (nothing is dialed), and logs off. Started as
''' AMIServer.exe PORT USER SECRET (port 0 takes a free one); it prints the port it listens on.
''' </summary>
Module AMIServer

    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Listening on port " & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream(), args(1), args(2))
                Catch ex As IOException
                    Console.WriteLine("Connection lost: " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' One connection: actions are "key: value" lines ended by a blank line, keys in any case.
    ''' </summary>
    Private Sub Serve(ByVal stream As NetworkStream, ByVal user As String, ByVal secret As String)
        Dim reader As New StreamReader(stream, Encoding.GetEncoding(932))
        Dim loggedIn As Boolean = False
        Reply(stream, "Asterisk Call Manager/1.3" & vbCrLf)
        Do
            Dim action As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim line As String = reader.ReadLine()
            Do While line IsNot Nothing AndAlso line <> ""
                Dim colon As Integer = line.IndexOf(":"c)
                If colon > 0 Then action(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                line = reader.ReadLine()
            Loop
            If line Is Nothing Then Exit Sub

            Select Case Value(action, "action").ToLowerInvariant()
                Case "login"
                    loggedIn = Value(action, "username") = user AndAlso Value(action, "secret") = secret
                    If loggedIn Then
                        Answer(stream, "Success", "Authentication accepted")
                    Else
                        Answer(stream, "Error", "Authentication failed")
                    End If
                Case "originate"
                    If loggedIn AndAlso Value(action, "channel") <> "" AndAlso Value(action, "exten") <> "" Then
                        Console.WriteLine("Originate channel=[" & Value(action, "channel") & "] context=[" & Value(action, "context") &
                                          "] exten=[" & Value(action, "exten") & "] variable=[" & Value(action, "variable") & "]")
                        Answer(stream, "Success", "Originate queued")
                    Else
                        Answer(stream, "Error", "Originate refused")
                    End If
                Case "logoff"
                    Answer(stream, "Goodbye", "Logged off")
                    Exit Sub
                Case Else
                    Answer(stream, "Error", "Unknown action")
            End Select
        Loop
    End Sub

    Private Function Value(ByVal action As Dictionary(Of String, String), ByVal key As String) As String
        Dim found As String = Nothing
        If action.TryGetValue(key, found) Then Return found
        Return ""
    End Function

    ''' <summary>A reply to an action: its response and message, ended by a blank line.</summary>
    Private Sub Answer(ByVal stream As NetworkStream, ByVal response As String, ByVal message As String)
        Reply(stream, "Response: " & response & vbCrLf & "Message: " & message & vbCrLf & vbCrLf)
    End Sub

    Private Sub Reply(ByVal stream As NetworkStream, ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

End Module
