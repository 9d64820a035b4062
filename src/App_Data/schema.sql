-- The site's database (SQLite, standing in for SQL Server): the tables that the Bulk Password
-- Import page reads and writes, with a little starting data.
CREATE TABLE Users (
    UserID INTEGER PRIMARY KEY,
    UserName TEXT NOT NULL UNIQUE
);

CREATE TABLE SecurityAdminRoles (
    UserID INTEGER NOT NULL REFERENCES Users (UserID),
    RoleName TEXT NOT NULL,
    PRIMARY KEY (UserID, RoleName)
);

CREATE TABLE AccountTypes (
    AccountTypeID INTEGER PRIMARY KEY,
    AccountType TEXT NOT NULL UNIQUE,
    ImageFileName TEXT NOT NULL,
    CanUseApi INTEGER NOT NULL DEFAULT 1
);

CREATE TABLE PasswordLists (
    PasswordListID INTEGER PRIMARY KEY,
    PasswordList TEXT NOT NULL
);

CREATE TABLE Passwords (
    PasswordID INTEGER PRIMARY KEY,
    PasswordListID INTEGER NOT NULL REFERENCES PasswordLists (PasswordListID),
    Title TEXT NOT NULL,
    UserName TEXT,
    Description TEXT,
    AccountTypeID INTEGER REFERENCES AccountTypes (AccountTypeID),
    Notes TEXT,
    URL TEXT,
    Password TEXT,
    ExpiryDate TEXT,
    GenericField1 TEXT,
    GenericField2 TEXT,
    GenericField3 TEXT,
    GenericField4 TEXT,
    GenericField5 TEXT,
    GenericField6 TEXT,
    GenericField7 TEXT,
    GenericField8 TEXT,
    GenericField9 TEXT,
    GenericField10 TEXT
);

CREATE TABLE DebugLog (
    DebugID INTEGER PRIMARY KEY,
    LogTime TEXT NOT NULL,
    Category TEXT,
    Description TEXT,
    Level TEXT
);

INSERT INTO Users (UserID, UserName) VALUES (1, 'admin'), (2, 'staff');
INSERT INTO SecurityAdminRoles (UserID, RoleName) VALUES (1, 'PS Password Lists');
INSERT INTO AccountTypes (AccountTypeID, AccountType, ImageFileName, CanUseApi) VALUES
    (1, 'Windows', 'windows.png', 1),
    (2, 'Linux', 'linux.png', 1),
    (3, 'Cisco', 'cisco.png', 1),
    (4, 'SQL Server', 'sqlserver.png', 0);
INSERT INTO PasswordLists (PasswordListID, PasswordList) VALUES
    (1, 'Network Devices'),
    (2, 'Windows Servers'),
    (3, 'Web Sites');
