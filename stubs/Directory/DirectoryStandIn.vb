' Stand-in for Active Directory, which this machine does not have: a small LDAPv3 server on
' 127.0.0.1 (ports 389 and 636 unless --ports says otherwise; Mono's client speaks plain LDAP on
' both) that answers what Mono's System.DirectoryServices sends for the page's account check.
' Simple bind: success for a known domain\user with its password, invalidCredentials otherwise.
' Search: the entries whose sAMAccountName equals the filter's value, with the attributes asked
' for, then the done message; a connection that is not bound is refused. Unbind closes it.
' Accounts come from the file given, one a line: domain\user password common name
'   DirectoryStandIn.exe [--ports 389,636] [ACCOUNTS]
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module DirectoryStandIn

    Private Class Account
        Public Domain As String
        Public UserName As String
        Public Password As String
        Public CommonName As String
    End Class

    Private ReadOnly Accounts As New List(Of Account)

    ' LDAP result codes
    Private Const Success As Integer = 0
    Private Const OperationsError As Integer = 1
    Private Const InvalidCredentials As Integer = 49

    Sub Main(args As String())
        Dim ports As Integer() = {389, 636}
        Dim i As Integer = 0
        While i < args.Length
            If args(i) = "--ports" Then
                ports = args(i + 1).Split(","c).Select(Function(p) Integer.Parse(p)).ToArray()
                i += 1
            Else
                LoadAccounts(args(i))
            End If
            i += 1
        End While

        For Each port As Integer In ports
            Dim listener As New TcpListener(IPAddress.Loopback, port)
            listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            listener.Start()
            Dim acceptor As New Thread(Sub() Accept(listener)) With {.IsBackground = True}
            acceptor.Start()
        Next
        Console.WriteLine("directory stand-in on 127.0.0.1, ports " & String.Join(", ", ports) & ", " & Accounts.Count & " accounts")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub LoadAccounts(fileName As String)
        For Each line As String In File.ReadAllLines(fileName)
            Dim parts As String() = line.Trim().Split(New Char() {" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < 3 OrElse parts(0).StartsWith("#") OrElse Not parts(0).Contains("\") Then Continue For
            Dim name As String() = parts(0).Split("\"c)
            Accounts.Add(New Account With {.Domain = name(0), .UserName = name(1), .Password = parts(1), .CommonName = parts(2)})
        Next
    End Sub

    Private Sub Accept(listener As TcpListener)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream As NetworkStream = client.GetStream()
            Dim bound As Account = Nothing
            Try
                Do
                    Dim message As Ber = Ber.Read(stream)
                    If message Is Nothing Then Exit Do
                    Dim parts As List(Of Ber) = message.Children()
                    Dim messageID As Integer = parts(0).AsInteger()
                    Dim operation As Ber = parts(1)
                    ' Operations other than bind, search and unbind get no reply at all here,
                    ' where Active Directory answers each such request.
                    Select Case operation.Tag
                        Case &H60 ' BindRequest
                            bound = Bind(operation.Children())
                            Reply(stream, messageID, Ber.Result(&H61, If(bound Is Nothing, InvalidCredentials, Success)))
                        Case &H63 ' SearchRequest
                            If bound Is Nothing Then
                                Reply(stream, messageID, Ber.Result(&H65, OperationsError, "A successful bind must be completed on the connection."))
                            Else
                                Search(stream, messageID, operation.Children())
                            End If
                        Case &H42 ' UnbindRequest
                            Exit Do
                    End Select
                Loop
            Catch ex As IOException
            End Try
        End Using
    End Sub

    ''' <summary>A simple bind as domain\user with its password; names compare without regard to case.</summary>
    Private Function Bind(request As List(Of Ber)) As Account
        Dim name As String = request(1).AsString()
        ' An anonymous bind, a bind by user principal name or distinguished name (no backslash),
        ' and any SASL bind all fail with invalidCredentials here; Active Directory accepts the
        ' anonymous simple bind and those names, and supports SASL.
        If request(2).Tag <> &H80 OrElse Not name.Contains("\") Then Return Nothing
        Dim password As String = request(2).AsString()
        Dim parts As String() = name.Split("\"c)
        Return Accounts.FirstOrDefault(Function(a) String.Equals(a.Domain, parts(0), StringComparison.OrdinalIgnoreCase) AndAlso
                                                   String.Equals(a.UserName, parts(1), StringComparison.OrdinalIgnoreCase) AndAlso
                                                   a.Password = password)
    End Function

    ''' <summary>Sends each entry whose sAMAccountName equals the filter's value, then the done message.</summary>
    Private Sub Search(stream As Stream, messageID As Integer, request As List(Of Ber))
        ' The base object, scope and limits in request(0) to request(5) are ignored, and any
        ' filter but an equality match on sAMAccountName finds nothing; Active Directory applies
        ' all of them.
        Dim wanted As String = SAMAccountNameOf(request(6))
        Dim attributes As List(Of String) = request(7).Children().Select(Function(a) a.AsString().ToLowerInvariant()).ToList()
        If wanted IsNot Nothing Then
            For Each account As Account In Accounts.Where(Function(a) String.Equals(a.UserName, wanted, StringComparison.OrdinalIgnoreCase))
                Dim values As New List(Of KeyValuePair(Of String, String)) From {
                    New KeyValuePair(Of String, String)("cn", account.CommonName),
                    New KeyValuePair(Of String, String)("sAMAccountName", account.UserName)}
                ' The DN is CN=name,DC=domain, with the domain as one label and no containers,
                ' unlike the full DNs Active Directory returns; only cn and sAMAccountName are
                ' ever sent.
                Dim dn As String = "CN=" & account.CommonName & ",DC=" & account.Domain
                Dim listed = values.Where(Function(v) attributes.Count = 0 OrElse attributes.Contains("*") OrElse attributes.Contains(v.Key.ToLowerInvariant())).
                    Select(Function(v) Ber.Sequence(&H30, Ber.Text(v.Key), Ber.Sequence(&H31, Ber.Text(v.Value))))
                Reply(stream, messageID, Ber.Sequence(&H64, Ber.Text(dn), Ber.Sequence(&H30, listed.ToArray())))
            Next
        End If
        Reply(stream, messageID, Ber.Result(&H65, Success))
    End Sub

    ''' <summary>The value of an equality filter on sAMAccountName, as Mono's client sends it; else Nothing.</summary>
    Private Function SAMAccountNameOf(filter As Ber) As String
        If filter.Tag <> &HA3 Then Return Nothing ' equalityMatch
        Dim pair As List(Of Ber) = filter.Children()
        Return If(String.Equals(pair(0).AsString(), "sAMAccountName", StringComparison.OrdinalIgnoreCase), pair(1).AsString(), Nothing)
    End Function

    Private Sub Reply(stream As Stream, messageID As Integer, operation As Byte())
        Dim message As Byte() = Ber.Sequence(&H30, Ber.Number(&H2, messageID), operation)
        stream.Write(message, 0, message.Length)
    End Sub

    ''' <summary>One BER element: its tag and its content, and the encoders for the answers.</summary>
    Private Class Ber
        Public Tag As Byte
        Public Content As Byte()

        ''' <summary>Reads one element; Nothing when the stream ends.</summary>
        Public Shared Function Read(stream As Stream) As Ber
            Dim tag As Integer = stream.ReadByte()
            If tag < 0 Then Return Nothing
            Dim length As Integer = ReadByteOrFail(stream)
            If length And &H80 Then
                Dim count As Integer = length And &H7F
                length = 0
                For i As Integer = 1 To count
                    length = length * 256 + ReadByteOrFail(stream)
                Next
            End If
            Dim content(length - 1) As Byte
            Dim done As Integer = 0
            While done < length
                Dim n As Integer = stream.Read(content, done, length - done)
                If n = 0 Then Throw New IOException("The connection closed inside a message.")
                done += n
            End While
            Return New Ber With {.Tag = CByte(tag), .Content = content}
        End Function

        Private Shared Function ReadByteOrFail(stream As Stream) As Integer
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Throw New IOException("The connection closed inside a message.")
            Return b
        End Function

        Public Function Children() As List(Of Ber)
            Dim list As New List(Of Ber)
            Using inner As New MemoryStream(Content)
                Do
                    Dim child As Ber = Read(inner)
                    If child Is Nothing Then Exit Do
                    list.Add(child)
                Loop
            End Using
            Return list
        End Function

        Public Function AsInteger() As Integer
            Dim value As Integer = If(Content.Length > 0 AndAlso Content(0) >= &H80, -1, 0)
            For Each b As Byte In Content
                value = value * 256 + b
            Next
            Return value
        End Function

        Public Function AsString() As String
            Return Encoding.UTF8.GetString(Content)
        End Function

        Public Shared Function Encode(tag As Byte, content As Byte()) As Byte()
            Dim header As New List(Of Byte) From {tag}
            If content.Length < &H80 Then
                header.Add(CByte(content.Length))
            Else
                Dim length As Byte() = BitConverter.GetBytes(content.Length).Reverse().SkipWhile(Function(b) b = 0).ToArray()
                header.Add(CByte(&H80 Or length.Length))
                header.AddRange(length)
            End If
            Return header.Concat(content).ToArray()
        End Function

        Public Shared Function Sequence(tag As Byte, ParamArray parts As Byte()()) As Byte()
            Return Encode(tag, parts.SelectMany(Function(p) p).ToArray())
        End Function

        Public Shared Function Text(value As String) As Byte()
            Return Encode(&H4, Encoding.UTF8.GetBytes(value))
        End Function

        Public Shared Function Number(tag As Byte, value As Integer) As Byte()
            Dim bytes As Byte() = BitConverter.GetBytes(value).Reverse().ToArray()
            Dim start As Integer = 0
            While start < 3 AndAlso ((bytes(start) = 0 AndAlso bytes(start + 1) < &H80) OrElse (bytes(start) = &HFF AndAlso bytes(start + 1) >= &H80))
                start += 1
            End While
            Return Encode(tag, bytes.Skip(start).ToArray())
        End Function

        ''' <summary>An LDAPResult under the operation's tag: the code, an empty matched DN and the message.</summary>
        Public Shared Function Result(tag As Byte, resultCode As Integer, Optional diagnostic As String = "") As Byte()
            Return Sequence(tag, Number(&HA, resultCode), Text(""), Text(diagnostic))
        End Function
    End Class

End Module
