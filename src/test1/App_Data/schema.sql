-- Tables of the issue-tracking site: the columns its pages read and write.
CREATE TABLE Issue (Id int NOT NULL PRIMARY KEY, Subject nvarchar(200), Description nvarchar(4000), Author nvarchar(256), Date datetime, Status nvarchar(10));
CREATE TABLE IssueReply (Id int NOT NULL PRIMARY KEY, Message nvarchar(4000), PersonReply nvarchar(256), DateReply datetime, IssueID int);
CREATE TABLE FAQ (Id int NOT NULL PRIMARY KEY, Question nvarchar(400), Solution nvarchar(4000), DateUpdate datetime);
CREATE TABLE Customer (Id int NOT NULL PRIMARY KEY, FirstName nvarchar(50), LastName nvarchar(50), Address nvarchar(200), Phone nvarchar(30), Email nvarchar(256), UserName nvarchar(256) UNIQUE);
CREATE TABLE Product (Id int NOT NULL PRIMARY KEY, SerialNumber nvarchar(50), Model nvarchar(100), Date datetime, CustomerID int);
