-- The stand-in database: SQLite tables and views for the SQL Server objects that the project's
-- SQL reads and writes. Each object is named "Schema.Object"; the stand-in data library rewrites
-- [Schema].[Object] to [Schema.Object]. Flags are integers 0 and 1.
-- In the views, office addresses are those of addressTypeID 1, office phones those of
-- phoneNumberTypeID 1 and mobile phones those of phoneNumberTypeID 2; numbered slots follow sortIndex.

CREATE TABLE [AD.users] (userID INTEGER PRIMARY KEY, sAMAccountName TEXT COLLATE NOCASE, lastName TEXT COLLATE NOCASE,
    firstName TEXT COLLATE NOCASE, middleName TEXT COLLATE NOCASE, displayName TEXT COLLATE NOCASE, mail TEXT,
    isEnabled INTEGER NOT NULL DEFAULT 1, showOnGARROLIXWeb INTEGER NOT NULL DEFAULT 1, showOnKiosk INTEGER NOT NULL DEFAULT 1);

CREATE TABLE [Directory.profiles] (userID INTEGER PRIMARY KEY, drabezoEduSSN TEXT, photoID INTEGER, spouse TEXT, faxNumber TEXT,
    title TEXT, web_groupID INTEGER, tmUpdate TEXT);
CREATE TABLE [Directory.campus] (userID INTEGER PRIMARY KEY, drabezoEduPVI TEXT, drabezoEduHRSEmplid TEXT, drabezoEduISISEmplid TEXT,
    tmUpdate TEXT);
CREATE TABLE [Directory.addressTypes] (addressTypeID INTEGER PRIMARY KEY, descr TEXT, isActive INTEGER, sortIndex INTEGER);
CREATE TABLE [Directory.addresses] (addressID INTEGER PRIMARY KEY AUTOINCREMENT, userID INTEGER NOT NULL, addressTypeID INTEGER, addressLine1 TEXT,
    addressLine2 TEXT, addressLine3 TEXT, city TEXT, state TEXT, postalCode TEXT, country TEXT, sortIndex INTEGER, tmUpdate TEXT);
CREATE TABLE [Directory.phoneNumbers] (phoneNumberID INTEGER PRIMARY KEY AUTOINCREMENT, userID INTEGER NOT NULL, phoneNumberTypeID INTEGER,
    number TEXT, sortIndex INTEGER, tmUpdate TEXT);
CREATE TABLE [Directory.media] (mediaID INTEGER PRIMARY KEY, descr TEXT, sortIndex INTEGER, isActive INTEGER, notes TEXT);
CREATE TABLE [Directory.media_users] (userID INTEGER NOT NULL, mediaID INTEGER NOT NULL, PRIMARY KEY (userID, mediaID));
CREATE TABLE [Directory.groups] (groupID INTEGER PRIMARY KEY, descr TEXT, abbrev TEXT, sortIndex INTEGER, onKiosk INTEGER);
CREATE TABLE [Directory.groupMembers] (userID INTEGER NOT NULL, groupID INTEGER NOT NULL, PRIMARY KEY (userID, groupID));
CREATE TABLE [Directory.web_groups] (groupID INTEGER PRIMARY KEY, descr TEXT, isActive INTEGER, sortIndex INTEGER);

CREATE TABLE [WIP.profiles] (userID INTEGER PRIMARY KEY, interests TEXT, personalWeb TEXT, narrative TEXT, education TEXT,
    officeHours TEXT, onLeave TEXT, google_scholar TEXT, showPhoto INTEGER, showEmail INTEGER, cv BLOB, tmUpdate TEXT);
CREATE TABLE [WIP.affiliations] (affID INTEGER PRIMARY KEY AUTOINCREMENT, userID INTEGER NOT NULL, title TEXT, organization TEXT, sortIndex INTEGER);
CREATE TABLE [WIP.links] (linkID INTEGER PRIMARY KEY AUTOINCREMENT, userID INTEGER NOT NULL, extra TEXT, linkText TEXT, link TEXT, sortIndex INTEGER,
    tmAdd TEXT DEFAULT CURRENT_TIMESTAMP);
CREATE TABLE [WIP.groupMembers] (userID INTEGER NOT NULL, groupID INTEGER NOT NULL, attribute TEXT, PRIMARY KEY (userID, groupID));
CREATE TABLE [WIP.degrees] (degreeID INTEGER PRIMARY KEY, descr TEXT, isActive INTEGER, sortIndex INTEGER);
CREATE TABLE [WIP.grad_profiles] (userID INTEGER PRIMARY KEY, list_jobmarket INTEGER, degreeID INTEGER, advisors TEXT,
    jobmarket_paper_title TEXT, jobmarket_paper_link TEXT, jobmarket_approval INTEGER, tmUpdate TEXT);

CREATE TABLE [DeptAdmin.opAreas] (opAreaID INTEGER PRIMARY KEY, descr TEXT, sortIndex INTEGER, isActive INTEGER);
CREATE TABLE [DeptAdmin.opAreaMembers] (userID INTEGER NOT NULL, opAreaID INTEGER NOT NULL, responsibilities TEXT,
    PRIMARY KEY (userID, opAreaID));

CREATE TABLE [Lookup.us_states] (id INTEGER PRIMARY KEY, name TEXT, abbreviation TEXT, country TEXT, type TEXT, sort INTEGER, status TEXT,
    occupied TEXT, notes TEXT, fips_state TEXT, assoc_press TEXT, standard_federal_region TEXT, census_region TEXT,
    census_region_name TEXT, census_division TEXT, census_division_name TEXT, circuit_court TEXT);

CREATE TABLE [Research.people] (userID INTEGER NOT NULL, topicID INTEGER NOT NULL, PRIMARY KEY (userID, topicID));

CREATE TABLE [Instruction.courses] (courseID INTEGER PRIMARY KEY, title TEXT);
CREATE TABLE [Instruction.courseInstructors] (userID INTEGER NOT NULL, courseID INTEGER NOT NULL, PRIMARY KEY (userID, courseID));

CREATE VIEW [Directory.vwPeople_edit] AS
SELECT users.userID, users.sAMAccountName, users.lastName, users.firstName, users.middleName, users.displayName, users.mail,
    users.isEnabled, users.showOnGARROLIXWeb, users.showOnKiosk,
    dir.photoID, dir.title, dir.web_groupID, dir.drabezoEduSSN, dir.spouse, dir.faxNumber,
    campus.drabezoEduPVI, campus.drabezoEduHRSEmplid, campus.drabezoEduISISEmplid,
    wip.showPhoto, wip.showEmail, wip.interests, wip.personalWeb, wip.narrative, wip.education, wip.officeHours, wip.onLeave,
    wip.google_scholar
FROM [AD.users] AS users
LEFT JOIN [Directory.profiles] AS dir ON dir.userID = users.userID
LEFT JOIN [Directory.campus] AS campus ON campus.userID = users.userID
LEFT JOIN [WIP.profiles] AS wip ON wip.userID = users.userID;

CREATE VIEW [Directory.vwPeople] AS
WITH office AS (SELECT *, ROW_NUMBER() OVER (PARTITION BY userID ORDER BY sortIndex, addressID) AS slot
        FROM [Directory.addresses] WHERE addressTypeID = 1),
    phone AS (SELECT *, ROW_NUMBER() OVER (PARTITION BY userID, phoneNumberTypeID ORDER BY sortIndex, phoneNumberID) AS slot
        FROM [Directory.phoneNumbers]),
    aff AS (SELECT *, ROW_NUMBER() OVER (PARTITION BY userID ORDER BY sortIndex, affID) AS slot FROM [WIP.affiliations])
SELECT people.*, web_groups.descr AS web_group,
    o1.addressLine1 AS office_addressline1_1, o1.addressLine2 AS office_addressline2_1, o1.city AS office_city_1, o1.state AS office_state_1, o1.postalCode AS office_postalcode_1,
    o2.addressLine1 AS office_addressline1_2, o2.addressLine2 AS office_addressline2_2, o2.city AS office_city_2, o2.state AS office_state_2, o2.postalCode AS office_postalcode_2,
    p1.number AS office_phone_1, p2.number AS office_phone_2, mobile.number AS mobile_phone,
    a1.title AS aff_title_1, a1.organization AS aff_org_1, a2.title AS aff_title_2, a2.organization AS aff_org_2, a3.title AS aff_title_3, a3.organization AS aff_org_3, a4.title AS aff_title_4, a4.organization AS aff_org_4, a5.title AS aff_title_5, a5.organization AS aff_org_5
FROM [Directory.vwPeople_edit] AS people
LEFT JOIN [Directory.web_groups] AS web_groups ON web_groups.groupID = people.web_groupID
LEFT JOIN office AS o1 ON o1.userID = people.userID AND o1.slot = 1
LEFT JOIN office AS o2 ON o2.userID = people.userID AND o2.slot = 2
LEFT JOIN phone AS p1 ON p1.userID = people.userID AND p1.phoneNumberTypeID = 1 AND p1.slot = 1
LEFT JOIN phone AS p2 ON p2.userID = people.userID AND p2.phoneNumberTypeID = 1 AND p2.slot = 2
LEFT JOIN phone AS mobile ON mobile.userID = people.userID AND mobile.phoneNumberTypeID = 2 AND mobile.slot = 1
LEFT JOIN aff AS a1 ON a1.userID = people.userID AND a1.slot = 1
LEFT JOIN aff AS a2 ON a2.userID = people.userID AND a2.slot = 2
LEFT JOIN aff AS a3 ON a3.userID = people.userID AND a3.slot = 3
LEFT JOIN aff AS a4 ON a4.userID = people.userID AND a4.slot = 4
LEFT JOIN aff AS a5 ON a5.userID = people.userID AND a5.slot = 5;

CREATE VIEW [Directory.vwPeopleKiosk] AS SELECT * FROM [Directory.vwPeople];

CREATE VIEW [Directory.vwGradPeople_edit] AS
SELECT people.*, grad.list_jobmarket, grad.degreeID, grad.advisors, grad.jobmarket_paper_title, grad.jobmarket_paper_link,
    grad.jobmarket_approval
FROM [Directory.vwPeople_edit] AS people
LEFT JOIN [WIP.grad_profiles] AS grad ON grad.userID = people.userID;

CREATE VIEW [Directory.vwGradPeople] AS
SELECT grad.*, web_groups.descr AS web_group, degrees.descr AS degree_descr, degrees.sortIndex AS degree_sortIndex
FROM [Directory.vwGradPeople_edit] AS grad
LEFT JOIN [Directory.web_groups] AS web_groups ON web_groups.groupID = grad.web_groupID
LEFT JOIN [WIP.degrees] AS degrees ON degrees.degreeID = grad.degreeID;
