-- The site's database: the start and the tests create App_Data/CakeThatIBaked.db from this script.
PRAGMA journal_mode = WAL;

-- Accounts: the tables Mono's SqliteMembershipProvider and SqliteRoleProvider use.
CREATE TABLE Users (
  pId CHAR(36) NOT NULL PRIMARY KEY,
  Username VARCHAR(255) NOT NULL,
  ApplicationName VARCHAR(255) NOT NULL,
  Email VARCHAR(128),
  Comment VARCHAR(128),
  Password VARCHAR(255) NOT NULL,
  PasswordQuestion VARCHAR(255),
  PasswordAnswer VARCHAR(255),
  IsApproved BOOLEAN,
  LastActivityDate DATETIME,
  LastLoginDate DATETIME,
  LastPasswordChangedDate DATETIME,
  CreationDate DATETIME,
  IsOnLine BOOLEAN,
  IsLockedOut BOOLEAN,
  LastLockedOutDate DATETIME,
  FailedPasswordAttemptCount INTEGER,
  FailedPasswordAttemptWindowStart DATETIME,
  FailedPasswordAnswerAttemptCount INTEGER,
  FailedPasswordAnswerAttemptWindowStart DATETIME,
  UNIQUE (Username, ApplicationName)
);
CREATE TABLE Roles (
  Rolename VARCHAR(255) NOT NULL,
  ApplicationName VARCHAR(255) NOT NULL,
  PRIMARY KEY (Rolename, ApplicationName)
);
CREATE TABLE UsersInRoles (
  Username VARCHAR(255) NOT NULL,
  Rolename VARCHAR(255) NOT NULL,
  ApplicationName VARCHAR(255) NOT NULL,
  PRIMARY KEY (Username, Rolename, ApplicationName)
);
INSERT INTO Roles VALUES ('Bronze', '/'), ('Silver', '/'), ('Gold', '/');
-- The member's number is the row number of their Users row.
CREATE VIEW aspnet_Users AS SELECT rowid AS UserId, Username AS UserName FROM Users;

-- Cakes and their tags. Author and userid columns hold the member's number.
CREATE TABLE Cakes (
  ID INTEGER PRIMARY KEY AUTOINCREMENT,
  CakeTitle TEXT,
  Author INTEGER,
  CakeDescription TEXT,
  CakeRating INTEGER,
  CakePictureMain TEXT
);
CREATE TABLE CakeTags (ID INTEGER PRIMARY KEY AUTOINCREMENT, TagName TEXT);
CREATE TABLE CakeTagsLink (ID INTEGER PRIMARY KEY AUTOINCREMENT, C_FID INTEGER, CT_FID INTEGER);
CREATE TABLE RecipeTags (ID INTEGER PRIMARY KEY AUTOINCREMENT, RecipeItem TEXT);
CREATE TABLE RecipeTagLink (ID INTEGER PRIMARY KEY AUTOINCREMENT, C_FID INTEGER, R_FID INTEGER);
CREATE TABLE CakeComments (ID INTEGER PRIMARY KEY AUTOINCREMENT, CakeId INTEGER, Author INTEGER, Comment TEXT);
CREATE TABLE PageHits (ID INTEGER PRIMARY KEY AUTOINCREMENT, CakeId INTEGER, pageHitIP TEXT);
CREATE TABLE CakePoints (ID INTEGER PRIMARY KEY AUTOINCREMENT, userid INTEGER, points INTEGER, reason TEXT);
CREATE TABLE cakeRating (ID INTEGER PRIMARY KEY AUTOINCREMENT, cakeId INTEGER, userId INTEGER, Rating INTEGER);
CREATE VIEW rateCake AS
  SELECT cakeId, COUNT(Rating) AS CountOfRating, SUM(Rating) AS SumOfRating FROM cakeRating GROUP BY cakeId;
CREATE VIEW CountAllTags AS
  SELECT CakeTags.TagName, COUNT(CakeTagsLink.CT_FID) AS CountOfCT_FID
  FROM CakeTags JOIN CakeTagsLink ON CakeTags.ID = CakeTagsLink.CT_FID GROUP BY CakeTags.TagName;
CREATE VIEW CakePop2 AS
  SELECT ID, CountOfComment, CountOfpageHitIP, CakePictureMain, CountOfCT_FID,
         CountOfComment + CountOfpageHitIP + CountOfCT_FID AS TotalPop
  FROM (SELECT Cakes.ID, Cakes.CakePictureMain,
          (SELECT COUNT(Comment) FROM CakeComments WHERE CakeComments.CakeId = Cakes.ID) AS CountOfComment,
          (SELECT COUNT(pageHitIP) FROM PageHits WHERE PageHits.CakeId = Cakes.ID) AS CountOfpageHitIP,
          (SELECT COUNT(CT_FID) FROM CakeTagsLink WHERE CakeTagsLink.C_FID = Cakes.ID) AS CountOfCT_FID
        FROM Cakes);

-- Members' profiles, tips and blogs.
CREATE TABLE UserPictures (ID INTEGER PRIMARY KEY AUTOINCREMENT, UserName INTEGER, ProfilePic TEXT, RoleOfUser TEXT);
CREATE TABLE Tips (ID INTEGER PRIMARY KEY AUTOINCREMENT, Author INTEGER, TipDescription TEXT);
CREATE TABLE TipLike (ID INTEGER PRIMARY KEY AUTOINCREMENT, TipID INTEGER, UserId INTEGER);
CREATE TABLE TipComments (ID INTEGER PRIMARY KEY AUTOINCREMENT, TipID INTEGER, Author INTEGER, Comment TEXT);
CREATE VIEW TipCount AS SELECT Author, COUNT(ID) AS CountOfID FROM Tips GROUP BY Author;
CREATE VIEW TipLikeCount AS
  SELECT Tips.Author, COUNT(TipLike.ID) AS CountOfTipID FROM Tips JOIN TipLike ON Tips.ID = TipLike.TipID GROUP BY Tips.Author;
CREATE TABLE Blogs (ID INTEGER PRIMARY KEY AUTOINCREMENT, Author INTEGER, BlogTitle TEXT, BlogContent TEXT, CreatedDate DATETIME);
-- One row for each member who has added a cake and a comment.
CREATE VIEW ProfilePage AS
  SELECT aspnet_Users.UserName, aspnet_Users.UserId, UserPictures.ProfilePic, UserPictures.RoleOfUser,
    (SELECT IFNULL(SUM(points), 0) FROM CakePoints WHERE CakePoints.userid = aspnet_Users.UserId) AS SumOfpoints,
    (SELECT COUNT(ID) FROM Cakes WHERE Cakes.Author = aspnet_Users.UserId) AS CountOfCakes,
    (SELECT AVG(CakeRating) FROM Cakes WHERE Cakes.Author = aspnet_Users.UserId) AS AvgOfCakeRating,
    (SELECT COUNT(ID) FROM CakeComments WHERE CakeComments.Author = aspnet_Users.UserId) AS CountOfComment
  FROM aspnet_Users JOIN UserPictures ON UserPictures.UserName = aspnet_Users.UserId
  WHERE EXISTS (SELECT ID FROM Cakes WHERE Cakes.Author = aspnet_Users.UserId)
    AND EXISTS (SELECT ID FROM CakeComments WHERE CakeComments.Author = aspnet_Users.UserId);
