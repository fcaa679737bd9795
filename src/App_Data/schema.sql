-- The hosts and the password records linked to them, with the fields that the pop-up's grid shows.
CREATE TABLE Hosts (
    HostID INTEGER PRIMARY KEY,
    HostName TEXT NOT NULL
);

CREATE TABLE Passwords (
    PasswordID INTEGER PRIMARY KEY,
    HostID INTEGER REFERENCES Hosts (HostID),
    Title TEXT NOT NULL,
    PasswordList TEXT,
    TreePath TEXT,
    UserName TEXT,
    DomainOrHost TEXT,
    ADDomainNetBIOS TEXT,
    AccountType TEXT,
    ImageFileName TEXT,
    Description TEXT,
    DependencyType TEXT,
    DependencyName TEXT,
    Deleted BOOLEAN NOT NULL DEFAULT 0
);
