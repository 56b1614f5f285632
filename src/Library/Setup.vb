Imports System.Configuration
Imports System.Data.OleDb
Imports System.IO
Imports System.Web

Namespace Passwordstate

    ''' <summary>
    ''' The setup wizard's own state and database work. The stage and the install log are files in
    ''' the site's App_Data, so they can be read before the database is known to work.
    ''' </summary>
    Public Class Setup

        ''' <summary>
        ''' Every stage, log and script path goes through here, so each caller needs a live request:
        ''' outside one, HttpContext.Current is Nothing and the call throws.
        ''' </summary>
        Private Shared Function DataPath(fileName As String) As String
            Return HttpContext.Current.Server.MapPath("~/App_Data/" & fileName)
        End Function

        ''' <summary>Puts the stored stage into Session("SetupStage").</summary>
        Public Shared Sub Read_SetupStage()
            ' File.ReadAllText throws FileNotFoundException while SetupStage.txt is missing; Trim
            ' removes surrounding whitespace and line breaks so the session holds the bare stage
            ' name.
            HttpContext.Current.Session("SetupStage") = File.ReadAllText(DataPath("SetupStage.txt")).Trim()
        End Sub

        Public Shared Sub Write_SetupStage(stage As String)
            ' Replaces the whole file, creating it if needed, and writes the stage untrimmed;
            ' Read_SetupStage trims it on the way back.
            File.WriteAllText(DataPath("SetupStage.txt"), stage)
        End Sub

        ''' <summary>Puts web.config's HighAvailabilityOption setting into Session("HighAvailabilityOption").</summary>
        Public Shared Sub Read_HighAvailabilityOption()
            ' A key absent from appSettings leaves Nothing in the session, not an empty string.
            HttpContext.Current.Session("HighAvailabilityOption") = ConfigurationManager.AppSettings("HighAvailabilityOption")
        End Sub

        Public Shared Sub UpdateInstallLogFile(message As String)
            ' Appends one line per call and creates InstallLog.txt on first use; the stamp is
            ' local time on a 24-hour clock, year first, so lines sort in time order.
            File.AppendAllText(DataPath("InstallLog.txt"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine)
        End Sub

        ''' <summary>Runs one statement against the site's database, the values filling its ? marks in order.</summary>
        Private Shared Function ExecuteNonQuery(strSQL As String, ParamArray values As Object()) As Integer
            ' Provider=SQLNCLI11 is put in front of the configured connection string to choose the
            ' SQL Server Native Client OLE DB driver. Each call opens and closes its own
            ' connection, so no two statements share a transaction and a failure leaves earlier
            ' calls' changes in place.
            Using dbConn As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
                Using dbCmd As OleDbCommand = New OleDbCommand(strSQL, dbConn)
                    For Each value As Object In values
                        ' OLE DB fills ? markers by position and ignores the names, so the values
                        ' must come in the same order as the markers in strSQL.
                        dbCmd.Parameters.AddWithValue("", value)
                    Next
                    dbConn.Open()
                    ' Gives the number of rows changed; every caller in this class discards it.
                    Return dbCmd.ExecuteNonQuery
                End Using
            End Using
        End Function

        ''' <summary>Updates the one SystemSettings row; the passwords go in encrypted.</summary>
        Public Shared Sub Setup_UpdateSystemSettings(Culture As String, PasswordResetDuration As Integer, PasswordComplexityPolicy As String, EmailServer As String, EmailPortNumber As Integer, FromAddress As String, UseMailboxToSend As Boolean,
                                                     MailUserName As String, MailPassword As String, MailDomainName As String, PasswordLength As Integer, AllowedInactivityTimePeriod As Boolean, FailedLogin As String, PasswordGeneratorPolicy As String,
                                                     ProxyServer As String, ProxyUserName As String, ProxyPassword As String, EmergencyAccessPassword As String, MailTLS As Boolean, ApplicationURL As String, FIPSMode As Boolean, ADSyncEnabled As Boolean)
            ' No WHERE clause, so every row of SystemSettings gets these values. The three
            ' passwords go through AES_Encrypt, which reads EncryptionKey and HMACKey from the
            ' session, so both must be set first; each encryption draws a fresh IV, so one
            ' password stored twice gives different text.
            ExecuteNonQuery("UPDATE [SystemSettings] SET Culture = ?, PasswordResetDuration = ?, PasswordComplexityPolicy = ?, EmailServer = ?, EmailPortNumber = ?, FromAddress = ?, UseMailboxToSend = ?, " &
                            "MailUserName = ?, MailPassword = ?, MailDomainName = ?, PasswordLength = ?, AllowedInactivityTimePeriod = ?, FailedLogin = ?, PasswordGeneratorPolicy = ?, " &
                            "ProxyServer = ?, ProxyUserName = ?, ProxyPassword = ?, EmergencyAccessPassword = ?, MailTLS = ?, ApplicationURL = ?, FIPSMode = ?, ADSyncEnabled = ?",
                            Culture, PasswordResetDuration, PasswordComplexityPolicy, EmailServer, EmailPortNumber, FromAddress, UseMailboxToSend,
                            MailUserName, Crypto.AES_Encrypt(MailPassword), MailDomainName, PasswordLength, AllowedInactivityTimePeriod, FailedLogin, PasswordGeneratorPolicy,
                            ProxyServer, ProxyUserName, Crypto.AES_Encrypt(ProxyPassword), Crypto.AES_Encrypt(EmergencyAccessPassword), MailTLS, ApplicationURL, FIPSMode, ADSyncEnabled)
        End Sub

        Public Shared Sub AddIgnoredURL(URL As String, UserID As String, SiteID As String, SystemWide As Boolean)
            ' Nothing checks for an existing row, so calling this twice with the same URL inserts
            ' it twice unless the table forbids that.
            ExecuteNonQuery("INSERT INTO [IgnoredURLs] (URL, UserID, SiteID, SystemWide) VALUES (?, ?, ?, ?)", URL, UserID, SiteID, SystemWide)
        End Sub

        ''' <summary>Lets all users use the built-in "Not Required" privileged account.</summary>
        Public Shared Sub AddPrivilegedAccountACL_For_NotRequired()
            ' INSERT ... SELECT adds one ACL row for each privileged account described as 'Not
            ' Required'; with none, it inserts nothing and raises no error.
            ExecuteNonQuery("INSERT INTO [PrivilegedAccountACL] (PrivilegedAccountID, AppliesTo) SELECT PrivilegedAccountID, ? FROM [PrivilegedAccounts] WHERE Description = ?", "All Users", "Not Required")
        End Sub

        Public Shared Sub Setup_AddNewADDomain(NetBIOSName As String, LDAPQueryString As String, PrimaryDomain As Boolean, UseLDAP As Boolean)
            ExecuteNonQuery("INSERT INTO [ADDomains] (NetBIOSName, LDAPQueryString, PrimaryDomain, UseLDAP) VALUES (?, ?, ?, ?)", NetBIOSName, LDAPQueryString, PrimaryDomain, UseLDAP)
        End Sub

        ''' <summary>Stores the name and text of each .ps1 file in App_Data/Scripts; a missing folder imports none.</summary>
        Public Shared Sub Setup_ImportAllPowerShellScripts()
            Dim ScriptsFolder As String = DataPath("Scripts")
            If Not Directory.Exists(ScriptsFolder) Then Return
            ' Only .ps1 files directly in the folder are read, not subfolders; ScriptName keeps
            ' the extension, so App_Data/Scripts/Reset.ps1 is stored as Reset.ps1. Each file is
            ' its own statement, so a failure part way leaves the earlier scripts stored.
            For Each ScriptFile As String In Directory.GetFiles(ScriptsFolder, "*.ps1")
                ExecuteNonQuery("INSERT INTO [PowerShellScripts] (ScriptName, Script) VALUES (?, ?)", Path.GetFileName(ScriptFile), File.ReadAllText(ScriptFile))
            Next
        End Sub

        ''' <summary>A row, not restricted, for each feature that the System Settings step sets up.</summary>
        Public Shared Sub InsertRestrictedFeaturesRecords()
            ' Five rows, each with Restricted = False and its own statement; a second run adds
            ' five more unless the table prevents duplicates.
            For Each Feature As String In {"Authentication Method", "Emergency Access", "Email Settings", "Proxy Settings", "FIPS Mode"}
                ExecuteNonQuery("INSERT INTO [RestrictedFeatures] (Feature, Restricted) VALUES (?, ?)", Feature, False)
            Next
        End Sub

        Public Shared Sub RegisterPasswordstate(LicenseType As String, LicenseName As String, Quantity As String, SupportExpires As String, LicenseKey As String, Trial As Boolean)
            ' Quantity and SupportExpires arrive as strings and go in as text parameters, so any
            ' conversion to the columns' types happens in the database.
            ExecuteNonQuery("INSERT INTO [Licenses] (LicenseType, LicenseName, Quantity, SupportExpires, LicenseKey, Trial) VALUES (?, ?, ?, ?, ?, ?)", LicenseType, LicenseName, Quantity, SupportExpires, LicenseKey, Trial)
        End Sub

    End Class

End Namespace
