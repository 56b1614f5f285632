Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports Moserware.Security.Cryptography

''' <summary>A freshly laid-out site, started by the project's own start script on a free port.</summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Root is found once per test process by walking up from the test binaries' folder to the
    ''' first one that holds site.sh; every script call and the accounts file path are built from
    ''' it.
    ''' </summary>
    Public Shared ReadOnly Root As String = FindRoot()
    ''' <summary>
    ''' Each Site gets its own temp folder named from a fresh GUID in "N" form (32 hex digits, no
    ''' dashes), so tests never share a layout, database or web.config.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "site-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer

    Public Sub New()
        ' Binding port 0 on loopback lets the OS pick a free port; the listener is stopped
        ' straight away so the started site can take that number.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' The folder is laid out before the site starts on it, so the constructor leaves a running
        ' site that Dispose has to stop.
        Script("layout", Folder)
        Start()
    End Sub

    Private Shared Function FindRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs one parent folder per pass until site.sh is found; TrimEnd first drops a trailing
        ' separator, because GetDirectoryName of "a/b/" gives "a/b" rather than "a".
        While Not File.Exists(Path.Combine(folder, "site.sh"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return folder
    End Function

    Private Shared Sub Script(ParamArray args As String())
        ' Each argument is wrapped in double quotes so a path with spaces stays one word for bash;
        ' with UseShellExecute off, bash is started directly and its output is not redirected.
        Dim info As New ProcessStartInfo("bash", """" & Path.Combine(Root, "site.sh") & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False}
        Using p As Process = Process.Start(info)
            p.WaitForExit()
            ' Blocks until the script ends; a nonzero exit becomes an exception naming the
            ' subcommand in args(0), so a failed layout or start fails the test in the
            ' constructor.
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("site.sh " & args(0) & " failed")
        End Using
    End Sub

    Public Sub Start()
        ' Passes the folder, the chosen port and the tests' accounts.txt; Stop and Start can be
        ' called again on one Site to restart the host on the same folder and port.
        Script("start", Folder, Port.ToString(), Path.Combine(Root, "tests", "accounts.txt"))
    End Sub

    Public Sub [Stop]()
        Script("stop", Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the host before the recursive delete, so the folder is not removed under a running
        ' site.
        [Stop]()
        Directory.Delete(Folder, True)
    End Sub

    Public Function FilePath(relative As String) As String
        Return Path.Combine(Folder, relative)
    End Function

    Public Property Stage As String
        Get
            ' The setup stage is the whole text of App_Data/SetupStage.txt; the setter overwrites
            ' it, which lets a test move the site to another stage between requests.
            Return File.ReadAllText(FilePath("App_Data/SetupStage.txt"))
        End Get
        Set(value As String)
            File.WriteAllText(FilePath("App_Data/SetupStage.txt"), value)
        End Set
    End Property

    Public Function AppSetting(key As String) As String
        ' Reads the raw web.config text with a regex that needs exactly this attribute order and
        ' one space before "/>"; a missing key gives an empty string, and the key is put into the
        ' pattern as is.
        Return Regex.Match(File.ReadAllText(FilePath("web.config")), "<add key=""" & key & """ value=""([^""]*)"" />").Groups(1).Value
    End Function

    ''' <summary>The first column of the first row, as text; Nothing when there is no row.</summary>
    Public Function Query(sql As String) As String
        ' A new connection per call sees whatever the running site has committed; statements that
        ' return no row, such as CREATE TRIGGER, also run through here and yield Nothing.
        Using connection As New SqliteConnection("Data Source=" & FilePath("App_Data/Setup.db"))
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                Dim value As Object = command.ExecuteScalar()
                ' A missing row and a SQL NULL both become Nothing, so tests can assert Null for
                ' either; other values come back as text, e.g. a COUNT(*) of 5 as "5".
                Return If(value Is Nothing OrElse value Is DBNull.Value, Nothing, value.ToString())
            End Using
        End Using
    End Function

    ''' <summary>The encryption and HMAC keys rebuilt from Secret1..4, shares or halves.</summary>
    Public Function StoredKeys(fips As Boolean) As Byte()()
        ' With FIPS the web.config part and the database part are simply concatenated; otherwise
        ' they are treated as two shares, joined by a line feed and combined, and the recovered
        ' text is the hex key.
        Dim join = Function(a As String, b As String) If(fips, a & b, SecretCombiner.Combine(a & vbLf & b).RecoveredTextString)
        ' Returns {encryption key, HMAC key}, built from Secret1 with Secret3 and from Secret2
        ' with Secret4; the tests expect 62 and 64 hex digits, so 31 and 32 bytes.
        Return {Passwordstate.Crypto.ToHexBytes(join(AppSetting("Secret1"), Query("SELECT Secret3 FROM SystemSettings"))),
                Passwordstate.Crypto.ToHexBytes(join(AppSetting("Secret2"), Query("SELECT Secret4 FROM SystemSettings")))}
    End Function

    ''' <summary>Checks the HMAC and decrypts what AES_Encrypt stored: Base64 of IV, ciphertext and HMAC.</summary>
    Public Shared Function Decrypt(stored As String, keys As Byte()()) As String
        ' The decoded bytes are a 16-byte IV, then ciphertext, then a 32-byte HMAC-SHA256 tag;
        ' e.g. 80 bytes split as 16 + 32 + 32.
        Dim data As Byte() = Convert.FromBase64String(stored)
        ' The IV stays with the ciphertext because the tag is computed over both together.
        Dim message As Byte() = data.Take(data.Length - 32).ToArray()
        Using hmac As New HMACSHA256(keys(1))
            ' The tag is checked with the HMAC key before anything is decrypted; a mismatch throws
            ' CryptographicException.
            If Not hmac.ComputeHash(message).SequenceEqual(data.Skip(data.Length - 32)) Then Throw New CryptographicException("HMAC does not match")
        End Using
        Using aes As Aes = Aes.Create(), sha As SHA256 = SHA256.Create()
            ' The AES key is the SHA-256 hash of the encryption key, turning its 31 bytes into a
            ' 32-byte AES-256 key.
            aes.Key = sha.ComputeHash(keys(0))
            aes.IV = message.Take(16).ToArray()
            Using decryptor = aes.CreateDecryptor()
                ' Decrypts from offset 16, past the IV, with the defaults of Aes.Create (CBC with
                ' PKCS7 padding) and reads the plaintext as UTF-8.
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(message, 16, message.Length - 16))
            End Using
        End Using
    End Function

End Class

''' <summary>Requests the step as a browser does: cookies kept, the form posted back with its hidden fields.</summary>
Public Class Browser

    ''' <summary>
    ''' One cookie container per Browser keeps the session from the first Get for later posts; a new
    ''' Browser starts a new session.
    ''' </summary>
    Private ReadOnly Cookies As New CookieContainer()
    Private ReadOnly Url As String
    ''' <summary>
    ''' Hidden fields from the last 200 response; Post starts from them so the page receives a real
    ''' postback.
    ''' </summary>
    Private HiddenFields As New Dictionary(Of String, String)

    ''' <summary>
    ''' Status, Location and Body describe only the last request and are overwritten by each Get or
    ''' Post.
    ''' </summary>
    Public Status As Integer
    Public Location As String
    Public Body As String

    ''' <summary>The fields of a good Next with Forms authentication, as the page first shows them filled in.</summary>
    Public Shared Function GoodForm() As Dictionary(Of String, String)
        ' Keys are the posted control names as the page spells them; PortNumber is left empty, and
        ' the Forms test expects 25 to be saved for it.
        Return New Dictionary(Of String, String) From {
            {"AuthenticationMedthod", "Forms"}, {"FIPSMode", "False"}, {"EmergencyAccessPassword", "Emergency#1"}, {"ConfirmPassword", "Emergency#1"},
            {"EmailServer", "mail.example.org"}, {"PortNumber", ""}, {"MB_SMTPAddress", "vault@example.org"}, {"UseMailboxtoSend", "True"}, {"MailTLS", "True"},
            {"UserName", "mailer"}, {"Password", "Mail#2"}, {"DomainName", "example"}, {"ProxyServer", "proxy:8080"}, {"ProxyUserName", "proxier"}, {"ProxyPassword", "Proxy#3"}}
    End Function

    ''' <summary>
    ''' Builds on GoodForm, switching the method to AD and filling in the domain and the read
    ''' account; tests flip LDAP to "False" for the other connection choice.
    ''' </summary>
    Public Shared Function ADForm(userName As String, password As String) As Dictionary(Of String, String)
        Dim form = GoodForm()
        form("AuthenticationMedthod") = "AD"
        form("ADDomainNetBIOS") = "corp"
        form("ADDomainLDAP") = "dc=localhost"
        form("LDAP") = "True"
        form("WindowsSyncUserID") = userName
        form("WindowsSyncPassword") = password
        Return form
    End Function

    Public Sub New(site As Site)
        ' Every request goes to this one step page on the loopback address and the site's own
        ' port.
        Url = "http://127.0.0.1:" & site.Port & "/setup/systemsettings.aspx"
    End Sub

    Public Sub [Get]()
        Send(Nothing)
    End Sub

    ''' <summary>Posts the form back, raising eventTarget's event (an image button is posted as its click point).</summary>
    Public Sub Post(fields As Dictionary(Of String, String), eventTarget As String)
        ' The hidden fields are copied first so any given field of the same name overwrites them.
        Dim form As New Dictionary(Of String, String)(HiddenFields)
        For Each field In fields
            form(field.Key) = field.Value
        Next
        ' The check button is an image button, so it is posted as its click point (.x and .y); any
        ' other target goes in __EVENTTARGET, e.g. "AuthenticationMedthod$1" for the second radio
        ' item.
        If eventTarget = "CheckPasswordButton1" Then
            form("CheckPasswordButton1.x") = "5"
            form("CheckPasswordButton1.y") = "5"
        Else
            form("__EVENTTARGET") = eventTarget
        End If
        ' Keys and values are URL-encoded, so the "#" in "Emergency#1" is sent as %23.
        Send(String.Join("&", form.Select(Function(f) WebUtility.UrlEncode(f.Key) & "=" & WebUtility.UrlEncode(f.Value))))
    End Sub

    Private Sub Send(formData As String)
        Dim request As HttpWebRequest = CType(WebRequest.Create(Url), HttpWebRequest)
        request.CookieContainer = Cookies
        ' Redirects are not followed, so tests can read the 302 and its Location header.
        request.AllowAutoRedirect = False
        If formData IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(formData)
            Using stream = request.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        ' An error status makes GetResponse throw WebException; its attached response is used so a
        ' test can assert codes such as 500, while a failure with no response still throws.
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Status = CInt(response.StatusCode)
            Location = response.Headers("Location")
            Body = New StreamReader(response.GetResponseStream()).ReadToEnd()
        End Using
        ' Hidden fields are refreshed only from 200 pages, so after a redirect or an error the
        ' earlier ones are kept; values are HTML-decoded back to what a browser would post.
        If Status = 200 Then
            HiddenFields = Regex.Matches(Body, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""").Cast(Of Match)().
                ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
        End If
    End Sub

    ''' <summary>The texts of the alerts that the response shows, in order.</summary>
    Public Function Alerts() As List(Of String)
        ' Takes the string literal of each alert("...") call, allowing escaped characters inside
        ' it, and unescapes it, so \" becomes ".
        Return Regex.Matches(Body, "alert\(""((?:[^""\\]|\\.)*)""\);").Cast(Of Match)().Select(Function(m) Regex.Unescape(m.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The input element with this id, as rendered; Nothing when it is not rendered.</summary>
    Public Function Input(id As String) As String
        ' Returns the first input tag that carries id="id" anywhere in it, so tests can look at
        ' its value and disabled attributes.
        Dim found As Match = Regex.Match(Body, "<input [^>]*id=""" & id & """[^>]*>")
        Return If(found.Success, found.Value, Nothing)
    End Function

End Class
