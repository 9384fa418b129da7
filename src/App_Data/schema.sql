CREATE TABLE PasswordLists (PasswordListID INTEGER PRIMARY KEY, PasswordList);
CREATE TABLE Passwords (PasswordID INTEGER PRIMARY KEY, Title, PasswordListID INTEGER, LinkID);
CREATE TABLE PasswordDocuments (DocumentID INTEGER PRIMARY KEY, DocumentName, DocumentDescription);
CREATE TABLE PasswordListDocuments (DocumentID INTEGER PRIMARY KEY, DocumentName, DocumentDescription);
