-- MailgaMail.mgm: the five tables, their columns in the order that the programs read them.
CREATE TABLE WatchTable (MAddr TEXT, POP TEXT, Acct TEXT, Pwd TEXT, ReceiveStatus BOOLEAN, Intvl INTEGER,
  SenderAddr BOOLEAN, SMTP TEXT, SendMethod BOOLEAN, SendSentence TEXT, SenderName TEXT, WatchTime DATETIME,
  AttachSend BOOLEAN, ReserveS1 TEXT, ReserveS2 TEXT, ReserveI1 INTEGER, ReserveI2 INTEGER,
  ReserveB1 BOOLEAN, ReserveB2 BOOLEAN, ReserveD1 DATETIME, ReserveD2 DATETIME);
CREATE TABLE NoticeTable (MAddr TEXT, SendStatus BOOLEAN, Kind INTEGER, NoticeTime DATETIME, NoticeNo INTEGER,
  ReserveS1 TEXT, ReserveS2 TEXT, ReserveI1 INTEGER, ReserveI2 INTEGER,
  ReserveB1 BOOLEAN, ReserveB2 BOOLEAN, ReserveD1 DATETIME, ReserveD2 DATETIME);
CREATE TABLE ReceiveTable (ReceiveNo INTEGER PRIMARY KEY AUTOINCREMENT, MAddr TEXT, Sender TEXT, SendDate DATETIME,
  ReceiveDate DATETIME, Subject TEXT, Contents TEXT, AttachCount INTEGER, AttachFolderName TEXT, WatchTarget BOOLEAN);
CREATE TABLE AttachFile (ReceiveNo INTEGER, AttachFileName TEXT);
CREATE TABLE SendTable (MAddr TEXT, SendNo INTEGER);
