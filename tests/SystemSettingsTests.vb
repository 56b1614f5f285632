Imports System.IO
Imports Xunit

''' <summary>The jobs of the System Settings step, each through the running site as a browser drives it.</summary>
Public Class SystemSettingsTests

    <Fact>
    Public Sub OpenStep_ShowsTheFormAndSendsOtherStagesAndDatabaseFailuresAway()
        ' Each test lays out and starts its own site, so changes to the stage, database and
        ' web.config never leak between tests; Using stops the site and deletes its folder.
        Using site As New Site()
            Dim browser As New Browser(site)
            browser.Get()
            Assert.Equal(200, browser.Status)
            ' Every field the step edits must be rendered on a first visit, including the first
            ' FIPSMode radio item and the second LDAP item.
            For Each id In {"ADDomainNetBIOS", "ADDomainLDAP", "WindowsSyncUserID", "WindowsSyncPassword", "CheckPasswordButton1", "EmergencyAccessPassword", "ConfirmPassword",
                            "EmailServer", "PortNumber", "MB_SMTPAddress", "UserName", "Password", "DomainName", "ProxyServer", "ProxyUserName", "ProxyPassword", "FIPSMode_0", "LDAP_1"}
                Assert.NotNull(browser.Input(id))
            Next
            Assert.Contains("<a id=""NextButton""", browser.Body)
            ' The URL label shows the address the page was requested on, with the site's port,
            ' followed by /emergency.
            Assert.Contains("<span id=""URLLabel"">http://127.0.0.1:" & site.Port & "/emergency</span>", browser.Body)
            ' The page logs both the start and the end of its load into App_Data/InstallLog.txt.
            Dim log As String = File.ReadAllText(site.FilePath("App_Data/InstallLog.txt"))
            Assert.Contains("System Settings page starting to load.", log)
            Assert.Contains("System Settings page finished loading.", log)

            ' At any other stage the page redirects to setupstage.aspx instead of showing the
            ' form.
            site.Stage = "Create Admin Account"
            browser.Get()
            Assert.Equal(302, browser.Status)
            Assert.Equal("/setup/setupstage.aspx", browser.Location)

            site.Stage = "System Settings"
            ' With the stage set back but Setup.db deleted, the page redirects to the database
            ' error page; the second Get shows that this happens on each load, not just once.
            File.Delete(site.FilePath("App_Data/Setup.db"))
            browser.Get()
            Assert.Equal(302, browser.Status)
            Assert.Equal("/error/dbconnectivityerror3.aspx", browser.Location)
            browser.Get()
            Assert.Equal("/error/dbconnectivityerror3.aspx", browser.Location)
        End Using
    End Sub

    <Fact>
    Public Sub SwitchAuthenticationMethod_DisablesAndEnablesTheDirectoryFields()
        Using site As New Site()
            Dim browser As New Browser(site)
            browser.Get()
            Dim form = Browser.GoodForm()
            ' "$1" raises the second radio item, Forms: the directory fields are disabled, the
            ' check button is no longer rendered, and the typed passwords keep their values across
            ' the postback.
            browser.Post(form, "AuthenticationMedthod$1")
            Assert.Equal(200, browser.Status)
            For Each id In {"ADDomainNetBIOS", "ADDomainLDAP", "WindowsSyncUserID", "WindowsSyncPassword"}
                Assert.Contains("disabled=""disabled""", browser.Input(id))
            Next
            Assert.Null(browser.Input("CheckPasswordButton1"))
            Assert.Contains("value=""Emergency#1""", browser.Input("EmergencyAccessPassword"))
            Assert.Contains("value=""Emergency#1""", browser.Input("ConfirmPassword"))

            ' Switching back to AD with "$0" enables the directory fields again and renders the
            ' check button.
            form("AuthenticationMedthod") = "AD"
            browser.Post(form, "AuthenticationMedthod$0")
            Assert.DoesNotContain("disabled", browser.Input("WindowsSyncUserID"))
            Assert.DoesNotContain("disabled", browser.Input("ADDomainLDAP"))
            Assert.NotNull(browser.Input("CheckPasswordButton1"))
        End Using
    End Sub

    <Fact>
    Public Sub CheckReadAccount_BindsAndSearchesTheDirectory()
        ' The check result reaches the page as a script call carrying one of these two messages,
        ' matched in the body.
        Const Matches As String = "ShowVerifyStatus1('UserName and Password matches');"
        Const NoMatch As String = "ShowVerifyStatus1('Domain or Account not found, or UserName/Password do not match.');"
        Using site As New Site()
            Dim browser As New Browser(site)
            browser.Get()
            ' A blank user name gives exactly one alert and neither status message.
            browser.Post(Browser.ADForm("", "x"), "CheckPasswordButton1")
            Assert.Equal({"'UserName' field is blank, so account validation cannot occur."}, browser.Alerts())

            ' The domain and user name match whatever their case ("CORP\Reader" passes); a wrong
            ' password, a name with no domain, or another domain all give the same not-found
            ' message.
            browser.Post(Browser.ADForm("CORP\Reader", "Secret123"), "CheckPasswordButton1")
            Assert.Contains(Matches, browser.Body)
            browser.Post(Browser.ADForm("corp\reader", "wrong"), "CheckPasswordButton1")
            Assert.Contains(NoMatch, browser.Body)
            browser.Post(Browser.ADForm("reader", "Secret123"), "CheckPasswordButton1")
            Assert.Contains(NoMatch, browser.Body)
            browser.Post(Browser.ADForm("other\reader", "Secret123"), "CheckPasswordButton1")
            Assert.Contains(NoMatch, browser.Body)

            ' With LDAP set to False the same account still matches, so the check works with both
            ' connection choices.
            Dim ldaps = Browser.ADForm("corp\reader", "Secret123")
            ldaps("LDAP") = "False"
            browser.Post(ldaps, "CheckPasswordButton1")
            Assert.Contains(Matches, browser.Body)
        End Using
    End Sub

    <Fact>
    Public Sub NextWithBadInput_AlertsEachFailedCheckAndSavesNothing()
        Using site As New Site()
            ' web.config is read before any post so the test can later show it is unchanged.
            Dim webConfig As String = File.ReadAllText(site.FilePath("web.config"))
            Dim browser As New Browser(site)
            browser.Get()
            Dim form = Browser.GoodForm()
            ' An empty emergency password fails two checks, the blank check and the match with
            ' ConfirmPassword, and both alerts appear in that order.
            form("EmergencyAccessPassword") = ""
            browser.Post(form, "NextButton")
            Assert.Equal(200, browser.Status)
            Assert.Equal({"You must specify the Emergency Access login password.", "The Emergency Access login passwords do not match."}, browser.Alerts())

            ' "corp\" has a domain but no user name, and the password is blank, so both
            ' read-account checks alert in turn.
            browser.Post(Browser.ADForm("corp\", ""), "NextButton")
            Assert.Equal({"You must specify a Username for the 'Active Directory Domain Read Privileges' account.",
                          "You must specify a password for the 'Active Directory Domain Read Privileges' account."}, browser.Alerts())

            ' After failed Nexts the stage, web.config and database are untouched: no secret and
            ' no emergency password has been saved.
            Assert.Equal("System Settings", site.Stage)
            Assert.Equal(webConfig, File.ReadAllText(site.FilePath("web.config")))
            Assert.Null(site.Query("SELECT Secret3 FROM SystemSettings"))
            Assert.Null(site.Query("SELECT EmergencyAccessPassword FROM SystemSettings"))
        End Using
    End Sub

    <Fact>
    Public Sub Next_FormsWithoutFIPS_SavesTheSettingsAndSplitsTheKeys()
        Using site As New Site()
            ' A script put under App_Data/Scripts before Next is expected to be stored verbatim in
            ' PowerShellScripts.
            Directory.CreateDirectory(site.FilePath("App_Data/Scripts"))
            File.WriteAllText(site.FilePath("App_Data/Scripts/Reset-Password.ps1"), "Write-Output 'reset'")
            Dim browser As New Browser(site)
            browser.Get()
            browser.Post(Browser.GoodForm(), "NextButton")
            Assert.Equal(302, browser.Status)
            Assert.Equal("/setup/createadminaccount.aspx", browser.Location)

            ' Without FIPS the keys are rebuilt from shares: a 31-byte encryption key and a
            ' 32-byte HMAC key.
            Dim keys As Byte()() = site.StoredKeys(False)
            Assert.Equal(31, keys(0).Length)
            Assert.Equal(32, keys(1).Length)
            Assert.Equal("25", site.Query("SELECT EmailPortNumber FROM SystemSettings"))
            ' One concatenated query checks eleven columns at once; booleans are stored as 1 and
            ' 0, and the application URL is the site's own address with no path.
            Assert.Equal("mail.example.org|vault@example.org|mailer|example|proxy:8080|proxier|1|1|0|0|http://127.0.0.1:" & site.Port,
                         site.Query("SELECT EmailServer || '|' || FromAddress || '|' || MailUserName || '|' || MailDomainName || '|' || ProxyServer || '|' || ProxyUserName || '|' || UseMailboxToSend || '|' || MailTLS || '|' || FIPSMode || '|' || ADSyncEnabled || '|' || ApplicationURL FROM SystemSettings"))
            ' Each password is stored encrypted, so it differs from the typed text, yet decrypts
            ' back with the rebuilt keys, which shows the shares combine into the keys the site
            ' used.
            For Each typed In {"EmergencyAccessPassword|Emergency#1", "MailPassword|Mail#2", "ProxyPassword|Proxy#3"}
                Dim column As String() = typed.Split("|"c)
                Dim stored As String = site.Query("SELECT " & column(0) & " FROM SystemSettings")
                Assert.NotEqual(column(1), stored)
                Assert.Equal(column(1), Site.Decrypt(stored, keys))
            Next
            ' The self-destruct key stored encrypted in the database must equal the 62-hex-digit
            ' value written into selfdestruct/web.config.
            Assert.Equal(Site.Decrypt(site.Query("SELECT SelfDestructEncryptionKey FROM SystemSettings"), keys),
                         Text.RegularExpressions.Regex.Match(File.ReadAllText(site.FilePath("selfdestruct/web.config")), "value=""([0-9A-F]{62})""").Groups(1).Value)
            Assert.Equal("127.0.0.1", site.Query("SELECT URL FROM IgnoredURLs"))
            ' The licence row depends on the choices made: this Forms run without FIPS expects a
            ' key beginning 22CD-9B1A, and the FIPS run a different one.
            Assert.StartsWith("22CD-9B1A", site.Query("SELECT LicenseKey FROM Licenses WHERE LicenseType = 'Client Access Licenses'"))
            ' Forms authentication leaves ADDomains empty.
            Assert.Equal("0", site.Query("SELECT COUNT(*) FROM ADDomains"))
            Assert.Equal("Write-Output 'reset'", site.Query("SELECT Script FROM PowerShellScripts WHERE ScriptName = 'Reset-Password.ps1'"))
            Assert.Equal("5", site.Query("SELECT COUNT(*) FROM RestrictedFeatures WHERE Restricted = 0"))
            Assert.Equal("All Users", site.Query("SELECT AppliesTo FROM PrivilegedAccountACL WHERE PrivilegedAccountID = 2"))

            ' A successful Next moves the stage on, after which the step page redirects away.
            Assert.Equal("Create Admin Account", site.Stage)
            browser.Get()
            Assert.Equal("/setup/setupstage.aspx", browser.Location)
        End Using
    End Sub

    <Fact>
    Public Sub Next_ADWithFIPS_HalvesTheKeysAndSavesTheDomainAndReadAccount()
        Using site As New Site()
            Dim browser As New Browser(site)
            browser.Get()
            Dim form = Browser.ADForm("corp\reader", "Secret123")
            ' With FIPS on, each key is split into plain halves, so the two parts concatenate to
            ' 62 and 64 hex digits.
            form("FIPSMode") = "True"
            form("LDAP") = "False"
            browser.Post(form, "NextButton")
            Assert.Equal("/setup/createadminaccount.aspx", browser.Location)

            Assert.Equal(62, (site.AppSetting("Secret1") & site.Query("SELECT Secret3 FROM SystemSettings")).Length)
            Assert.Equal(64, (site.AppSetting("Secret2") & site.Query("SELECT Secret4 FROM SystemSettings")).Length)
            Dim keys As Byte()() = site.StoredKeys(True)
            Assert.Equal("Emergency#1", Site.Decrypt(site.Query("SELECT EmergencyAccessPassword FROM SystemSettings"), keys))
            Assert.Matches("^[0-9A-F]{62}$", Site.Decrypt(site.Query("SELECT SelfDestructEncryptionKey FROM SystemSettings"), keys))
            Assert.StartsWith("6E46-4E97", site.Query("SELECT LicenseKey FROM Licenses"))
            ' The domain is saved as primary with UseLDAP 0 because LDAP was False, and the read
            ' account becomes PrivilegedAccounts row 1 with its password encrypted under the same
            ' keys.
            Assert.Equal("corp|dc=localhost|1|0", site.Query("SELECT NetBIOSName || '|' || LDAPQueryString || '|' || PrimaryDomain || '|' || UseLDAP FROM ADDomains"))
            Assert.Equal("corp\reader", site.Query("SELECT UserName FROM PrivilegedAccounts WHERE PrivilegedAccountID = 1"))
            Assert.Equal("Secret123", Site.Decrypt(site.Query("SELECT Password FROM PrivilegedAccounts WHERE PrivilegedAccountID = 1"), keys))
            Assert.Equal("1|1", site.Query("SELECT FIPSMode || '|' || ADSyncEnabled FROM SystemSettings"))
        End Using
    End Sub

    <Fact>
    Public Sub NextAgain_RebuildsTheKeysFromTheStoredSecrets()
        Using site As New Site()
            Dim browser As New Browser(site)
            browser.Get()
            ' the first Next fails after the secrets and the self-destruct key are written
            site.Query("CREATE TRIGGER NoLicence BEFORE INSERT ON Licenses BEGIN SELECT RAISE(ABORT, 'no licence'); END")
            ' The trigger aborts every insert into Licenses, so this Next ends in a 500; dropping
            ' it lets the retry through.
            browser.Post(Browser.GoodForm(), "NextButton")
            Assert.Equal(500, browser.Status)
            site.Query("DROP TRIGGER NoLicence")
            ' These keys come from what the failed Next left in web.config and the database.
            Dim failedKeys As Byte()() = site.StoredKeys(False)
            ' the host reads the web.config that the failed Next wrote at its next start, as IIS after its recycle
            site.Stop()
            site.Start()
            ' A fresh Browser starts a new session against the restarted host.
            browser = New Browser(site)
            browser.Get()
            browser.Post(Browser.GoodForm(), "NextButton")
            Assert.Equal("/setup/createadminaccount.aspx", browser.Location)
            ' The retry must reuse the key pair from the failed attempt rather than make a new
            ' one, so the stored secrets and the self-destruct key still match it.
            Assert.Equal(failedKeys, site.StoredKeys(False))
            Assert.Equal(Site.Decrypt(site.Query("SELECT SelfDestructEncryptionKey FROM SystemSettings"), failedKeys),
                         Text.RegularExpressions.Regex.Match(File.ReadAllText(site.FilePath("selfdestruct/web.config")), "value=""([0-9A-F]{62})""").Groups(1).Value)
            Dim firstKeys As Byte()() = site.StoredKeys(False)
            Dim secret1 As String = site.AppSetting("Secret1")
            Dim secret2 As String = site.AppSetting("Secret2")

            site.Stop()
            ' The stage is reset while the site is stopped, so the whole step runs again over
            ' settings that already exist.
            site.Stage = "System Settings"
            site.Start()
            browser = New Browser(site)
            browser.Get()
            browser.Post(Browser.GoodForm(), "NextButton")
            Assert.Equal("/setup/createadminaccount.aspx", browser.Location)

            ' A second Next leaves Secret1 and Secret2 as they were and rebuilds the same key
            ' pair, so data encrypted in the first run still decrypts with the first keys.
            Assert.Equal(secret1, site.AppSetting("Secret1"))
            Assert.Equal(secret2, site.AppSetting("Secret2"))
            Dim keys As Byte()() = site.StoredKeys(False)
            Assert.Equal(firstKeys(0), keys(0))
            Assert.Equal(firstKeys(1), keys(1))
            Assert.Equal("Emergency#1", Site.Decrypt(site.Query("SELECT EmergencyAccessPassword FROM SystemSettings"), firstKeys))
        End Using
    End Sub

End Class
