-- Tables of the RS server stand-in's database, each keyed on its first column.
Create Table Sectors (SectorId int Primary Key, Sector varchar(100));
Create Table Users (ShortUser varchar(20) Primary Key, Username varchar(100));
Create Table Contacts (ContactId varchar(30) Primary Key, Descriptor int, Type varchar(20),
  FirstName varchar(100), LastName varchar(100), DisplayName varchar(200), Email varchar(200),
  Email2 varchar(200), ContactStatus varchar(50), SectorId int, Check1 bit, Check2 bit,
  RegDate datetime, HasSkills bit, HasCertifications bit);
Create Table Candidates (ContactId varchar(30) Primary Key, Descriptor int, Placed bit);
Create Table LogItems (LogItemId varchar(30) Primary Key, ItemId varchar(30), LogDate datetime,
  Subject varchar(500), Type int, ShortUser varchar(20), Icon int, HasLogData bit, UserId varchar(30),
  Tag int, Highlight int, LogDataPath varchar(260));
Create Table LogData (LogDataId varchar(30) Primary Key, LogText text, Seq int);
Create Table LogDataIndex (LogDataIndexId varchar(30) Primary Key, LogItemId varchar(30), LogDataId varchar(30));
Create Table Attachments (AttachmentId varchar(30) Primary Key, Id varchar(30), Type int, AttachmentType int,
  Ref varchar(260), Folder varchar(260), Filename varchar(260), DateAttached datetime);
