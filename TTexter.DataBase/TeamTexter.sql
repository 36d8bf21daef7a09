-- The club database: the tables and columns AccessDBClass reads and writes.
-- Text compares without regard to case, as in Jet.
CREATE TABLE GroupsTbl (
    Name TEXT COLLATE NOCASE,
    Description TEXT COLLATE NOCASE,
    GroupNumber INT,
    PhotoImage BLOB
);
CREATE TABLE UsersTbl (
    IndexID TEXT COLLATE NOCASE PRIMARY KEY,
    Status INT,
    Type TEXT COLLATE NOCASE,
    FirstName TEXT COLLATE NOCASE,
    MiddleName TEXT COLLATE NOCASE,
    LastName TEXT COLLATE NOCASE,
    Sufix TEXT COLLATE NOCASE,
    NickName TEXT COLLATE NOCASE,
    PlayerNumber TEXT COLLATE NOCASE,
    Address1 TEXT COLLATE NOCASE,
    Address2 TEXT COLLATE NOCASE,
    City TEXT COLLATE NOCASE,
    State TEXT COLLATE NOCASE,
    Zip TEXT COLLATE NOCASE,
    PhoneNumber TEXT COLLATE NOCASE,
    CellPhoneNumber TEXT COLLATE NOCASE,
    CellProvider TEXT COLLATE NOCASE,
    Email_Address TEXT COLLATE NOCASE,
    Email_Send YESNO,
    Text_Send YESNO,
    Description TEXT COLLATE NOCASE,
    PhotoImage BLOB,
    Groups BLOB NOT NULL,
    Gender INT,
    RegistrationID TEXT COLLATE NOCASE,
    Birthday TEXT COLLATE NOCASE,
    Contact1ID TEXT COLLATE NOCASE,
    Contact2ID TEXT COLLATE NOCASE,
    Contact3Name TEXT COLLATE NOCASE,
    Contact3Phone TEXT COLLATE NOCASE,
    Field1 TEXT COLLATE NOCASE,
    Field2 TEXT COLLATE NOCASE,
    Field3 TEXT COLLATE NOCASE,
    Field4 TEXT COLLATE NOCASE,
    Field5 TEXT COLLATE NOCASE
);
CREATE TABLE OptionsTbl (
    Category TEXT COLLATE NOCASE,
    Type TEXT COLLATE NOCASE,
    Parm1 TEXT COLLATE NOCASE,
    Description TEXT COLLATE NOCASE
);
CREATE TABLE MailMessage (
    IndexID TEXT COLLATE NOCASE PRIMARY KEY,
    Status INT,
    Direction INT,
    EmailMessage BLOB,
    RetryCnt INT,
    FromAddr TEXT COLLATE NOCASE,
    ToAddr TEXT COLLATE NOCASE
);
