-- SQLite schema for the bulk-permissions page. The start script creates App_Data/bulkpermissions.db from it.
-- Flags the page compares with "= True" are declared BIT so that Mono.Data.Sqlite returns them as Boolean.

CREATE TABLE SystemSettings (
    CSSStyling TEXT NOT NULL DEFAULT '',
    MobileAccessPermissionsDefault BIT NOT NULL DEFAULT 1,
    PreventSecAdminPLPermissions BIT NOT NULL DEFAULT 1,
    DeltaPermissionsReport BIT NOT NULL DEFAULT 0
);
INSERT INTO SystemSettings DEFAULT VALUES;

-- Remote sites; Internal (SiteID 0) is not stored here, the page adds it itself.
CREATE TABLE SiteLocations (
    SiteID INTEGER PRIMARY KEY,
    SiteLocation TEXT NOT NULL
);

CREATE TABLE UserAccounts (
    UserID TEXT PRIMARY KEY,
    FirstName TEXT NOT NULL,
    Surname TEXT NOT NULL,
    EmailAddress TEXT NOT NULL DEFAULT '',
    SiteID INTEGER NOT NULL DEFAULT 0,
    AccountEnabled BIT NOT NULL DEFAULT 1
);

CREATE TABLE SecurityAdministrators (
    UserID TEXT NOT NULL,
    Role TEXT NOT NULL,
    PRIMARY KEY (UserID, Role)
);

CREATE TABLE SecurityGroups (
    SecurityGroupID INTEGER PRIMARY KEY,
    SecurityGroupName TEXT NOT NULL,
    ADSecurityGroup BIT NOT NULL DEFAULT 0,
    SiteID INTEGER NOT NULL DEFAULT 0
);

CREATE TABLE SecurityGroupMembership (
    SecurityGroupID INTEGER NOT NULL,
    UserID TEXT NOT NULL,
    PRIMARY KEY (SecurityGroupID, UserID)
);

CREATE TABLE PasswordLists (
    PasswordListID INTEGER PRIMARY KEY,
    PasswordList TEXT NOT NULL,
    TreePath TEXT NOT NULL DEFAULT '\',
    Description TEXT NOT NULL DEFAULT '',
    ImageFileName TEXT NOT NULL DEFAULT '',
    TimeBasedAccessRequired BIT NOT NULL DEFAULT 0,
    PropagatePermissions BIT NOT NULL DEFAULT 0,
    SiteID INTEGER NOT NULL DEFAULT 0
);

-- One row a member and list: UserID for a user account, SecurityGroupID for a security group.
CREATE TABLE PasswordListsACL (
    PasswordListACLID INTEGER PRIMARY KEY AUTOINCREMENT,
    PasswordListID INTEGER NOT NULL,
    UserID TEXT,
    SecurityGroupID INTEGER,
    Permissions TEXT NOT NULL,
    AccessNotes TEXT NOT NULL DEFAULT '',
    MobileAccess BIT NOT NULL DEFAULT 0
);

CREATE TABLE DebugInfo (
    DebugInfoID INTEGER PRIMARY KEY AUTOINCREMENT,
    DateTime TEXT NOT NULL,
    Category TEXT NOT NULL,
    Details TEXT NOT NULL,
    Level TEXT NOT NULL
);
