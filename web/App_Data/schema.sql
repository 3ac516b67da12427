-- Schema of the Autoprov site (MariaDB). Table names as HelpersAutoprov.DB.GetTableName returns them
-- or as the SQL texts name them; every table keyed by GUID (32 hex chars) unless the code keys it otherwise.
SET NAMES utf8mb4;
SET default_storage_engine = InnoDB;

-- Autoprovisioning: schemes, groups, accounts, parameters, messages

CREATE TABLE ninja_schemes (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  phoneId VARCHAR(255) DEFAULT '',
  Description VARCHAR(255) DEFAULT '',
  active TINYINT(1) DEFAULT 1,
  Deleted TINYINT(1) DEFAULT 0,
  IsBrand TINYINT(1) DEFAULT 0,
  ValidUntil DATETIME DEFAULT '1899-12-31 00:00:00',
  maxLicences INT DEFAULT 0,
  trialDays INT DEFAULT 0,
  pollTimer INT DEFAULT 0,
  pollIndex INT DEFAULT 0,
  priorPoll TINYINT(1) DEFAULT 0,
  disablePoll TINYINT(1) DEFAULT 0,
  ACSActive TINYINT(1) DEFAULT 0,
  ACSServer VARCHAR(255) DEFAULT '',
  forceDisplayName TINYINT(1) DEFAULT 0,
  forceUsername TINYINT(1) DEFAULT 0,
  forceAuthUsername TINYINT(1) DEFAULT 0,
  forcePassword TINYINT(1) DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaGroups (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  active TINYINT(1) DEFAULT 1,
  Deleted TINYINT(1) DEFAULT 0,
  pollIndex INT DEFAULT 0,
  priorPoll TINYINT(1) DEFAULT 0,
  params MEDIUMTEXT DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaAccounts (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  GroupGUID CHAR(32) DEFAULT '',
  active TINYINT(1) DEFAULT 1,
  Deleted TINYINT(1) DEFAULT 0,
  Description VARCHAR(255) DEFAULT '',
  IntUsername VARCHAR(255) DEFAULT '',
  IntPassword VARCHAR(255) DEFAULT '',
  Username VARCHAR(255) DEFAULT '',
  DisplayName VARCHAR(255) DEFAULT '',
  AuthUsername VARCHAR(255) DEFAULT '',
  Password VARCHAR(255) DEFAULT '',
  CostUnit VARCHAR(255) DEFAULT '',
  PcInfo VARCHAR(255) DEFAULT '',
  pollIndex INT DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaAccountCredentials (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  AccountGUID CHAR(32) DEFAULT '',
  CredentialsIndex INT DEFAULT 0,
  DisplayName VARCHAR(255) DEFAULT '',
  Username VARCHAR(255) DEFAULT '',
  AuthUsername VARCHAR(255) DEFAULT '',
  Password VARCHAR(255) DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaParams (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  paramsType INT DEFAULT 0,
  messageType INT DEFAULT -1,
  params MEDIUMTEXT DEFAULT '',
  active TINYINT(1) DEFAULT 1,
  Deleted TINYINT(1) DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaConfig (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  active TINYINT(1) DEFAULT 1,
  Deleted TINYINT(1) DEFAULT 0,
  AprTemplatePath VARCHAR(255) DEFAULT '',
  DownloadFileName VARCHAR(255) DEFAULT '',
  UseCryptedParams TINYINT(1) DEFAULT 1
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaMessages (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  active TINYINT(1) DEFAULT 1,
  Deleted TINYINT(1) DEFAULT 0,
  messageType INT DEFAULT -1,
  LCID VARCHAR(255) DEFAULT '1033',
  messageXML MEDIUMTEXT DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaFiles (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  FileName VARCHAR(255) DEFAULT '',
  FileSize INT DEFAULT 0,
  FileBytes LONGBLOB
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaLogs (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  schemeGUID CHAR(32) DEFAULT '',
  accountGUID CHAR(32) DEFAULT '',
  reqLCID VARCHAR(255) DEFAULT '',
  reqLIC VARCHAR(255) DEFAULT '',
  LicenseKey VARCHAR(255) DEFAULT '',
  VersionID VARCHAR(255) DEFAULT '',
  WindowsUser VARCHAR(255) DEFAULT '',
  LocalIP VARCHAR(255) DEFAULT '',
  reqDisplayName VARCHAR(255) DEFAULT '',
  reqUsername VARCHAR(255) DEFAULT '',
  reqAuthUsername VARCHAR(255) DEFAULT '',
  reqPassword VARCHAR(255) DEFAULT '',
  reqIntUsername VARCHAR(255) DEFAULT '',
  reqIntPassword VARCHAR(255) DEFAULT '',
  errorIndex INT DEFAULT 0,
  responseParams MEDIUMTEXT DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

-- Polls, reloads and poll messages

CREATE TABLE NinjaPolls (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  AccountGUID CHAR(32) DEFAULT '',
  LICID VARCHAR(255) DEFAULT '',
  LCID VARCHAR(255) DEFAULT '',
  PollDate DATETIME DEFAULT CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaIncomingPolls (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  LICID VARCHAR(255) DEFAULT '',
  CreatedDate DATETIME DEFAULT CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaAccountReloads (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  AccountGUID CHAR(32) DEFAULT '',
  PollActionID VARCHAR(32) DEFAULT '',
  PollDateLimit DATETIME DEFAULT '1899-12-31 00:00:00'
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaAccountMessages (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  MessageEditorGUID CHAR(32) DEFAULT '',
  SchemeGUID CHAR(32) DEFAULT '',
  GroupGUID CHAR(32) DEFAULT '',
  AccountGUID CHAR(32) DEFAULT '',
  PollMessageID VARCHAR(32) DEFAULT '',
  MessageDateLimit DATETIME DEFAULT '1899-12-31 00:00:00',
  CreatedDate DATETIME(6) DEFAULT CURRENT_TIMESTAMP(6)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaMessageEditor (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  Message MEDIUMTEXT DEFAULT '',
  Width INT DEFAULT 0,
  Height INT DEFAULT 0,
  Modal TINYINT(1) DEFAULT 0,
  FadeInMs INT DEFAULT 0,
  FormBorder TINYINT(1) DEFAULT 0,
  Position INT DEFAULT 0,
  TopMost TINYINT(1) DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

-- Phone book, forms, agents, settings, backups, ACS tickets

CREATE TABLE NinjaContactGroups (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  Name VARCHAR(255) DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaContacts (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  GroupGUID CHAR(32) DEFAULT '',
  Name VARCHAR(255) DEFAULT '',
  Number VARCHAR(255) DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaForms (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  content MEDIUMTEXT DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaAgents (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  Deleted TINYINT(1) DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE Settings (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SettingType INT DEFAULT 0,
  settingValue MEDIUMTEXT DEFAULT '',
  settingData LONGBLOB
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE ImportExportAutoBackups (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  DataLength INT DEFAULT 0,
  CntTables INT DEFAULT 0,
  CntRows INT DEFAULT 0,
  CntErrors INT DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE ak_credentials (
  strTicket VARCHAR(255) NOT NULL PRIMARY KEY,
  strSIPUser VARCHAR(255) DEFAULT '',
  strSIPPassword VARCHAR(255) DEFAULT '',
  strSIPDisplayName VARCHAR(255) DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

-- Licence keys and their phones

CREATE TABLE ninja_keys_license_codes (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  CustomerGUID CHAR(32) DEFAULT '',
  ShopCustomerGUID CHAR(32) DEFAULT '',
  ShopInvoiceGUID CHAR(32) DEFAULT '',
  ShopArticleGUID CHAR(32) DEFAULT '',
  CustomerNumber VARCHAR(255) DEFAULT '',
  CustomerNumber2 VARCHAR(255) DEFAULT '',
  InvoiceNumber VARCHAR(255) DEFAULT '',
  SchemeGUID CHAR(32) DEFAULT '',
  BrandID INT DEFAULT 0,
  RequestedOn DATETIME DEFAULT CURRENT_TIMESTAMP,
  LicenseKey VARCHAR(32) DEFAULT '',
  LicenseCounter INT DEFAULT 0,
  Factor DOUBLE DEFAULT 1,
  IgnoreLicenseCounter TINYINT(1) DEFAULT 0,
  IsActive TINYINT(1) DEFAULT 1,
  IsTestKey TINYINT(1) DEFAULT 0,
  Billing TINYINT(1) DEFAULT 0,
  LicenseDate DATETIME DEFAULT CURRENT_TIMESTAMP,
  ValidUntil DATETIME DEFAULT '1899-12-31 00:00:00',
  Firstname VARCHAR(255) DEFAULT '',
  Lastname VARCHAR(255) DEFAULT '',
  Company VARCHAR(255) DEFAULT '',
  Deleted TINYINT(1) DEFAULT 0,
  DeletedDate DATETIME DEFAULT '1899-12-31 00:00:00',
  ChangedDate DATETIME DEFAULT '1899-12-31 00:00:00',
  CreatedDate DATETIME(6) DEFAULT CURRENT_TIMESTAMP(6),
  RoboTimeStamp TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE ninja_keys_license_codes_phoneids (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  LicenseKey VARCHAR(32) DEFAULT '',
  PhoneId VARCHAR(255) DEFAULT '',
  PhoneStatus INT DEFAULT 0,
  SoftwareVersion VARCHAR(255) DEFAULT '',
  LocalIP VARCHAR(255) DEFAULT '',
  WinUser VARCHAR(255) DEFAULT '',
  LastVersionUpdate DATETIME DEFAULT '1899-12-31 00:00:00',
  CreatedDate DATETIME DEFAULT CURRENT_TIMESTAMP,
  RoboTimeStamp TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE ninja_keys_license_codes_params (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  LicenseKey VARCHAR(32) DEFAULT '',
  Name VARCHAR(255) DEFAULT '',
  Value MEDIUMTEXT DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

-- 011 PhoneLicensingX.vb names these two in its SQL text; the same rows serve it.
CREATE VIEW ninja_key_license_codes AS SELECT * FROM ninja_keys_license_codes;
CREATE VIEW ninja_key_license_codes_phoneids AS SELECT * FROM ninja_keys_license_codes_phoneids;

-- INSERT ... SELECT * copies (Queries2.ShopLicenses.v2018_RemoveLicense): identical columns.
CREATE TABLE NinjaLicenses_Codes_INTERNAL_removed_Keys LIKE ninja_keys_license_codes;
CREATE TABLE NinjaLicenses_Codes_INTERNAL_removed_PhoneIDs LIKE ninja_keys_license_codes_phoneids;

CREATE TABLE NinjaLicenses_Logs (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  LicenseKey VARCHAR(255) DEFAULT '',
  PhoneId VARCHAR(255) DEFAULT '',
  SoftwareVersion VARCHAR(255) DEFAULT '',
  PhoneStatus INT DEFAULT 0,
  Reason INT DEFAULT 0,
  ReasonString VARCHAR(255) DEFAULT '',
  CommentString MEDIUMTEXT DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaLicenses_ErrorLogs (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  CustomerNumber VARCHAR(255) DEFAULT '',
  LicenseKey VARCHAR(255) DEFAULT '',
  PhoneId VARCHAR(255) DEFAULT '',
  MD5 CHAR(32) DEFAULT '',
  BrandID INT DEFAULT 0,
  ErrorType INT DEFAULT 0,
  ErrorString VARCHAR(255) DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE CheckLicenseYoda (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  LicenseKey VARCHAR(255) DEFAULT '',
  LICID VARCHAR(255) DEFAULT '',
  PreviousLICID VARCHAR(255) DEFAULT '',
  ValidationDone TINYINT(1) DEFAULT 0,
  PhoneStatus INT DEFAULT 0,
  ValidateStatus INT DEFAULT 0,
  UnregReason INT DEFAULT 0,
  StrDecrypted TINYINT(1) DEFAULT 0,
  VersionID VARCHAR(255) DEFAULT '',
  LocalIP VARCHAR(255) DEFAULT '',
  WinUser VARCHAR(255) DEFAULT '',
  `User` VARCHAR(255) DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE ninja_keys_license_API_IP_restrictions (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  SchemeGUID CHAR(32) DEFAULT '',
  IPs TEXT DEFAULT '',
  Enabled TINYINT(1) DEFAULT 1
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE logs_poll_force_demo (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  LicenseKey VARCHAR(255) DEFAULT '',
  LICID VARCHAR(255) DEFAULT '',
  SchemeGUID CHAR(32) DEFAULT '',
  ParentTagStr VARCHAR(255) DEFAULT '',
  Reason INT DEFAULT 0,
  ReasonString VARCHAR(64) DEFAULT '',
  ForeignServerLicenseInfoCollected TINYINT(1) DEFAULT 0,
  URL TEXT DEFAULT '',
  CreatedDate DATETIME DEFAULT CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

-- Licence requests of resellers (licenseRequest.aspx, services.aspx)

CREATE TABLE NinjaLicenses_Requ_Customer (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  IsActive TINYINT(1) DEFAULT 1
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE NinjaLicenses_Requ_Lic (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  CustomerGUID CHAR(32) DEFAULT '',
  SchemeGUID CHAR(32) DEFAULT '',
  Salt VARCHAR(255) DEFAULT '',
  BrandID INT DEFAULT 0,
  InvoiceNumber VARCHAR(255) DEFAULT '',
  CustomerNumber VARCHAR(255) DEFAULT '',
  Quantity INT DEFAULT 0,
  LicenseKey VARCHAR(32) DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE ninja_keys_request_license_history (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  CustomerGUID CHAR(32) DEFAULT '',
  SchemeGUID CHAR(32) DEFAULT '',
  RequestType INT DEFAULT 0,
  InvoiceNumber VARCHAR(255) DEFAULT '',
  CustomerNumber VARCHAR(255) DEFAULT '',
  Quantity INT DEFAULT 0,
  LicenseKey VARCHAR(32) DEFAULT '',
  DateOfTermination DATETIME DEFAULT '1899-12-31 00:00:00',
  CreatedDate DATETIME(6) DEFAULT CURRENT_TIMESTAMP(6)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE ninja_keys_request_license_terminations (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  CustomerGUID CHAR(32) DEFAULT '',
  SchemeGUID CHAR(32) DEFAULT '',
  LicenseKey VARCHAR(32) DEFAULT '',
  DateOfTermination DATETIME DEFAULT '1899-12-31 00:00:00',
  IsTerminated TINYINT(1) DEFAULT 0,
  TerminatedAt DATETIME DEFAULT '1899-12-31 00:00:00'
) DEFAULT CHARSET=utf8mb4;

-- Web phone API (001 Global_WebPhoneAPI.vb)

CREATE TABLE web_phone_api_users (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  isActive TINYINT(1) DEFAULT 1,
  firstname VARCHAR(255) DEFAULT '',
  lastname VARCHAR(255) DEFAULT '',
  email VARCHAR(255) DEFAULT '',
  username VARCHAR(255) DEFAULT '',
  password VARCHAR(255) DEFAULT '',
  settings MEDIUMTEXT DEFAULT ''
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE web_phone_api_users_buddies (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  UserGUID CHAR(32) DEFAULT '',
  Enabled TINYINT(1) DEFAULT 1,
  UniqueIDOfAccount VARCHAR(255) DEFAULT '',
  BuddyIdentifier VARCHAR(255) DEFAULT '',
  Description VARCHAR(255) DEFAULT '',
  PresenceType INT DEFAULT 0,
  BLFRegisterTimer INT DEFAULT 0,
  PresenceRegisterTimer INT DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE web_phone_api_user_logs (
  GUID CHAR(32) NOT NULL PRIMARY KEY,
  UserGUID CHAR(32) DEFAULT '',
  LoginDate DATETIME DEFAULT CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

-- Name lists of the test CRM export (009 sendAccounts.aspx.vb)

CREATE TABLE _temp_first (Firstname VARCHAR(255) DEFAULT '') DEFAULT CHARSET=utf8mb4;
CREATE TABLE _temp_last (Lastname VARCHAR(255) DEFAULT '') DEFAULT CHARSET=utf8mb4;

-- Read by Queries2.XWCG.getConfiguration (xwcg.aspx, login.aspx) and never written: the code's own fallback values
-- with the template that the site ships (path relative to web/, the server's working directory).
INSERT INTO NinjaConfig (GUID, active, Deleted, AprTemplatePath, DownloadFileName, UseCryptedParams)
VALUES ('8c7ecdf71e7e417dbf6cac01946c8961', 1, 0, 'App_Data/xwcg_demo.apr', 'key.apr', 1);
