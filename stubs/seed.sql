-- Stand-in seed data: the product's screens that create sites, users, security groups and password lists are not part
-- of this project, so this file fills a new database with a few of each. The start script loads it after schema.sql.

INSERT INTO SiteLocations (SiteID, SiteLocation) VALUES (1, 'Sydney'), (2, 'London');

INSERT INTO UserAccounts (UserID, FirstName, Surname, EmailAddress, SiteID) VALUES
    ('admin', 'Alice', 'Admin', 'alice@example.com', 0),
    ('bob', 'Bob', 'Brown', 'bob@example.com', 0),
    ('carol', 'Carol', 'Clark', 'carol@example.com', 0),
    ('frank', 'Frank', 'Ford', 'frank@example.com', 0),
    ('dave', 'Dave', 'Dunn', 'dave@example.com', 1),
    ('erin', 'Erin', 'Evans', 'erin@example.com', 1);

INSERT INTO SecurityAdministrators (UserID, Role) VALUES ('admin', 'PS Password Lists');

INSERT INTO SecurityGroups (SecurityGroupID, SecurityGroupName, ADSecurityGroup, SiteID) VALUES
    (1, 'Domain Admins', 1, 0),
    (2, 'Helpdesk', 0, 0),
    (3, 'Sydney Staff', 0, 1);

INSERT INTO SecurityGroupMembership (SecurityGroupID, UserID) VALUES
    (1, 'admin'), (1, 'bob'), (2, 'carol'), (3, 'dave'), (3, 'erin');

INSERT INTO PasswordLists (PasswordListID, PasswordList, TreePath, Description, TimeBasedAccessRequired, PropagatePermissions, SiteID) VALUES
    (1, 'Servers', '\', 'Server accounts', 0, 0, 0),
    (2, 'Databases', '\Infrastructure', 'Database logins', 0, 0, 0),
    (3, 'Network', '\Infrastructure', 'Switches and routers', 0, 0, 0),
    (4, 'Firewalls', '\', 'Firewall consoles', 1, 0, 0),
    (5, 'Web Apps', '\Infrastructure', 'Web application accounts', 0, 1, 0),
    (6, 'Sydney Office', '\', 'Sydney office accounts', 0, 0, 1),
    (7, 'Sydney Printers', '\', 'Sydney printer consoles', 0, 0, 1),
    (8, 'Backups', '\Infrastructure', 'Backup consoles', 0, 0, 0),
    (9, 'Wireless', '\Infrastructure', 'Wireless controllers', 0, 0, 0);

INSERT INTO PasswordListsACL (PasswordListID, UserID, SecurityGroupID, Permissions, AccessNotes, MobileAccess) VALUES
    (1, 'admin', NULL, 'A', 'List owner', 1),
    (2, 'admin', NULL, 'A', 'List owner', 1),
    (3, 'admin', NULL, 'A', 'List owner', 1),
    (6, 'admin', NULL, 'A', 'List owner', 1),
    (7, 'admin', NULL, 'A', 'List owner', 1),
    (1, 'bob', NULL, 'V', 'Support rota', 0),
    (2, 'bob', NULL, 'M', 'DBA cover', 0),
    (8, 'bob', NULL, 'A', 'Backup owner', 0),
    (3, 'carol', NULL, 'V', 'Network docs', 0),
    (3, 'frank', NULL, 'V', 'Network docs', 0),
    (6, 'dave', NULL, 'V', 'Sydney office', 1),
    (1, 'dave', NULL, 'V', 'Server checks', 1),
    (3, NULL, 1, 'A', 'Network team', 1),
    (1, NULL, 2, 'V', 'Helpdesk lookups', 0);
