CREATE TABLE [Licenses] ([LicenseID] int, [LicenseType] nvarchar(100), [RegistrationName] nvarchar(100), [NoLicenses] int, [SupportExpires] datetime, [RegistrationKey] nvarchar(255));
CREATE TABLE [BackupSettings] ([PerformBackupBeforeUpgrade] bit, [BackupFilePath] nvarchar(255), [BackupUserName] nvarchar(100), [BackupPassword] nvarchar(100));
CREATE TABLE [SystemSettings] ([Version] nvarchar(20), [BuildNo] nvarchar(20), [NewVersionNo] nvarchar(20), [NewBuildNo] nvarchar(20), [ProxyServer] nvarchar(255), [ProxyUserName] nvarchar(100), [ProxyPassword] nvarchar(100));
CREATE TABLE [SecurityAdminRoles] ([UserID] nvarchar(100), [RoleName] nvarchar(100));
INSERT INTO [BackupSettings] VALUES (0, '', '', '');
INSERT INTO [SystemSettings] VALUES ('', '', '', '', '', '', '');
