-- Example data for the start command: host 1 has 12 linked records, host 2 has 2, host 3 none.
INSERT INTO Hosts (HostID, HostName) VALUES (1, 'web01'), (2, 'db01'), (3, 'print01');

INSERT INTO Passwords (PasswordID, HostID, Title, PasswordList, TreePath, UserName, DomainOrHost, ADDomainNetBIOS, AccountType, ImageFileName, Description, DependencyType, DependencyName, Deleted) VALUES
(1, 1, 'Web Server Admin', 'Servers', '\Infrastructure\Web', 'Administrator', 'web01', '', 'Windows Account', 'windows.png', 'Local administrator', '', '', 0),
(2, 1, 'Domain Service Account', 'Service Accounts', '\Infrastructure\Web', 'svc_web', 'CORP', 'CORP', 'Active Directory Account', 'active-directory.png', 'Runs the web application pool', 'Application Pool', 'WebAppPool', 0),
(3, 1, 'IIS Manager', 'Servers', '\Infrastructure\Web', 'iisadmin', 'web01', '', 'Windows Account', 'windows.png', '', '', '', 0),
(4, 1, 'Backup Agent', 'Backups', '\Infrastructure\Backup', 'backup', 'web01', '', 'Windows Account', 'windows.png', 'Nightly backup job', 'Scheduled Task', 'NightlyBackup', 0),
(5, 1, 'Monitoring', 'Monitoring', '\Infrastructure\Monitoring', 'monitor', 'web01', '', 'Generic Account', '', 'Read-only monitoring', '', '', 0),
(6, 1, 'Old Admin', 'Servers', '\Infrastructure\Web', 'oldadmin', 'web01', '', 'Windows Account', 'windows.png', 'Replaced last year', '', '', 1),
(7, 1, 'SQL Login', 'Databases', '\Infrastructure\Data', 'sa', 'web01', '', 'SQL Server Account', 'sql-server.png', 'Local database', '', '', 0),
(8, 1, '<b>Router</b> & Switch "core"', 'Network', '\Infrastructure\Network', 'netadmin', 'web01', '', 'Generic Account', '', 'Markup in the title', '', '', 0),
(9, 1, 'Shared Mailbox', 'Mail', '\Infrastructure\Mail', '', 'CORP', 'CORP', 'Active Directory Account', 'active-directory.png', 'Mailbox without a user name', '', '', 0),
(10, 1, 'Deploy Key', 'Deployment', '\Infrastructure\Web', 'deploy', 'web01', '', 'Generic Account', '', 'Used by the build [50%] server', 'Windows Service', 'DeployAgent', 0),
(11, 1, 'Reporting Service', 'Service Accounts', '\Infrastructure\Reports', 'svc_reports', 'CORP', 'CORP', 'Active Directory Account', 'active-directory.png', 'Report server''s account', 'Windows Service', 'ReportServer', 1),
(12, 1, 'Local Guest', 'Servers', '\Infrastructure\Web', 'guest', '', '', '', '', 'Disabled guest account', '', '', 0),
(13, 2, 'Database Admin', 'Databases', '\Infrastructure\Data', 'dbadmin', 'db01', '', 'SQL Server Account', 'sql-server.png', 'Owner of the databases', '', '', 0),
(14, 2, 'Database Backup', 'Backups', '\Infrastructure\Data', 'dbbackup', 'db01', '', 'Windows Account', 'windows.png', 'Database backups', 'Scheduled Task', 'DbBackup', 0);
