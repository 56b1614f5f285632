-- The site's database: every table and column that the System Settings step uses, with the rows
-- that it expects to exist.
CREATE TABLE Licenses (LicenseID INTEGER PRIMARY KEY, LicenseType TEXT, LicenseName TEXT, Quantity TEXT, SupportExpires TEXT, LicenseKey TEXT, Trial INTEGER);

CREATE TABLE SystemSettings (Culture TEXT, PasswordResetDuration INTEGER, PasswordComplexityPolicy TEXT, EmailServer TEXT, EmailPortNumber INTEGER, FromAddress TEXT, UseMailboxToSend INTEGER,
  MailUserName TEXT, MailPassword TEXT, MailDomainName TEXT, PasswordLength INTEGER, AllowedInactivityTimePeriod INTEGER, FailedLogin TEXT, PasswordGeneratorPolicy TEXT,
  ProxyServer TEXT, ProxyUserName TEXT, ProxyPassword TEXT, EmergencyAccessPassword TEXT, MailTLS INTEGER, ApplicationURL TEXT, FIPSMode INTEGER, ADSyncEnabled INTEGER,
  Secret3 TEXT, Secret4 TEXT, SelfDestructEncryptionKey TEXT);
INSERT INTO SystemSettings DEFAULT VALUES;

CREATE TABLE PrivilegedAccounts (PrivilegedAccountID INTEGER PRIMARY KEY, Description TEXT, UserName TEXT, Password TEXT);
INSERT INTO PrivilegedAccounts (PrivilegedAccountID, Description, UserName, Password) VALUES (1, 'Active Directory Domain Read Privileges', '', '');
INSERT INTO PrivilegedAccounts (PrivilegedAccountID, Description, UserName, Password) VALUES (2, 'Not Required', '', '');
CREATE TABLE PrivilegedAccountACL (ACLID INTEGER PRIMARY KEY, PrivilegedAccountID INTEGER, AppliesTo TEXT);

CREATE TABLE IgnoredURLs (IgnoredURLID INTEGER PRIMARY KEY, URL TEXT, UserID TEXT, SiteID TEXT, SystemWide INTEGER);
CREATE TABLE ADDomains (ADDomainID INTEGER PRIMARY KEY, NetBIOSName TEXT, LDAPQueryString TEXT, PrimaryDomain INTEGER, UseLDAP INTEGER);
CREATE TABLE PowerShellScripts (ScriptID INTEGER PRIMARY KEY, ScriptName TEXT, Script TEXT);
CREATE TABLE RestrictedFeatures (FeatureID INTEGER PRIMARY KEY, Feature TEXT, Restricted INTEGER);
