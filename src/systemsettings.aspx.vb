' Drives the System Settings step of a web-based setup wizard. On first load it checks the wizard
' stage, tests database access and prefills the Active Directory fields. On Next it validates the
' form, then writes the initial configuration in a fixed order: it generates or rebuilds the
' encryption and HMAC keys into the session and saves system settings. It then adds default
' records, splits each key into two parts, stores the second parts in the SystemSettings table and
' the first parts in web.config, creates the self-destruct key, registers a trial license and
' moves to the admin-account stage. The session is the shared state between these steps, holding
' EncryptionKey, HMACKey and Secret1 to Secret4, so each writer must run before its readers. Keys
' are split either with the Moserware secret splitter or, in FIPS mode, by cutting the hex string
' in half, and the matching join routine must be used to rebuild them.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.UI
Imports System.Web.HttpContext
Imports System.Configuration
Imports Moserware.Security.Cryptography
Imports System.DirectoryServices
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.ServiceProcess
Imports System.Web
Imports Passwordstate

Partial Class setup_systemsettings
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' On the first request this runs the setup checks, the database test and the AD prefill;
        ' postbacks only restore the password fields.
        If Not Page.IsPostBack Then

            Setup.Read_SetupStage()
            Setup.Read_HighAvailabilityOption()

            litHead.Text = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()

            Setup.UpdateInstallLogFile("System Settings page starting to load.")

            ' Session.Timeout is in minutes, so 2880 keeps the session alive for 48 hours; the
            ' generated keys and secrets live in the session until Next finishes.
            Session.Timeout = 2880 ' Each upgrade command sometimes takes a long time (i.e. > 20 minutes).

            ' Response.Redirect ends the request here, so a visitor whose session stage is
            ' anything other than System Settings never reaches the rest of the load.
            If Session("SetupStage") <> "System Settings" Then
                Response.Redirect("/setup/setupstage.aspx")
            End If

            If Current.Request.IsSecureConnection Then
                URLLabel.Text = HttpUtility.HtmlEncode("https://" & Current.Request.ServerVariables("HTTP_HOST").ToString & "/emergency")
            Else
                URLLabel.Text = HttpUtility.HtmlEncode("http://" & Current.Request.ServerVariables("HTTP_HOST").ToString & "/emergency")
            End If

            ' An empty LOGON_USER means IIS passed no Windows identity with the request, which is
            ' taken to mean forms-based authentication.
            If Current.Request.ServerVariables("LOGON_USER") = "" Then
                Session("FormsBasedAuthentication") = True
            Else
                Session("FormsBasedAuthentication") = False
            End If

            ' Prefills the AD fields; failures there are ignored, so setup continues on machines
            ' where the RootDSE query fails.
            QueryADDomainNetBIOS()

            ' Need to test database connectivity
            Setup.UpdateInstallLogFile("started testing of database connectivity.")
            ' Redirects to the database error page on any failure, which ends this load before the
            ' final log line.
            TestDatabaseConnectivity()
            Setup.UpdateInstallLogFile("Finished testing of database connectivity.")

            Setup.UpdateInstallLogFile("System Settings page finished loading.")

        Else
            ' keeps the entered passwords in the password fields across postbacks
            EmergencyAccessPassword.Attributes.Add("value", EmergencyAccessPassword.Text)
            ConfirmPassword.Attributes.Add("value", ConfirmPassword.Text)
        End If

    End Sub


    ''' <summary>
    ''' Tests connectivity with a real write: it clears SupportExpires on Client Access Licenses
    ''' rows, so success proves both that the connection string works and that the account can
    ''' update. The affected row count is not checked, so zero rows still counts as success. Any
    ''' exception stores its message in Session("SQLException") for the error page, disposes
    ''' whatever was created and redirects.
    ''' </summary>
    Sub TestDatabaseConnectivity()

        Dim dbConn As OleDbConnection = Nothing
        Dim dbCmd As OleDbCommand = Nothing

        Try

            Dim strSQL As String = ""
            Dim RowsAffected As Integer = 0

            dbConn = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            strSQL = "UPDATE [Licenses] SET SupportExpires = NULL WHERE LicenseType = 'Client Access Licenses'"
            dbCmd = New OleDbCommand(strSQL, dbConn)
            dbConn.Open()
            RowsAffected = dbCmd.ExecuteNonQuery
            dbConn.Close()

            dbCmd.Dispose()
            dbConn.Dispose()

        Catch ex As Exception
            If dbCmd IsNot Nothing Then dbCmd.Dispose()
            If dbConn IsNot Nothing Then dbConn.Dispose()
            Session("SQLException") = ex.Message.ToString
            Response.Redirect("/error/dbconnectivityerror3.aspx")
        End Try

    End Sub


    ''' <summary>
    ''' Fills the LDAP domain name, the NetBIOS name and a 'DOMAIN\' prefix for the sync account.
    ''' defaultNamingContext gives a distinguished name such as dc=corp,dc=local, and
    ''' Environment.UserDomainName is the domain of the account the site runs under, lowercased.
    ''' Every exception is swallowed and the fields stay as they were, for example when the server
    ''' is not in a domain.
    ''' </summary>
    Sub QueryADDomainNetBIOS()

        Try
            Using rootDSE As DirectoryEntry = New DirectoryEntry("LDAP://RootDSE")

                ADDomainLDAP.Text = rootDSE.Properties("defaultNamingContext").Value.ToString.ToLower
                ADDomainNetBIOS.Text = Environment.UserDomainName.ToString.ToLower
                WindowsSyncUserID.Text = Environment.UserDomainName.ToString.ToLower & "\"
            End Using

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Validates the form, showing one alert for each failed check, and runs the whole setup
    ''' sequence only if every check passes. Later steps read session values written by earlier
    ''' ones, so their order must be kept.
    ''' </summary>
    Protected Sub NextButton_Click(sender As Object, e As EventArgs) Handles NextButton.Click

        Dim ValidatePage As Boolean = True

        If EmergencyAccessPassword.Text = "" Then
            ValidatePage = False
            RadAjaxManager1.Alert("You must specify the Emergency Access login password.")
        End If

        If EmergencyAccessPassword.Text <> ConfirmPassword.Text Then
            ValidatePage = False
            RadAjaxManager1.Alert("The Emergency Access login passwords do not match.")
        End If

        If AuthenticationMedthod.SelectedValue = "AD" Then
            ' 'corp\svc' splits into two parts and passes; 'svc' gives one part and 'corp\' gives
            ' an empty second part, and both are rejected.
            Dim WindowsSyncDetails As String() = WindowsSyncUserID.Text.Split("\"c)
            If WindowsSyncDetails.Length < 2 OrElse WindowsSyncDetails(1) = "" Then
                ValidatePage = False
                RadAjaxManager1.Alert("You must specify a Username for the 'Active Directory Domain Read Privileges' account.")
            End If

            If WindowsSyncPassword.Text = "" Then
                ValidatePage = False
                RadAjaxManager1.Alert("You must specify a password for the 'Active Directory Domain Read Privileges' account.")
            End If
        End If

        If ValidatePage Then

            Setup.UpdateInstallLogFile("Next button on System Settings page clicked.")

            ' These are fixed defaults for settings this page does not ask for; they go straight
            ' into Setup_UpdateSystemSettings.
            Dim PasswordResetDuration As Integer = 10
            Dim FailedLoginPeriod As String = "00"
            Dim PasswordExpiryDays As String = "15"
            Dim PasswordComplexityPolicy As String = "A"

            Dim PasswordLength As Integer = 4
            Dim AllowedInactivityTimePeriod As Boolean = True
            Dim FailedLoginCount As String = "00"
            Dim FailedLoginTimePeriod As String = "30"
            Dim PasswordGeneratorPolicy As String = "No Policy"

            ' Setting this into session, as this value is used as cache & other places during the upgrade process
            HttpContext.Current.Session("LastActiveSessionTime") = System.DateTime.Now

            ' Main settings
            Dim ApplicationURL As String = ""
            ' Uses the same scheme and host logic as the emergency URL but without a path; this
            ' becomes the stored application URL.
            If Current.Request.IsSecureConnection Then
                ApplicationURL = "https://" & Current.Request.ServerVariables("HTTP_HOST")
            Else
                ApplicationURL = "http://" & Current.Request.ServerVariables("HTTP_HOST")
            End If


            ' Mailbox settings
            Dim PortNum As String = ""
            ' A blank port means 25; any other entry goes through CInt below, so non-numeric text
            ' raises an exception there.
            If PortNumber.Text = "" Then
                PortNum = "25"
            Else
                PortNum = PortNumber.Text
            End If


            ' Update Encryption keys
            Setup.UpdateInstallLogFile("Started generating encryption keys.")
            ' Must run before the secret steps further down, which read EncryptionKey and HMACKey
            ' from the session.
            GenerateNewEncryptionKeys(CBool(FIPSMode.SelectedValue))
            Setup.UpdateInstallLogFile("Finished generating encryption keys.")
            ' Stored as the list item's string value ("True" or "False"), not as a Boolean.
            Current.Session("FIPSMode") = FIPSMode.SelectedValue


            ' Update System Settings table
            Dim ADSyncEnabled As String = ""
            If AuthenticationMedthod.SelectedValue = "AD" Then
                ADSyncEnabled = "True"
            Else
                ADSyncEnabled = "False"
            End If

            Setup.UpdateInstallLogFile("Started updating the System Settings table.")
            ' FailedLoginCount and FailedLoginTimePeriod are joined as "00:30", and the culture
            ' passed is the current thread culture's name.
            Setup.Setup_UpdateSystemSettings(Threading.Thread.CurrentThread.CurrentCulture.ToString, PasswordResetDuration, PasswordComplexityPolicy, EmailServer.Text, CInt(PortNum), MB_SMTPAddress.Text, CBool(UseMailboxtoSend.SelectedValue), _
                                                UserName.Text, Password.Text, DomainName.Text, PasswordLength, AllowedInactivityTimePeriod, FailedLoginCount & ":" & FailedLoginTimePeriod, PasswordGeneratorPolicy, _
                                                ProxyServer.Text, ProxyUserName.Text, ProxyPassword.Text, EmergencyAccessPassword.Text, CBool(MailTLS.SelectedValue), ApplicationURL, CBool(FIPSMode.SelectedValue), CBool(ADSyncEnabled))

            Setup.UpdateInstallLogFile("Finished updating the System Settings table.")


            ' Add entries to various tables as per normal
            Dim CurrentServerName As String = ""
            ' Strips the port: 'server:8443' becomes 'server' and '[::1]:443' becomes '[::1]'.
            ' LastIndexOf is used so the colons inside an IPv6 literal stay.
            CurrentServerName = Current.Request.ServerVariables("HTTP_HOST")
            If CurrentServerName.Contains(":") Then
                CurrentServerName = CurrentServerName.Substring(0, CurrentServerName.LastIndexOf(":"))
            End If

            Setup.UpdateInstallLogFile("Started adding IgnoredURL field.")
            Setup.AddIgnoredURL(CurrentServerName, "0", "0", True)
            Setup.UpdateInstallLogFile("Finished adding IgnoredURL field.")

            Setup.UpdateInstallLogFile("Started AddPrivilegedAccountACL_For_NotRequired.")
            Setup.AddPrivilegedAccountACL_For_NotRequired()
            Setup.UpdateInstallLogFile("Finished AddPrivilegedAccountACL_For_NotRequired.")

            ' Only AD setups store the sync account credentials in privileged account 1 and
            ' register the domain, with the LDAP choice passed as a Boolean.
            If AuthenticationMedthod.SelectedValue = "AD" Then
                Setup.UpdateInstallLogFile("Started UpdatePrivilegedAccountCredentials().")
                UpdatePrivilegedAccountCredentials("1", WindowsSyncUserID.Text, WindowsSyncPassword.Text)
                Setup.UpdateInstallLogFile("Finished UpdatePrivilegedAccountCredentials().")

                Setup.UpdateInstallLogFile("Started Setup_AddNewADDomain().")
                Setup.Setup_AddNewADDomain(ADDomainNetBIOS.Text, ADDomainLDAP.Text, True, CBool(LDAP.SelectedValue))
                Setup.UpdateInstallLogFile("Finished Setup_AddNewADDomain().")
            End If

            Setup.UpdateInstallLogFile("Started Setup_ImportAllPowerShellScripts().")
            Setup.Setup_ImportAllPowerShellScripts()
            Setup.UpdateInstallLogFile("Finished Setup_ImportAllPowerShellScripts().")

            Setup.UpdateInstallLogFile("Started InsertRestrictedFeaturesRecords().")
            Setup.InsertRestrictedFeaturesRecords()
            Setup.UpdateInstallLogFile("Finished InsertRestrictedFeaturesRecords().")

            ' Web.config has not been written since GenerateNewEncryptionKeys read it, so this
            ' test takes the same path. An empty Secret1 means fresh keys that still need
            ' splitting, in the format that matches the FIPS choice.
            If System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~").AppSettings.Settings("Secret1").Value <> "" Then
                ' Keys rebuilt from the stored secrets keep them; the join left them in the session.
            ElseIf CBool(FIPSMode.SelectedValue) = False Then
                Setup.UpdateInstallLogFile("Started joining split secrets.")
                SplitKeysIntoSecrets()
                Setup.UpdateInstallLogFile("Finished joining split secrets.")
            Else
                Setup.UpdateInstallLogFile("Started joining split secrets (FIPS).")
                SplitKeysIntoSecrets_FIPS()
                Setup.UpdateInstallLogFile("Finished joining split secrets (FIPS).")
            End If


            Setup.UpdateInstallLogFile("Started UpdateKeysInSystemSettings().")
            ' Writes Secret3 and Secret4 to the database, and the next step writes Secret1 and
            ' Secret2 into web.config, so neither store alone holds a whole key.
            UpdateKeysInSystemSettings()
            Setup.UpdateInstallLogFile("Finished UpdateSecertsWebConfigFile().")

            Setup.UpdateInstallLogFile("Started UpdateSecertsWebConfigFile().")
            UpdateSecertsWebConfigFile()
            Setup.UpdateInstallLogFile("Finished UpdateSecertsWebConfigFile().")


            Setup.UpdateInstallLogFile("Started AddSelfDestructEncryptionKey().")
            ' Independent of the main keys; it creates its own key each time it runs.
            AddSelfDestructEncryptionKey()
            Setup.UpdateInstallLogFile("Finished AddSelfDestructEncryptionKey().")


            ' Insert the trial license key
            Dim LicenseName = "Passwordstate Trial"
            Dim Quantity As String = "5"
            Dim LicenseKey As String = ""
            ' Each mode has its own trial key string, chosen by the same FIPS setting used for the
            ' keys.
            If FIPSMode.SelectedValue = "False" Then
                LicenseKey = "22CD-9B1A-9BB5-6D95-DFF9-CC0F-AFEC-0C46-BDC6-D4AC-CBE9-57DC-5A2D-5529-49BD-6A3A-4C3D-4397-F8C3-7F28-CA2C-1332-F9CD-541F-6EDE-0F91-F9C4-134B-A3AA-8110-8CDB-8837"
            Else
                LicenseKey = "6E46-4E97-B354-690B-3004-306A-09C1-6451-B2E4-AE6B-49C3-3E58-9FD9-91D5-2C10-A997-DC0E-A1A7-69BB-B43C-D934-EE6F-F079-D4D3-5CE8-DD6C-452D-3EDB-13D6-69B4-E827-EA39"
            End If

            Setup.UpdateInstallLogFile("started RegisterPasswordstate().")
            ' Registers a five-seat trial under Client Access Licenses.
            Setup.RegisterPasswordstate("Client Access Licenses", LicenseName, Quantity, "Not Applicable", LicenseKey, True)
            Setup.UpdateInstallLogFile("started RegisterPasswordstate().")

            ' Records the next stage, then sends the browser to that stage's page.
            Setup.Write_SetupStage("Create Admin Account")

            HttpContext.Current.Response.Redirect("/setup/createadminaccount.aspx")

        End If

    End Sub


    ''' <summary>
    ''' Puts EncryptionKey and HMACKey into the session. With an empty Secret1 in web.config it
    ''' generates new keys and tests each candidate with the split-and-join routine of the chosen
    ''' mode; otherwise it rebuilds the existing keys from the stored parts. Each key gets up to 11
    ''' attempts: the counter starts at 0, rises after each failed test and the loop stops once it
    ''' reaches 11. If every attempt fails, that session key is left unset.
    ''' </summary>
    Public Shared Sub GenerateNewEncryptionKeys(FIPSMode As Boolean)

        Dim Secret1 As String = ""
        Dim config As System.Configuration.Configuration = System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~")
        Dim appSettings As AppSettingsSection = TryCast(config.GetSection("appSettings"), AppSettingsSection)
        ' A missing Secret1 entry would make Settings return Nothing and this line throw; an empty
        ' value selects key generation.
        Secret1 = appSettings.Settings("Secret1").Value.ToString
        If Secret1 = "" Then

            ' generating an Encryption key and testing it
            Dim EncryptionKeyLooper As Integer = 0
            Do
                ' Typed as Object and passed on unchanged; each test and each split routine casts
                ' it to Byte().
                Dim NewEncryptionKey As Object = Crypto.GenerateKey(31)

                If FIPSMode = False Then
                    If Test_New_EncryptionKey(NewEncryptionKey) = True Then
                        HttpContext.Current.Session("EncryptionKey") = NewEncryptionKey
                        Exit Do
                    End If
                Else
                    If Test_New_EncryptionKey_FIPS(NewEncryptionKey) = True Then
                        HttpContext.Current.Session("EncryptionKey") = NewEncryptionKey
                        Exit Do
                    End If
                End If

                EncryptionKeyLooper = EncryptionKeyLooper + 1
            Loop While EncryptionKeyLooper <= 10

            ' generating Hash key and testing it
            Dim HashKeyLooper As Integer = 0
            Do
                Dim NewHashKey As Object = Crypto.GenerateKey(32)
                If FIPSMode = False Then
                    If Test_New_HashKey(NewHashKey) = True Then
                        HttpContext.Current.Session("HMACKey") = NewHashKey
                        Exit Do
                    End If
                Else
                    If Test_New_HashKey_FIPS(NewHashKey) = True Then
                        HttpContext.Current.Session("HMACKey") = NewHashKey
                        Exit Do
                    End If

                End If
                HashKeyLooper = HashKeyLooper + 1

            Loop While HashKeyLooper <= 10

        Else
            ' Loading the existing key & storing into a sessions
            If FIPSMode = False Then
                ' The FIPS flag must match how the existing secrets were split, because the two
                ' join routines read the parts differently.
                JoinSplitSecrets()
            Else
                JoinSplitSecrets_FIPS()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Writes Session Secret1 and Secret2 into web.config by plain text replacement. Only an exact
    ''' empty entry such as &lt;add key="Secret1" value="" /&gt; is replaced, so a value already
    ''' set, or the same entry written with different spacing, is left untouched. The file is read
    ''' again before the Secret2 step so that the second write keeps the Secret1 change.
    ''' </summary>
    Public Shared Sub UpdateSecertsWebConfigFile()

        Dim ConfigFile As String = ""
        Dim ConfigContents As String = ""
        Dim SearchFor As String = ""
        Dim ReplaceWith As String = ""
        Dim ModifiedConfigFile As String = ""

        Dim config As System.Configuration.Configuration = System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~")
        Dim appSettings As AppSettingsSection = TryCast(config.GetSection("appSettings"), AppSettingsSection)

        ' updating Secret1 in web.config
        ConfigFile = HttpContext.Current.Server.MapPath("/web.config")
        Dim sr_ConfigFile As StreamReader = File.OpenText(ConfigFile)
        ConfigContents = sr_ConfigFile.ReadToEnd()

        If ConfigContents.IndexOf("<add key=""Secret1"" value="""" />") <> -1 Then

            SearchFor = "<add key=""Secret1"" value="""" />"
            ReplaceWith = "<add key=""Secret1"" value=""" & HttpContext.Current.Session("Secret1") & """ />"
            ModifiedConfigFile = ConfigContents.Replace(SearchFor, ReplaceWith)
            ' The reader is closed before WriteTextFile reopens the same file for writing.
            sr_ConfigFile.Close()

            WriteTextFile("/web.config", ModifiedConfigFile)

        Else
            sr_ConfigFile.Close()
        End If


        ' updating Secret2 in web.config
        ConfigFile = HttpContext.Current.Server.MapPath("/web.config")
        sr_ConfigFile = File.OpenText(ConfigFile)
        ConfigContents = sr_ConfigFile.ReadToEnd()

        If ConfigContents.IndexOf("<add key=""Secret2"" value="""" />") <> -1 Then

            SearchFor = "<add key=""Secret2"" value="""" />"
            ReplaceWith = "<add key=""Secret2"" value=""" & HttpContext.Current.Session("Secret2") & """ />"
            ModifiedConfigFile = ConfigContents.Replace(SearchFor, ReplaceWith)
            sr_ConfigFile.Close()

            WriteTextFile("/web.config", ModifiedConfigFile)

        Else
            sr_ConfigFile.Close()
        End If


        sr_ConfigFile.Dispose()

    End Sub

    ''' <summary>
    ''' Maps an app-relative path and overwrites the whole file with the given text; File.CreateText
    ''' creates the file if it is missing and writes UTF-8.
    ''' </summary>
    Public Shared Sub WriteTextFile(strFileNameAndPath As String, strContents As String)

        Dim PathToFile As String = HttpContext.Current.Server.MapPath(strFileNameAndPath)
        Dim objFileWriter As StreamWriter = File.CreateText(PathToFile)

        objFileWriter.Write(strContents)
        objFileWriter.Flush()
        objFileWriter.Close()

    End Sub

    ''' <summary>
    ''' Saves Secret3 and Secret4 from the session. OLE DB binds ? placeholders by position and
    ''' ignores the names, so the AddWithValue order must match the SQL. The statement has no WHERE
    ''' clause, so it updates every SystemSettings row.
    ''' </summary>
    Public Shared Sub UpdateKeysInSystemSettings()

        Dim strSQL As String = ""
        Dim RowsAffected As Integer = 0
        Dim dbConn As OleDbConnection
        Dim dbCmd As OleDbCommand

        dbConn = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)

        strSQL = "UPDATE [SystemSettings] SET Secret3 = ?, Secret4 = ?"

        dbCmd = New OleDbCommand(strSQL, dbConn)

        dbCmd.Parameters.AddWithValue("Secret3", HttpContext.Current.Session("Secret3"))
        dbCmd.Parameters.AddWithValue("Secret4", HttpContext.Current.Session("Secret4"))

        dbConn.Open()
        RowsAffected = dbCmd.ExecuteNonQuery
        dbConn.Close()

        dbCmd.Dispose()
        dbConn.Dispose()

    End Sub


    ''' <summary>
    ''' Splits each session key's hex form with SecretSplitter.SplitMessage(key, 2, 3) and keeps
    ''' only the first two shares. The encryption key's shares go to Secret1 and Secret3, and the
    ''' HMAC key's shares go to Secret2 and Secret4. Any later shares are dropped; JoinSplitSecrets
    ''' combines exactly these two.
    ''' </summary>
    Public Shared Sub SplitKeysIntoSecrets()

        Dim i As Integer = 0

        ' EncryptionKey
        Dim MySplitStringArray As IEnumerable(Of String)
        Dim MyKey As String = Crypto.ToHexString(CType(HttpContext.Current.Session("EncryptionKey"), Byte()))
        MySplitStringArray = SecretSplitter.SplitMessage(MyKey, 2, 3)
        Dim s As String

        For Each s In MySplitStringArray

            If i = 0 Then
                HttpContext.Current.Session("Secret1") = s
            End If

            If i = 1 Then
                HttpContext.Current.Session("Secret3") = s
            End If

            i = i + 1
        Next


        ' HashKey
        Dim MySplitStringArray2 As IEnumerable(Of String)
        Dim MyKey2 As String = Crypto.ToHexString(CType(HttpContext.Current.Session("HMACKey"), Byte()))
        MySplitStringArray2 = SecretSplitter.SplitMessage(MyKey2, 2, 3)
        Dim s2 As String
        ' The counter is reset so the HMAC shares are numbered from zero again.
        i = 0

        For Each s2 In MySplitStringArray2
            If i = 0 Then
                HttpContext.Current.Session("Secret2") = s2
            End If

            If i = 1 Then
                HttpContext.Current.Session("Secret4") = s2
            End If

            i = i + 1
        Next

    End Sub

    ''' <summary>
    ''' FIPS form of the split: each key's hex string is cut in two, with the first half going to
    ''' Secret1 or Secret2 and the rest to Secret3 or Secret4. With integer division a 64-character
    ''' string splits 32/32 and a 63-character one splits 31/32, the second half taking the extra
    ''' character.
    ''' </summary>
    Public Shared Sub SplitKeysIntoSecrets_FIPS()

        ' Splitting EncryptionKey
        Dim EncryptionKey As String
        Dim EncryptionKeyLength As Integer
        Dim EncryptionHalfwayPoint As Integer

        EncryptionKey = Crypto.ToHexString(CType(HttpContext.Current.Session("EncryptionKey"), Byte()))
        EncryptionKeyLength = EncryptionKey.Length
        EncryptionHalfwayPoint = EncryptionKeyLength \ 2

        HttpContext.Current.Session("Secret1") = EncryptionKey.Substring(0, EncryptionHalfwayPoint)
        HttpContext.Current.Session("Secret3") = EncryptionKey.Substring(EncryptionHalfwayPoint)


        ' Splitting Hash Key
        Dim HashKey As String
        Dim HashKeyLength As Integer
        Dim HashHalfwayPoint As Integer

        HashKey = Crypto.ToHexString(CType(HttpContext.Current.Session("HMACKey"), Byte()))
        HashKeyLength = HashKey.Length
        HashHalfwayPoint = HashKeyLength \ 2

        HttpContext.Current.Session("Secret2") = HashKey.Substring(0, HashHalfwayPoint)
        HttpContext.Current.Session("Secret4") = HashKey.Substring(HashHalfwayPoint)

    End Sub


    ''' <summary>
    ''' Rebuilds both keys for an existing install: Secret3 and Secret4 come from SystemSettings,
    ''' Secret1 and Secret2 come from web.config, and all four are also left in the session for
    ''' later steps. Each pair is combined with one share per line. A key is replaced in the session
    ''' only when the recovered text holds no control characters other than whitespace, so shares
    ''' that combine into garbage leave the previous session value.
    ''' </summary>
    Public Shared Sub JoinSplitSecrets()

        Dim config As System.Configuration.Configuration
        Dim appSettings As AppSettingsSection

        Dim dbConn As OleDbConnection
        Dim dbCmd As OleDbCommand

        Dim dbReader As OleDbDataReader

        Dim RecoveredEncryptionKey As CombinedSecret
        Dim RecoveredEncryptionKeyAsString As String
        Dim SecretMessageBuilder1 As StringBuilder

        Dim RecoveredHashKey As CombinedSecret
        Dim RecoveredHashKeyAsString As String
        Dim SecretMessageBuilder2 As StringBuilder

        Dim Secret1 As String = ""
        Dim Secret2 As String = ""
        Dim Secret3 As String = ""
        Dim Secret4 As String = ""
        Dim tmpSQL As String = ""

        dbConn = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        dbConn.Open()

        tmpSQL = "SELECT Secret3, Secret4 FROM [SystemSettings]"

        dbCmd = New OleDbCommand(tmpSQL, dbConn)
        dbReader = dbCmd.ExecuteReader

        If dbReader.HasRows Then
            ' Every row is read and the last one wins; with no rows, Secret3 and Secret4 stay
            ' empty and their session entries are not set.
            Do While dbReader.Read
                Secret3 = dbReader("Secret3").ToString
                Secret4 = dbReader("Secret4").ToString

                HttpContext.Current.Session("Secret3") = Secret3
                HttpContext.Current.Session("Secret4") = Secret4
            Loop
        End If

        dbReader.Dispose()
        dbCmd.Dispose()
        dbConn.Dispose()

        config = System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~")
        appSettings = TryCast(config.GetSection("appSettings"), AppSettingsSection)

        Secret1 = appSettings.Settings("Secret1").Value.ToString
        Secret2 = appSettings.Settings("Secret2").Value.ToString

        ' Storing Secrets in Sessions
        HttpContext.Current.Session("Secret1") = Secret1
        HttpContext.Current.Session("Secret2") = Secret2

        SecretMessageBuilder1 = New StringBuilder
        ' SecretCombiner receives the two shares as separate lines, in the order
        ' SplitKeysIntoSecrets produced them.
        SecretMessageBuilder1.AppendLine(Secret1).AppendLine(Secret3)

        RecoveredEncryptionKey = SecretCombiner.Combine(SecretMessageBuilder1.ToString)
        RecoveredEncryptionKeyAsString = RecoveredEncryptionKey.RecoveredTextString

        If Not RecoveredEncryptionKeyAsString.Any(Function(c) Char.IsControl(c) AndAlso Not Char.IsWhiteSpace(c)) Then
            HttpContext.Current.Session("EncryptionKey") = Crypto.ToHexBytes(RecoveredEncryptionKeyAsString)
        End If


        ' Updating HMAC Key
        SecretMessageBuilder2 = New StringBuilder
        SecretMessageBuilder2.AppendLine(Secret2).AppendLine(Secret4)

        RecoveredHashKey = SecretCombiner.Combine(SecretMessageBuilder2.ToString)
        RecoveredHashKeyAsString = RecoveredHashKey.RecoveredTextString

        If Not RecoveredHashKeyAsString.Any(Function(c) Char.IsControl(c) AndAlso Not Char.IsWhiteSpace(c)) Then
            HttpContext.Current.Session("HMACKey") = Crypto.ToHexBytes(RecoveredHashKeyAsString)
        End If

    End Sub


    ''' <summary>
    ''' FIPS counterpart of JoinSplitSecrets: it reads the same four parts and rebuilds each key by
    ''' concatenation, web.config half first and database half second. No plausibility check is made
    ''' here, so whatever the two halves hold goes straight into Crypto.ToHexBytes.
    ''' </summary>
    Public Shared Sub JoinSplitSecrets_FIPS()

        Dim config As System.Configuration.Configuration
        Dim appSettings As AppSettingsSection

        Dim dbConn As OleDbConnection
        Dim dbCmd As OleDbCommand

        Dim dbReader As OleDbDataReader

        Dim Secret1 As String = ""
        Dim Secret2 As String = ""
        Dim Secret3 As String = ""
        Dim Secret4 As String = ""

        Dim RecoveredEncryptionKey As String
        Dim RecoveredHashKey As String

        Dim tmpSQL As String = ""

        dbConn = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        dbConn.Open()

        tmpSQL = "SELECT Secret3, Secret4 FROM [SystemSettings]"

        dbCmd = New OleDbCommand(tmpSQL, dbConn)
        dbReader = dbCmd.ExecuteReader

        If dbReader.HasRows Then
            Do While dbReader.Read
                Secret3 = dbReader("Secret3").ToString
                Secret4 = dbReader("Secret4").ToString

                HttpContext.Current.Session("Secret3") = Secret3
                HttpContext.Current.Session("Secret4") = Secret4
            Loop
        End If

        dbReader.Dispose()
        dbCmd.Dispose()
        dbConn.Dispose()

        config = System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~")
        appSettings = TryCast(config.GetSection("appSettings"), AppSettingsSection)

        ' Joining Encryption Key FIPS
        Secret1 = appSettings.Settings("Secret1").Value.ToString
        Secret2 = appSettings.Settings("Secret2").Value.ToString

        HttpContext.Current.Session("Secret1") = Secret1
        HttpContext.Current.Session("Secret2") = Secret2

        ' Order matters: Secret1 followed by Secret3 reverses the cut made in
        ' SplitKeysIntoSecrets_FIPS.
        RecoveredEncryptionKey = Secret1 + Secret3
        HttpContext.Current.Session("EncryptionKey") = Crypto.ToHexBytes(RecoveredEncryptionKey)

        ' Joining Hash Key FIPS
        RecoveredHashKey = Secret2 + Secret4
        HttpContext.Current.Session("HMACKey") = Crypto.ToHexBytes(RecoveredHashKey)

    End Sub


    ''' <summary>
    ''' Runs a candidate key through the non-FIPS split and combine path used later. It returns True
    ''' whenever splitting, combining and converting back to bytes all finish without an exception,
    ''' and False on any exception.
    ''' </summary>
    Public Shared Function Test_New_EncryptionKey(EncryptionKey As Object) As Boolean

        Dim i As Integer = 0
        Dim ReturnValue As Boolean = True

        ' EncryptionKey
        Dim MySplitStringArray As IEnumerable(Of String)
        Dim MyKey As String
        Dim s As String

        Dim Secret1 As String = ""
        Dim Secret3 As String = ""

        Try

            MyKey = Crypto.ToHexString(CType(EncryptionKey, Byte()))
            MySplitStringArray = SecretSplitter.SplitMessage(MyKey, 2, 3)

            For Each s In MySplitStringArray

                If i = 0 Then
                    Secret1 = s
                End If

                If i = 1 Then
                    Secret3 = s
                End If

                i = i + 1
            Next


            Dim RecoveredEncryptionKey As CombinedSecret
            Dim RecoveredEncryptionKeyAsString As String
            Dim SecretMessageBuilder1 As StringBuilder

            SecretMessageBuilder1 = New StringBuilder
            SecretMessageBuilder1.AppendLine(Secret1).AppendLine(Secret3)

            RecoveredEncryptionKey = SecretCombiner.Combine(SecretMessageBuilder1.ToString)
            RecoveredEncryptionKeyAsString = RecoveredEncryptionKey.RecoveredTextString

            ' Assigning and then removing the session item makes the conversion run while leaving
            ' the session as it was.
            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(RecoveredEncryptionKeyAsString)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")

        Catch ex As Exception
            ReturnValue = False
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' FIPS version of the candidate test: it halves the hex string, rejoins the halves and
    ''' converts them back to bytes, returning False if any step throws.
    ''' </summary>
    Public Shared Function Test_New_EncryptionKey_FIPS(EncryptionKey As Object) As Boolean

        Dim ReturnValue As Boolean = True

        ' EncryptionKey
        Dim MyKey As String
        Dim EncryptionKeyLength As Integer
        Dim EncryptionHalfwayPoint As Integer

        Dim Secret1 As String = ""
        Dim Secret3 As String = ""
        Dim RecoveredEncryptionKey As String

        Try

            MyKey = Crypto.ToHexString(CType(EncryptionKey, Byte()))
            EncryptionKeyLength = MyKey.Length
            EncryptionHalfwayPoint = EncryptionKeyLength \ 2

            Secret1 = MyKey.Substring(0, EncryptionHalfwayPoint)
            Secret3 = MyKey.Substring(EncryptionHalfwayPoint)
            RecoveredEncryptionKey = Secret1 + Secret3

            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(RecoveredEncryptionKey)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")

        Catch ex As Exception
            ReturnValue = False
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Applies the same round trip as Test_New_EncryptionKey to an HMAC key candidate; it uses the
    ''' same Test_EncryptionKey session name, which is removed straight away.
    ''' </summary>
    Public Shared Function Test_New_HashKey(HashKey As Object) As Boolean

        Dim i As Integer = 0
        Dim ReturnValue As Boolean = True

        ' HashKey
        Dim MySplitStringArray As IEnumerable(Of String)
        Dim MyKey As String
        Dim s As String

        Dim Secret2 As String = ""
        Dim Secret4 As String = ""

        Try

            MyKey = Crypto.ToHexString(CType(HashKey, Byte()))
            MySplitStringArray = SecretSplitter.SplitMessage(MyKey, 2, 3)

            For Each s In MySplitStringArray

                If i = 0 Then
                    Secret2 = s
                End If

                If i = 1 Then
                    Secret4 = s
                End If

                i = i + 1
            Next


            Dim RecoveredHashKey As CombinedSecret
            Dim RecoveredHashKeyAsString As String
            Dim SecretMessageBuilder2 As StringBuilder

            SecretMessageBuilder2 = New StringBuilder
            SecretMessageBuilder2.AppendLine(Secret2).AppendLine(Secret4)

            RecoveredHashKey = SecretCombiner.Combine(SecretMessageBuilder2.ToString)
            RecoveredHashKeyAsString = RecoveredHashKey.RecoveredTextString

            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(RecoveredHashKeyAsString)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")

        Catch ex As Exception
            ReturnValue = False
        End Try

        Return ReturnValue

    End Function

    ''' <summary>
    ''' FIPS halve-and-rejoin test for an HMAC key candidate, returning False on any exception.
    ''' </summary>
    Public Shared Function Test_New_HashKey_FIPS(HashKey As Object) As Boolean

        Dim ReturnValue As Boolean = True

        ' HashKey
        Dim MyKey As String
        Dim Secret2 As String = ""
        Dim Secret4 As String = ""
        Dim HashKeyLength As Integer
        Dim HashHalfwayPoint As Integer
        Dim RecoveredHashKey As String

        Try

            MyKey = Crypto.ToHexString(CType(HashKey, Byte()))
            HashKeyLength = MyKey.Length
            HashHalfwayPoint = HashKeyLength \ 2

            Secret2 = MyKey.Substring(0, HashHalfwayPoint)
            Secret4 = MyKey.Substring(HashHalfwayPoint)
            RecoveredHashKey = Secret2 + Secret4

            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(RecoveredHashKey)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")

        Catch ex As Exception
            ReturnValue = False
        End Try

        Return ReturnValue

    End Function


    ''' <summary>
    ''' Stores a username and the AES_Encrypt form of the password for one privileged account row.
    ''' Placeholders are bound by position, so the parameter order UserName, Password,
    ''' PrivilegedAccountID must follow the SQL. An ID with no matching row updates nothing and
    ''' raises no error.
    ''' </summary>
    Public Shared Sub UpdatePrivilegedAccountCredentials(PrivilegedAccountID As String, UserName As String, Password As String)

        Dim strSQL As String = ""
        Dim DatabaseUpdated As Integer = 0

        Using dbConn As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)

            strSQL = "UPDATE [PrivilegedAccounts] SET UserName = ?, Password = ? "
            strSQL = strSQL & "WHERE (PrivilegedAccountID = ?)"

            Dim dbCmd As OleDbCommand = New OleDbCommand(strSQL, dbConn)
            dbCmd.Parameters.AddWithValue("UserName", UserName)
            dbCmd.Parameters.AddWithValue("Password", Crypto.AES_Encrypt(Password))
            dbCmd.Parameters.AddWithValue("PrivilegedAccountID", PrivilegedAccountID)

            dbConn.Open()
            DatabaseUpdated = dbCmd.ExecuteNonQuery
            dbConn.Close()
        End Using

    End Sub


    ''' <summary>
    ''' Tests the entered sync account against the directory and reports the result through a client
    ''' script. Splitting an empty string still yields one element, so index 0 is always present
    ''' here; a missing username part is handled inside AuthenticateAccount1.
    ''' </summary>
    Protected Sub CheckPasswordButton1_Click(sender As Object, e As ImageClickEventArgs) Handles CheckPasswordButton1.Click

        Dim ADDomainNetBIOS As String = ""
        Dim WindowsSyncDetails As String() = WindowsSyncUserID.Text.Split("\"c)
        ADDomainNetBIOS = WindowsSyncDetails(0)

        If WindowsSyncUserID.Text = "" Then
            RadAjaxManager1.Alert("'UserName' field is blank, so account validation cannot occur.")

        ElseIf AuthenticateAccount1(ADDomainNetBIOS) Then
            Dim verificationString As String = "ShowVerifyStatus1('UserName and Password matches');"
            ' Both outcomes use the same script key, so only one message is registered per
            ' postback.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ShowMessage", verificationString, True)

        Else
            Dim verificationString As String = "ShowVerifyStatus1('Domain or Account not found, or UserName/Password do not match.');"
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ShowMessage", verificationString, True)

        End If

        ' Resets the button image after the check.
        CheckPasswordButton1.ImageUrl = "~/images/red-heartbeat-16.png"

    End Sub

    Function AuthenticateAccount1(ADDomainNetBIOS As String) As Boolean

        Dim ADDomainName As String = ""
        Dim ADAuthenticationType As AuthenticationTypes = AuthenticationTypes.Secure
        Dim Success As Boolean = False
        Dim ADArray As String()
        Dim strUsername As String
        Dim UsernameOnly As String
        Dim de As DirectoryEntry
        Dim result As SearchResult
        Dim searcher As DirectorySearcher

        Try
            ADArray = WindowsSyncUserID.Text.Split("\"c)
            UsernameOnly = ADArray(1)

            ADDomainName = Passwordstate.ActiveDirectory.GetDomainFQDN(LCase(ADDomainLDAP.Text))

            If LDAP.SelectedValue = "False" Then
                ADAuthenticationType = AuthenticationTypes.SecureSocketsLayer
                ' When LDAP is "False", the connection switches to port 636 with
                ' SecureSocketsLayer. Otherwise Secure is used on the default port.
                ADDomainName = ADDomainName & ":636"
            End If


            strUsername = LCase(WindowsSyncUserID.Text)
            de = New DirectoryEntry("LDAP://" & ADDomainName, strUsername, WindowsSyncPassword.Text, ADAuthenticationType)

            Using de

                ' finding account by samAccountName
                searcher = New DirectorySearcher(de)
                ' Escapes the LDAP filter special characters (backslash, asterisk, parentheses and
                ' NUL) as hex escapes per RFC 4515. The backslash is handled first so later
                ' escapes are not escaped again, e.g. 'a*b' becomes (SAMAccountName=a\2ab).
                searcher.Filter = "(SAMAccountName=" & UsernameOnly.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(vbNullChar, "\00") & ")"
                searcher.PropertiesToLoad.Add("cn")

                result = searcher.FindOne()
                If result Is Nothing Then
                    Success = False
                Else
                    Success = True
                End If

                result = Nothing
                searcher.Dispose()
                searcher = Nothing

            End Using
        Catch ex As Exception
            Success = False
        End Try

        Return Success

    End Function


    ''' <summary>
    ''' Enables the AD fields and the check button only for the AD method, and moves focus to the
    ''' next field the user must fill.
    ''' </summary>
    Private Sub AuthenticationMedthod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AuthenticationMedthod.SelectedIndexChanged

        If AuthenticationMedthod.SelectedValue = "AD" Then

            ADDomainNetBIOS.Enabled = True
            ADDomainLDAP.Enabled = True
            WindowsSyncUserID.Enabled = True
            WindowsSyncPassword.Enabled = True
            CheckPasswordButton1.Visible = True
            WindowsSyncUserID.Focus()
        Else
            ADDomainNetBIOS.Enabled = False
            ADDomainLDAP.Enabled = False
            WindowsSyncUserID.Enabled = False
            WindowsSyncPassword.Enabled = False
            CheckPasswordButton1.Visible = False
            EmergencyAccessPassword.Focus()
        End If

    End Sub


    ''' <summary>
    ''' Creates a fresh random key for self-destruct passwords, saves its AES_Encrypt form to every
    ''' SystemSettings row and writes the plain hex into /selfdestruct/web.config. Running it again
    ''' replaces the key in both places.
    ''' </summary>
    Public Shared Sub AddSelfDestructEncryptionKey()

        Dim strSQL As String = ""
        Dim DatabaseUpdated As Integer = 0

        ' Generating a random Encryption Key to be used with our self destruct passwords
        Dim NewEncryptionKey As Object = Crypto.GenerateKey(31)
        Dim NewEncryptionKeyStr As String
        NewEncryptionKeyStr = Crypto.ToHexString(CType(NewEncryptionKey, Byte()))


        Dim dbConn As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)

        strSQL = "UPDATE [SystemSettings] SET SelfDestructEncryptionKey = ?"
        Dim dbCmd As OleDbCommand = New OleDbCommand(strSQL, dbConn)
        dbCmd.Parameters.AddWithValue("SelfDestructEncryptionKey", Crypto.AES_Encrypt(NewEncryptionKeyStr))

        dbConn.Open()
        DatabaseUpdated = dbCmd.ExecuteNonQuery
        dbConn.Close()


        ' writing the new key into the self destruct web.config file
        Dim ConfigFile As String = ""
        Dim ConfigContents As String = ""
        Dim SearchFor As String = ""
        Dim Replacewith As String = ""
        Dim MyModifiedFile As String = ""

        ConfigFile = HttpContext.Current.Server.MapPath("/selfdestruct/web.config")
        Dim sr_ConfigFile As StreamReader = File.OpenText(ConfigFile)
        ConfigContents = sr_ConfigFile.ReadToEnd()
        ' Replaces the key's value, the "[Key]" placeholder or the key of an earlier run, so the file
        ' and the database hold the same key. The plain hex key goes into the file, while the
        ' database holds it passed through AES_Encrypt.
        SearchFor = "(<add key=""SelfDestructEncryptionKey"" value="")[^""]*"
        Replacewith = NewEncryptionKeyStr
        ' ${1} is used instead of $1 so that a hex key starting with a digit, such as 5A…, is not
        ' read as part of the group number ($15). Every matching entry in the file is replaced.
        MyModifiedFile = System.Text.RegularExpressions.Regex.Replace(ConfigContents, SearchFor, "${1}" & Replacewith)
        ' The reader is closed before WriteTextFile overwrites the same file.
        sr_ConfigFile.Close()

        WriteTextFile("/selfdestruct/web.config", MyModifiedFile)

        sr_ConfigFile.Dispose()

    End Sub

End Class
