-- The module's own database (MariaDB): one table for each class's TableName, a column for each
-- mapped property, named as the property. Loaded by stubs/setup after stubs/host.sql.

-- A flag kept as text reads back '1' or '0', as SQL Server's bit does, whatever true text the code
-- writes ("True", "1", "-1"); the flag triggers below call this.
CREATE FUNCTION `to_bit`(v VARCHAR(10)) RETURNS CHAR(1) DETERMINISTIC
RETURN CASE WHEN v IS NULL THEN NULL WHEN v IN ('True', '1', '-1') THEN '1' ELSE '0' END;

-- Companies and members
CREATE TABLE `CYTEREL_CompanyInfo` (
    `CompanyID` INT AUTO_INCREMENT PRIMARY KEY,
    `PortalID` INT,
    `IsCYTEREL` BOOLEAN,
    `IsActive` BOOLEAN,
    `hasWebsite` BOOLEAN,
    `web_address` VARCHAR(255),
    `corp_name` VARCHAR(255),
    `showcorp_name` BOOLEAN,
    `guarnty_received` BOOLEAN,
    `address` VARCHAR(255),
    `city` VARCHAR(255),
    `state` VARCHAR(255),
    `zip` VARCHAR(255),
    `ups_address` VARCHAR(255),
    `ups_city` VARCHAR(255),
    `ups_state` VARCHAR(255),
    `ups_zip` VARCHAR(255),
    `shipping_same` BOOLEAN,
    `performance_rating` VARCHAR(255),
    `franchisee_number` VARCHAR(255),
    `years_annual_meeting` VARCHAR(255),
    `awards` VARCHAR(255),
    `slogan` VARCHAR(255),
    `companyemail` VARCHAR(255),
    `officephone` VARCHAR(255),
    `update_by` INT,
    `updated_date` DATETIME,
    `NonRenew` BOOLEAN,
    `NonRenewDate` DATETIME,
    `Termination` BOOLEAN,
    `TerminationDate` DATETIME,
    `LeftSystem` BOOLEAN,
    `LeftSystemDate` DATETIME,
    `SoldFranchise` BOOLEAN,
    `SoldFranchiseDate` DATETIME,
    `SoldFranchiseTo` VARCHAR(255)
);

CREATE TABLE `CYTEREL_Members_Contracts` (
    `MemberContractID` INT AUTO_INCREMENT PRIMARY KEY,
    `CompanyID` INT,
    `Title` VARCHAR(255),
    `ContractDate` DATETIME,
    `Term` VARCHAR(255),
    `Renewal` DATETIME,
    `RenewalSentDate` DATETIME,
    `RenewalReceivedDate` DATETIME,
    `Royalties1stYear` VARCHAR(255),
    `Royalties2ndYear` VARCHAR(255),
    `Royalties3rdYear` VARCHAR(255),
    `TransferFee` VARCHAR(255),
    `TrainingAllowance` VARCHAR(255),
    `TrainingAllowanceMax` VARCHAR(255),
    `TrainingFee` VARCHAR(255),
    `FranchiseFee` VARCHAR(255),
    `Addendum` VARCHAR(255),
    `AddendumSentDate` DATETIME,
    `AddendumReceivedDate` DATETIME,
    `Notes` TEXT,
    `CorporateName` VARCHAR(255),
    `DateIncorporated` DATETIME,
    `RoyaltyLateFee` VARCHAR(255),
    `ServicesLateFee` VARCHAR(255),
    `IsCreditCardOnFile` BOOLEAN,
    `DateCreditCardAdded` DATETIME,
    `NoticeToCureDateSent1` DATETIME,
    `NoticeToCureDateCleared1` DATETIME,
    `NoticeToCureDateSent2` DATETIME,
    `NoticeToCureDateCleared2` DATETIME,
    `NoticeToCureDateSent3` DATETIME,
    `NoticeToCureDateCleared3` DATETIME,
    `Guarnty_received` BOOLEAN,
    `Guarnty_sentdate` DATETIME,
    `Guarnty_receiveddate` DATETIME,
    `UpdatedBy` INT,
    `UpdatedDate` DATETIME
);

CREATE TABLE `CYTEREL_Members` (
    `memberID` INT AUTO_INCREMENT PRIMARY KEY,
    `UserID` INT,
    `IsActive` BOOLEAN,
    `IsAdmin` BOOLEAN,
    `displayname` VARCHAR(255),
    `displaylocaiton` VARCHAR(255),
    `firstname` VARCHAR(255),
    `lastname` VARCHAR(255),
    `propername` VARCHAR(255),
    `email` VARCHAR(255),
    `spouse` VARCHAR(255),
    `children` VARCHAR(255),
    `middle_initial` VARCHAR(255),
    `phone` VARCHAR(255),
    `phoneShow` BOOLEAN,
    `phone2` VARCHAR(255),
    `phone2Show` BOOLEAN,
    `phone3` VARCHAR(255),
    `phone3Show` BOOLEAN,
    `phone4` VARCHAR(255),
    `phone4Show` BOOLEAN,
    `home` VARCHAR(255),
    `cell` VARCHAR(255),
    `cellShow` BOOLEAN,
    `fax` VARCHAR(255),
    `faxShow` BOOLEAN,
    `address` VARCHAR(255),
    `city` VARCHAR(255),
    `state` VARCHAR(255),
    `zip` VARCHAR(255),
    `imgURL` VARCHAR(255),
    `webImage` VARCHAR(255),
    `webImageApproved` BOOLEAN,
    `birthdate` DATETIME,
    `po_box` VARCHAR(255),
    `po_city` VARCHAR(255),
    `po_state` VARCHAR(255),
    `po_zip` VARCHAR(255),
    `state_license` VARCHAR(255),
    `show_stateLic` BOOLEAN,
    `certifications` VARCHAR(255),
    `memberships` VARCHAR(255),
    `homepage_dispalytext` VARCHAR(255),
    `updated_by` INT,
    `updated_date` DATETIME,
    `webLocation1` VARCHAR(255),
    `webLocation2` VARCHAR(255),
    `webLocation3` VARCHAR(255),
    `fhpID` INT,
    `SendRequetsToEmail` BOOLEAN,
    `SendRequestsToSMS` BOOLEAN,
    `SMSCarrier` VARCHAR(255),
    `BusinessRole` VARCHAR(255),
    `ReceiveLibraryUpdates` BOOLEAN,
    `CompanyID` INT,
    `License1` INT,
    `License1Show` BOOLEAN,
    `License2` INT,
    `License2Show` BOOLEAN,
    `License3` INT,
    `License3Show` BOOLEAN,
    `License4` INT,
    `License4Show` BOOLEAN,
    `SignedNonCompete` BOOLEAN,
    `SignedNonCompeteDate` DATETIME,
    `DisplayOnWeb` BOOLEAN,
    `SortPriority` INT,
    `insurance_proof` BOOLEAN,
    `insurance_titleorcarrier` VARCHAR(255),
    `insurance_startdate` DATETIME,
    `insurance_expdate` DATETIME,
    `insurance_genliability` VARCHAR(255),
    `insurance_genaggregate` VARCHAR(255),
    `insurance_prodcomp` VARCHAR(255),
    `insurance_personalinjury` VARCHAR(255),
    `insurance_eachoccur` VARCHAR(255),
    `insurance_fire` VARCHAR(255),
    `insurance_medical` VARCHAR(255),
    `insurance_proffliability` VARCHAR(255),
    `insurance_onfile` BOOLEAN,
    `IsStaff` BOOLEAN,
    `insurance_additioninfo` VARCHAR(255)
);


-- ZIP codes the site loads (reference data): Country is 'USA' or 'Canada'.
CREATE TABLE `CYTEREL_ZipCodes` (
    `Zip` VARCHAR(10),
    `City` VARCHAR(255),
    `County` VARCHAR(255),
    `State` VARCHAR(255),
    `Country` VARCHAR(255),
    `Latitude` DOUBLE,
    `Longitude` DOUBLE,
    KEY (`Zip`)
);

CREATE TABLE `CYTEREL_Members_ZipCodeLink` (
    `zipcodelinkID` INT AUTO_INCREMENT PRIMARY KEY,
    `memberID` INT,
    `CompanyID` INT,
    `memberTerritoryID` INT,
    `zip` VARCHAR(10)
);

-- Member finders. A filter that is NULL, empty text or -1 (Null.NullInteger) is skipped.
DELIMITER ;;

CREATE PROCEDURE `_CYTEREL_members_GetByPortalID`(IN PortalId INT)
SELECT m.* FROM CYTEREL_Members m JOIN CYTEREL_CompanyInfo c ON c.CompanyID = m.CompanyID
WHERE IFNULL(PortalId, -1) = -1 OR c.PortalID = PortalId;;

-- The code passes a company id under the name PortalId.
CREATE PROCEDURE `_CYTEREL_members_GetOwner`(IN PortalId INT)
SELECT m.* FROM CYTEREL_Members m
WHERE m.BusinessRole = 'Owner' AND (IFNULL(PortalId, -1) = -1 OR m.CompanyID = PortalId);;

CREATE PROCEDURE `_CYTEREL_members_GetByIsCYTERELIsActive`(IN IsCYTEREL BOOLEAN, IN IsActive BOOLEAN)
SELECT m.* FROM CYTEREL_Members m JOIN CYTEREL_CompanyInfo c ON c.CompanyID = m.CompanyID
WHERE (IsCYTEREL IS NULL OR c.IsCYTEREL = IsCYTEREL) AND (IsActive IS NULL OR m.IsActive = IsActive);;

-- Distinct members with a ZIP code link to a ZIP of that country in that city, county and state.
CREATE PROCEDURE `_CYTEREL_members_FindByCityCountyState`(IN pCountry VARCHAR(20), IN pCity VARCHAR(255), IN pCounty VARCHAR(255), IN pState VARCHAR(255))
SELECT m.* FROM CYTEREL_Members m
WHERE m.memberID IN (
    SELECT l.memberID FROM CYTEREL_Members_ZipCodeLink l JOIN CYTEREL_ZipCodes z ON z.Zip = l.zip
    WHERE z.Country = pCountry AND (IFNULL(pCity, '') = '' OR z.City = pCity)
      AND (IFNULL(pCounty, '') = '' OR z.County = pCounty) AND (IFNULL(pState, '') = '' OR z.State = pState));;

CREATE PROCEDURE `_CYTEREL_members_FindByCityCountyStateUSA`(IN City VARCHAR(255), IN County VARCHAR(255), IN State VARCHAR(255))
CALL `_CYTEREL_members_FindByCityCountyState`('USA', City, County, State);;

CREATE PROCEDURE `_CYTEREL_members_FindByCityCountyStateCanada`(IN City VARCHAR(255), IN County VARCHAR(255), IN State VARCHAR(255))
CALL `_CYTEREL_members_FindByCityCountyState`('Canada', City, County, State);;

-- Members whose own zip lies within pMiles miles (great-circle, Earth radius 3959 miles) of pZip, each once at its shortest distance, nearest first.
CREATE PROCEDURE `_CYTEREL_members_FindClose`(IN pCountry VARCHAR(20), IN pZip VARCHAR(10), IN pMiles INT)
SELECT m.* FROM (
    SELECT m.memberID, MIN(3959 * ACOS(LEAST(1, GREATEST(-1,
        COS(RADIANS(o.Latitude)) * COS(RADIANS(z.Latitude)) * COS(RADIANS(z.Longitude - o.Longitude))
        + SIN(RADIANS(o.Latitude)) * SIN(RADIANS(z.Latitude)))))) AS miles
    FROM CYTEREL_Members m
    JOIN CYTEREL_ZipCodes z ON z.Zip = m.zip AND z.Country = pCountry
    JOIN CYTEREL_ZipCodes o ON o.Zip = pZip AND o.Country = pCountry
    GROUP BY m.memberID) d
JOIN CYTEREL_Members m ON m.memberID = d.memberID
WHERE IFNULL(pMiles, -1) = -1 OR d.miles <= pMiles
ORDER BY d.miles;;

CREATE PROCEDURE `_CYTEREL_members_FindCloseUSA`(IN Zip VARCHAR(10), IN Miles INT)
CALL `_CYTEREL_members_FindClose`('USA', Zip, Miles);;

CREATE PROCEDURE `_CYTEREL_members_FindCloseCanada`(IN Zip VARCHAR(10), IN Miles INT)
CALL `_CYTEREL_members_FindClose`('Canada', Zip, Miles);;

-- IsActive is text: 'True' or 'False' (or '1'/'0').
CREATE PROCEDURE `_CYTEREL_members_FindFranchisee`(IN IsActive VARCHAR(10), IN Firstname VARCHAR(255), IN Lastname VARCHAR(255), IN Email VARCHAR(255), IN State VARCHAR(255))
SELECT m.* FROM CYTEREL_Members m
WHERE (IFNULL(IsActive, '') = '' OR m.IsActive = (IsActive IN ('True', '1')))
  AND (IFNULL(Firstname, '') = '' OR m.firstname = Firstname)
  AND (IFNULL(Lastname, '') = '' OR m.lastname = Lastname)
  AND (IFNULL(Email, '') = '' OR m.email = Email)
  AND (IFNULL(State, '') = '' OR m.state = State);;

CREATE PROCEDURE `_CYTEREL_members_GetExpiredInsurance`(IN CurrentDate DATETIME)
SELECT m.* FROM CYTEREL_Members m WHERE CurrentDate IS NULL OR m.insurance_expdate < CurrentDate;;

CREATE PROCEDURE `_CYTEREL_members_CheckUserName`(IN Username VARCHAR(255))
SELECT u.* FROM Users u WHERE IFNULL(Username, '') = '' OR u.Username = Username;;

DELIMITER ;

-- Member details, certifications, memberships and the change log
CREATE TABLE `CYTEREL_Members_Certifications_Categories` (
    `certCategoryID` INT AUTO_INCREMENT PRIMARY KEY,
    `categoryName` VARCHAR(255)
);

CREATE TABLE `CYTEREL_Members_Certifications` (
    `certID` INT AUTO_INCREMENT PRIMARY KEY,
    `certCategoryID` INT,
    `certName` VARCHAR(255),
    `certDescription` VARCHAR(255),
    `picURL` VARCHAR(255),
    `certComment` VARCHAR(255),
    `certVerification` BOOLEAN
);

CREATE TABLE `CYTEREL_frachisee_changes` (
    `changedID` INT AUTO_INCREMENT PRIMARY KEY,
    `DateChanged` DATETIME,
    `memberID` INT,
    `PortalName` VARCHAR(255),
    `FranchiseeName` VARCHAR(255),
    `ProfileSection` VARCHAR(255),
    `Changes` TEXT
);

CREATE TABLE `CYTEREL_MembersAwards` (
    `memberAwardID` INT AUTO_INCREMENT PRIMARY KEY,
    `memberID` INT,
    `AwardName` VARCHAR(255),
    `AwardDate` VARCHAR(255),
    `UpdatedBy` INT,
    `UpdatedDate` DATETIME
);

CREATE TABLE `CYTEREL_Members_Certlink` (
    `certlinkID` INT AUTO_INCREMENT PRIMARY KEY,
    `memberID` INT,
    `CompanyID` INT,
    `certID` INT,
    `EffectiveDate` DATETIME,
    `Title` VARCHAR(255),
    `verificationURL` VARCHAR(255),
    `display` VARCHAR(255),
    `isApproved` BOOLEAN
);

CREATE TABLE `CYTEREL_MembersEmployees` (
    `memberEmployeeID` INT AUTO_INCREMENT PRIMARY KEY,
    `memberID` INT,
    `firstname` VARCHAR(255),
    `lastname` VARCHAR(255),
    `address` VARCHAR(255),
    `city` VARCHAR(255),
    `state` VARCHAR(255),
    `zip` VARCHAR(255),
    `phone` VARCHAR(255),
    `cell` VARCHAR(255),
    `email` VARCHAR(255),
    `statelicense` VARCHAR(255),
    `noncompetesigned` BOOLEAN,
    `noncompetedate` DATETIME,
    `imgURL` VARCHAR(255),
    `insuranceproof` BOOLEAN,
    `insurance_proof` BOOLEAN,
    `insurance_startdate` DATETIME,
    `insurance_expdate` DATETIME,
    `insurance_genliability` VARCHAR(255),
    `insurance_genaggregate` VARCHAR(255),
    `insurance_prodcomp` VARCHAR(255),
    `insurance_personalinjury` VARCHAR(255),
    `insurance_eachoccur` VARCHAR(255),
    `insurance_fire` VARCHAR(255),
    `insurance_medical` VARCHAR(255),
    `insurance_proffliability` VARCHAR(255),
    `insurance_onfile` BOOLEAN,
    `notes` TEXT,
    `certifications` VARCHAR(255),
    `updatedby` INT,
    `updateddate` DATETIME
);

CREATE TABLE `CYTEREL_members_membershiplinks` (
    `membershipLinkID` INT AUTO_INCREMENT PRIMARY KEY,
    `membershipID` INT,
    `CompanyID` INT,
    `memberID` INT,
    `number` VARCHAR(255)
);

CREATE TABLE `CYTEREL_members_services` (
    `servicesID` INT AUTO_INCREMENT PRIMARY KEY,
    `name` VARCHAR(255),
    `description` TEXT,
    `verification` VARCHAR(255),
    `url` VARCHAR(255),
    `notes` TEXT,
    `image` VARCHAR(255)
);

CREATE TABLE `CYTEREL_Members_Memberships` (
    `membershipID` INT AUTO_INCREMENT PRIMARY KEY,
    `name` VARCHAR(255),
    `description` TEXT,
    `verification` VARCHAR(255),
    `url` VARCHAR(255),
    `notes` TEXT,
    `image` VARCHAR(255),
    `number` VARCHAR(255),
    `numberRequired` VARCHAR(255)
);

CREATE TABLE `CYTEREL_members_notes` (
    `noteID` INT AUTO_INCREMENT PRIMARY KEY,
    `memberID` INT,
    `CompanyID` INT,
    `note` TEXT,
    `IsNews` BOOLEAN,
    `IsAlert` BOOLEAN,
    `addedDate` DATETIME,
    `addedBy` INT
);

CREATE TABLE `CYTEREL_Members_Pics` (
    `MemberPicID` INT AUTO_INCREMENT PRIMARY KEY,
    `MemberID` INT,
    `PicURL` VARCHAR(255),
    `PicName` VARCHAR(255),
    `Updated_By` INT,
    `Updated_Date` DATETIME
);

CREATE TABLE `CYTEREL_Members_Insurance` (
    `MemberInsuranceID` INT AUTO_INCREMENT PRIMARY KEY,
    `MemberID` INT,
    `Title` VARCHAR(255),
    `StartDate` DATETIME,
    `ExpirationDate` DATETIME,
    `ProdComp` VARCHAR(255),
    `PersonalInjury` VARCHAR(255),
    `EachOccur` VARCHAR(255),
    `Fire` VARCHAR(255),
    `Medical` VARCHAR(255),
    `Proffliability` VARCHAR(255),
    `GenLiability` VARCHAR(255),
    `GenAggregate` VARCHAR(255),
    `OnFile` BOOLEAN,
    `Updated_By` INT,
    `Updated_Date` DATETIME
);

CREATE TABLE `CYTEREL_Members_Programs` (
    `MemberProgramID` INT AUTO_INCREMENT PRIMARY KEY,
    `MemberID` INT,
    `programName` VARCHAR(255),
    `Updated_By` INT,
    `Updated_Date` DATETIME
);

CREATE TRIGGER `CYTEREL_Members_Certlink_bi` BEFORE INSERT ON `CYTEREL_Members_Certlink`
FOR EACH ROW SET NEW.display = to_bit(NEW.display);
CREATE TRIGGER `CYTEREL_Members_Certlink_bu` BEFORE UPDATE ON `CYTEREL_Members_Certlink`
FOR EACH ROW SET NEW.display = to_bit(NEW.display);

-- The renewal list: per member, the term of the company's contract.
CREATE VIEW `vw_CYTERELRenewalList` AS
SELECT m.memberID, m.firstname, m.lastname, c.ContractDate AS contractdate, c.Renewal AS renewal,
       CAST(c.Term AS SIGNED) AS term, m.IsActive AS isActive
FROM CYTEREL_Members m JOIN CYTEREL_Members_Contracts c ON c.CompanyID = m.CompanyID;

-- Territories and their ZIP, state, county, map and services links (ZIP code links above)
-- BWZip and MembersBWZip map this one table (CYTEREL_Members_BWZIP).
CREATE TABLE `CYTEREL_members_bwzip` (
    `bwZipID` INT AUTO_INCREMENT PRIMARY KEY,
    `memberID` INT,
    `CompanyID` INT,
    `zip` VARCHAR(10)
);

CREATE TABLE `CYTEREL_members_statelink` (
    `StateLinkID` INT AUTO_INCREMENT PRIMARY KEY,
    `MemberID` INT,
    `MemberTerritoryID` INT,
    `CompanyID` INT,
    `State` VARCHAR(255)
);

CREATE TABLE `CYTEREL_members_serviceslink` (
    `ServicesLinkID` INT AUTO_INCREMENT PRIMARY KEY,
    `servicesID` INT,
    `MemberID` INT,
    `CompanyID` INT,
    `DateAdded` DATETIME
);

CREATE TABLE `CYTEREL_Members_Mapink` (
    `MapLinkID` INT AUTO_INCREMENT PRIMARY KEY,
    `MemberID` INT,
    `CompanyID` INT,
    `MemberTerritoryID` INT,
    `MapURL` VARCHAR(255),
    `MapDescriptions` VARCHAR(255)
);

CREATE TABLE `CYTEREL_Members_CountyLink` (
    `CountyLinkID` INT AUTO_INCREMENT PRIMARY KEY,
    `MemberID` INT,
    `CompanyID` INT,
    `MemberTerritoryID` INT,
    `County` VARCHAR(255)
);

CREATE TABLE `CYTEREL_Members_Territories` (
    `MemberTerritoryID` INT AUTO_INCREMENT PRIMARY KEY,
    `MemberID` INT,
    `CompanyID` INT,
    `Title` VARCHAR(255),
    `State` VARCHAR(255),
    `County` VARCHAR(255),
    `ContractDate` DATETIME,
    `Term` VARCHAR(255),
    `Renewal` DATETIME,
    `RenewalSentDate` DATETIME,
    `RenewalReceivedDate` DATETIME,
    `Royalties1stYear` VARCHAR(255),
    `Royalties2ndYear` VARCHAR(255),
    `TransferFee` VARCHAR(255),
    `TrainingAllowance` VARCHAR(255),
    `TrainingAllowanceMax` VARCHAR(255),
    `TrainingFee` VARCHAR(255),
    `Addendum` VARCHAR(255),
    `AddendumSentDate` DATETIME,
    `AddendumReceivedDate` DATETIME,
    `Notes` TEXT,
    `UpdatedBy` INT,
    `UpdatedDate` DATETIME,
    `TmpState` VARCHAR(255),
    `TmpCounty` VARCHAR(255),
    `TmpPostal` VARCHAR(255)
);


-- Site content: alerts, module content, FAQs, links, news, newsletters, home page texts, states, quotes
-- ModuleID is the module's own id, given on insert; AUTO_INCREMENT serves the copies of
-- _CYTEREL_content_CopyContent alone.
CREATE TABLE `CYTEREL_Content` (
    `ModuleID` INT AUTO_INCREMENT PRIMARY KEY,
    `PortalID` INT,
    `currentContent` TEXT,
    `newContent` TEXT,
    `currentTeaser` TEXT,
    `newTeaser` TEXT,
    `needsApproval` BOOLEAN,
    `notes` TEXT,
    `submittedByID` INT,
    `submittedByDate` DATETIME NULL,
    `updatedByID` INT,
    `updatedByDate` DATETIME NULL,
    `approvedByID` INT,
    `approvedByDate` DATETIME NULL
);

CREATE TABLE `CYTEREL_States` (
    `stateID` INT AUTO_INCREMENT PRIMARY KEY,
    `abbr` VARCHAR(255),
    `name` VARCHAR(255),
    `country` VARCHAR(255)
);

CREATE TABLE `CYTEREL_FHP` (
    `fhpID` INT AUTO_INCREMENT PRIMARY KEY,
    `PortalID` INT,
    `hpTitle` VARCHAR(255),
    `hpText` VARCHAR(255)
);

CREATE TABLE `CYTEREL_Faqs` (
    `faqID` INT AUTO_INCREMENT PRIMARY KEY,
    `ModuleID` INT,
    `PortalID` INT,
    `isApproved` INT,
    `Question` VARCHAR(255),
    `Answer` TEXT,
    `newQuestion` VARCHAR(255),
    `newAnswer` TEXT,
    `lastUpdatedBy` INT,
    `lastUpdatedDate` DATETIME,
    `lastApprovedBy` INT,
    `lastApprovedDate` DATETIME,
    `sentBy` INT AS (`lastUpdatedBy`) VIRTUAL
);

CREATE TABLE `CYTEREL_GetAQuote` (
    `quoteID` INT AUTO_INCREMENT PRIMARY KEY,
    `ModuleID` INT,
    `PortalID` INT,
    `name` VARCHAR(255),
    `address` VARCHAR(255),
    `city` VARCHAR(255),
    `state` VARCHAR(255),
    `zip` VARCHAR(255),
    `email` VARCHAR(255),
    `workphone` VARCHAR(255),
    `homephone` VARCHAR(255),
    `homestate` VARCHAR(255),
    `comments` TEXT,
    `ddate` DATETIME
);

CREATE TABLE `CYTEREL_Link_Categories` (
    `linkCategoryID` INT AUTO_INCREMENT PRIMARY KEY,
    `Category` VARCHAR(255)
);

CREATE TABLE `CYTEREL_Links` (
    `linkID` INT AUTO_INCREMENT PRIMARY KEY,
    `ModuleID` INT,
    `PortalID` INT,
    `linkCategoryID` INT,
    `linkTitle` VARCHAR(255),
    `isApproved` BOOLEAN,
    `linkURL` VARCHAR(255),
    `newTitle` VARCHAR(255),
    `newULR` VARCHAR(255),
    `lastUpdatedBy` INT,
    `lastUpdatedDate` DATETIME,
    `lastApprovedBy` INT,
    `lastApprovedDate` DATETIME
);

CREATE TABLE `CYTEREL_News` (
    `newsID` INT AUTO_INCREMENT PRIMARY KEY,
    `moduleID` INT,
    `portalID` INT,
    `title` VARCHAR(255),
    `description` TEXT,
    `teaser` VARCHAR(255),
    `displaydate` DATETIME,
    `enddate` DATETIME,
    `postedDate` DATETIME,
    `postedBy` INT
);

CREATE TABLE `CYTEREL_Newsletter` (
    `newsLetterID` INT AUTO_INCREMENT PRIMARY KEY,
    `PortalID` INT,
    `ModuleID` INT,
    `isCYTEREL` BOOLEAN,
    `newsletterTitle` VARCHAR(255),
    `newsletterDescription` TEXT,
    `newsletterDate` DATETIME,
    `newsletterContent` TEXT,
    `newsletterAContent` TEXT,
    `newsLetterADate` DATETIME,
    `newsletterAtitle` VARCHAR(255),
    `newsLetterBContent` TEXT,
    `newsLetterBDate` DATETIME,
    `newsLetterBtitle` VARCHAR(255),
    `newsLetterCContent` TEXT,
    `newsLetterCDate` DATETIME,
    `newsLetterCtitle` VARCHAR(255),
    `newsLetterDContent` TEXT,
    `newsLetterDDate` DATETIME,
    `newsLetterDtitle` VARCHAR(255),
    `newsUpdatedDate` DATETIME,
    `newsUpdatedBy` INT
);

CREATE TABLE `CYTEREL_Alerts` (
    `alertID` INT AUTO_INCREMENT PRIMARY KEY,
    `PortalID` INT,
    `UserID` INT,
    `Archived` BOOLEAN,
    `ArchivedBy` INT,
    `AlertDate` DATETIME,
    `Subject` VARCHAR(255),
    `Body` TEXT,
    `Type` VARCHAR(255),
    `SentDate` DATETIME,
    `SentBy` INT
);

-- Faqs.isApproved writes -1 for True: stored as 1, as a bit column.
CREATE TRIGGER `CYTEREL_Faqs_bi` BEFORE INSERT ON `CYTEREL_Faqs`
FOR EACH ROW SET NEW.isApproved = to_bit(NEW.isApproved);
CREATE TRIGGER `CYTEREL_Faqs_bu` BEFORE UPDATE ON `CYTEREL_Faqs`
FOR EACH ROW SET NEW.isApproved = to_bit(NEW.isApproved);

DELIMITER ;;

-- Each filter holding -1 (Null.NullInteger), '' (Null.NullString) or NULL is skipped.
CREATE PROCEDURE `_CYTEREL_alerts_GetAlerts`(IN SentTo INT, IN SentFrom INT, IN `Type` VARCHAR(255))
SELECT a.*, tu.DisplayName AS ToName, fu.DisplayName AS FromName
FROM CYTEREL_Alerts a LEFT JOIN Users tu ON tu.UserID = a.UserID LEFT JOIN Users fu ON fu.UserID = a.SentBy
WHERE (IFNULL(SentTo, -1) = -1 OR a.UserID = SentTo) AND (IFNULL(SentFrom, -1) = -1 OR a.SentBy = SentFrom)
  AND (IFNULL(`Type`, '') = '' OR a.Type = `Type`);;

-- The copies: each of the source portal's rows again, in the destination portal, with a new key.
CREATE PROCEDURE `_CYTEREL_content_CopyContent`(IN SourcePortalID INT, IN DestinationPortalID INT)
INSERT INTO CYTEREL_Content (PortalID, currentContent, newContent, currentTeaser, newTeaser, needsApproval, notes,
    submittedByID, submittedByDate, updatedByID, updatedByDate, approvedByID, approvedByDate)
SELECT DestinationPortalID, c.currentContent, c.newContent, c.currentTeaser, c.newTeaser, c.needsApproval, c.notes,
    c.submittedByID, c.submittedByDate, c.updatedByID, c.updatedByDate, c.approvedByID, c.approvedByDate
FROM CYTEREL_Content c WHERE c.PortalID = SourcePortalID;;

CREATE PROCEDURE `_CYTEREL_faqs_CopyFaqs`(IN SourcePortalID INT, IN DestinationPortalID INT)
INSERT INTO CYTEREL_Faqs (ModuleID, PortalID, isApproved, Question, Answer, newQuestion, newAnswer,
    lastUpdatedBy, lastUpdatedDate, lastApprovedBy, lastApprovedDate)
SELECT f.ModuleID, DestinationPortalID, f.isApproved, f.Question, f.Answer, f.newQuestion, f.newAnswer,
    f.lastUpdatedBy, f.lastUpdatedDate, f.lastApprovedBy, f.lastApprovedDate
FROM CYTEREL_Faqs f WHERE f.PortalID = SourcePortalID;;

CREATE PROCEDURE `_CYTEREL_links_CopyLinks`(IN sourcePortalID INT, IN destinationPortalID INT)
INSERT INTO CYTEREL_Links (ModuleID, PortalID, linkCategoryID, linkTitle, isApproved, linkURL, newTitle, newULR,
    lastUpdatedBy, lastUpdatedDate, lastApprovedBy, lastApprovedDate)
SELECT l.ModuleID, destinationPortalID, l.linkCategoryID, l.linkTitle, l.isApproved, l.linkURL, l.newTitle, l.newULR,
    l.lastUpdatedBy, l.lastUpdatedDate, l.lastApprovedBy, l.lastApprovedDate
FROM CYTEREL_Links l WHERE l.PortalID = sourcePortalID;;

-- Puts the portal's state in place of the placeholder [State].
CREATE PROCEDURE `_CYTEREL_content_SetStateSettings`(IN PortalID INT, IN State VARCHAR(255))
UPDATE CYTEREL_Content c
SET c.currentContent = REPLACE(c.currentContent, '[State]', State), c.newContent = REPLACE(c.newContent, '[State]', State),
    c.currentTeaser = REPLACE(c.currentTeaser, '[State]', State), c.newTeaser = REPLACE(c.newTeaser, '[State]', State)
WHERE c.PortalID = PortalID;;

CREATE PROCEDURE `_CYTEREL_content_DeleteAllContent`(IN PortalID INT)
DELETE c FROM CYTEREL_Content c WHERE c.PortalID = PortalID;;

-- Newsletters of the same month and year; IsCYTEREL is text 'True' or 'False' (or '1'/'0').
CREATE PROCEDURE `_CYTEREL_newsLetter_GetByDate`(IN NewsletterDate DATETIME, IN IsCYTEREL VARCHAR(10))
SELECT n.* FROM CYTEREL_Newsletter n
WHERE (NewsletterDate IS NULL OR (YEAR(n.newsletterDate) = YEAR(NewsletterDate) AND MONTH(n.newsletterDate) = MONTH(NewsletterDate)))
  AND (IFNULL(IsCYTEREL, '') = '' OR n.isCYTEREL = (IsCYTEREL IN ('True', '1')));;

CREATE PROCEDURE `_CYTEREL_content_GetModulesByPortal`(IN PortalID INT)
SELECT m.ModuleID, m.ModuleDefID, m.ModuleTitle, m.PortalID FROM Modules m
WHERE IFNULL(PortalID, -1) = -1 OR m.PortalID = PortalID;;

DELIMITER ;

-- Forum and marketing
CREATE TABLE `CYTERELForum_Threads` (
    `ThreadID` INT AUTO_INCREMENT PRIMARY KEY,
    `ParentThread` INT,
    `ForumID` INT,
    `IsLocked` BOOLEAN,
    `IsPinned` BOOLEAN,
    `Views` INT,
    `Replies` INT,
    `LastPostedBy` INT,
    `LastPostedDate` DATETIME,
    `UserID` INT,
    `activeThread` BOOLEAN,
    `ThreadDate` DATETIME,
    `ThreadSubject` VARCHAR(255),
    `ThreadBody` TEXT,
    `threadImage` VARCHAR(255),
    `UpdatedBy` INT,
    `UpdatedDate` DATETIME
);

CREATE TABLE `CYTERELForum_Forums` (
    `ForumID` INT AUTO_INCREMENT PRIMARY KEY,
    `GroupID` INT,
    `ParentThread` INT,
    `IsAdmin` BOOLEAN,
    `ForumName` VARCHAR(255),
    `ForumDescription` VARCHAR(255),
    `TotalThreads` INT,
    `TotalPosts` INT,
    `LastPostedBy` INT,
    `LastPostedDate` DATETIME,
    `sortOrder` INT,
    `isLocked` BOOLEAN
);

CREATE TABLE `CYTERELForum_Groups` (
    `GroupID` INT AUTO_INCREMENT PRIMARY KEY,
    `PortalID` INT,
    `GroupName` VARCHAR(255),
    `GroupDescription` VARCHAR(255),
    `sortOrder` INT
);

CREATE TABLE `CYTERELForum_Notification` (
    `NotificationID` INT AUTO_INCREMENT PRIMARY KEY,
    `ThreadID` INT,
    `UserID` INT,
    `CreatedDate` DATETIME
);

CREATE TABLE `CYTERELForum_Read` (
    `ID` INT AUTO_INCREMENT PRIMARY KEY,
    `userID` INT,
    `forumID` INT,
    `threadID` INT,
    `lastViewed` DATETIME
);

CREATE TABLE `CYTEREL_Marketing_Type` (
    `TypeID` INT AUTO_INCREMENT PRIMARY KEY,
    `Name` VARCHAR(255),
    `Active` BOOLEAN,
    `CreatedDate` DATETIME,
    `CreatedByUser` INT,
    `LastUpdatedDate` DATETIME,
    `LastUpdatedByUser` INT
);

CREATE TABLE `CYTEREL_Marketing_Version` (
    `VersionID` INT AUTO_INCREMENT PRIMARY KEY,
    `TypeID` INT,
    `Name` VARCHAR(255),
    `HTMLContent` TEXT,
    `Active` BOOLEAN,
    `IsCYTEREL` BOOLEAN,
    `CreatedDate` DATETIME,
    `CreatedByUser` INT,
    `LastUpdatedDate` DATETIME,
    `LastUpdatedByUser` INT
);

CREATE TABLE `CYTEREL_Marketing_Header` (
    `HeaderID` INT AUTO_INCREMENT PRIMARY KEY,
    `HeaderName` VARCHAR(255),
    `HTMLContent` TEXT,
    `MemberID` INT,
    `Active` BOOLEAN,
    `IsCYTEREL` BOOLEAN,
    `CreatedDate` DATETIME,
    `CreatedByUser` INT,
    `LastUpdatedDate` DATETIME,
    `LastUpdatedByUser` INT
);

CREATE TABLE `CYTEREL_Marketingr` (
    `marketingID` INT AUTO_INCREMENT PRIMARY KEY,
    `NPIfirstEmailSubject` VARCHAR(255),
    `NPIfirstEmail` TEXT,
    `NPIsecondEmailSubject` VARCHAR(255),
    `NPIsecondEmail` TEXT,
    `NPIthirdEmailSubject` VARCHAR(255),
    `NPIthirdEmail` TEXT,
    `NPIforthEmailSubject` VARCHAR(255),
    `NPIforthEmail` TEXT,
    `GPIfirstEmailSubject` VARCHAR(255),
    `GPIfirstEmail` TEXT,
    `GPIsecondEmailSubject` VARCHAR(255),
    `GPIsecondEmail` TEXT,
    `GPIthirdEmailSubject` VARCHAR(255),
    `GPIthirdEmail` TEXT,
    `GPIforthEmailSubject` VARCHAR(255),
    `GPIforthEmail` TEXT,
    `CYTERELEmail` TEXT,
    `GPIEmail` TEXT
);

DELIMITER ;;

-- Threads whose subject contains a given Subject or whose body contains a given Body.
CREATE PROCEDURE `_CYTERELForum_Threads_SearchThreads`(IN Subject VARCHAR(255), IN Body VARCHAR(255))
SELECT t.* FROM CYTERELForum_Threads t
WHERE (IFNULL(Subject, '') <> '' AND t.ThreadSubject LIKE CONCAT('%', Subject, '%'))
   OR (IFNULL(Body, '') <> '' AND t.ThreadBody LIKE CONCAT('%', Body, '%'));;

-- The forum's threads under that parent that the user has not read since their last post.
CREATE PROCEDURE `_CYTERELForum_Threads_GetUnReadThreads`(IN ForumID INT, IN ParentThreadID INT, IN UserID INT)
SELECT t.* FROM CYTERELForum_Threads t
WHERE (IFNULL(ForumID, -1) = -1 OR t.ForumID = ForumID) AND (IFNULL(ParentThreadID, -1) = -1 OR t.ParentThread = ParentThreadID)
  AND NOT EXISTS (SELECT 1 FROM CYTERELForum_Read r
                  WHERE r.userID = UserID AND r.threadID = t.ThreadID AND r.lastViewed >= t.LastPostedDate);;

CREATE PROCEDURE `_CYTEREL_marketing_version_GetAllWithTypeName`(IN TypeID INT)
SELECT v.*, ty.Name AS TypeName FROM CYTEREL_Marketing_Version v JOIN CYTEREL_Marketing_Type ty ON ty.TypeID = v.TypeID
WHERE IFNULL(TypeID, -1) = -1 OR v.TypeID = TypeID;;

CREATE PROCEDURE `_CYTEREL_marketing_header_GetHeadersWithMemberName`()
SELECT h.*, m.displayname AS MemberName FROM CYTEREL_Marketing_Header h LEFT JOIN CYTEREL_Members m ON m.memberID = h.MemberID;;

DELIMITER ;

-- Request packets and resources
CREATE TABLE `CYTEREL_RequestPacket` (
    `packetID` INT AUTO_INCREMENT PRIMARY KEY,
    `ModuleID` INT,
    `PortalID` INT,
    `firstname` VARCHAR(255),
    `lastname` VARCHAR(255),
    `name` VARCHAR(255),
    `address` VARCHAR(255),
    `city` VARCHAR(255),
    `state` VARCHAR(255),
    `county` VARCHAR(255),
    `zip` VARCHAR(255),
    `email` VARCHAR(255),
    `phone` VARCHAR(255),
    `cell` VARCHAR(255),
    `desiredlocation` VARCHAR(255),
    `howdidyouhear` INT,
    `howdidyouhearother` VARCHAR(255),
    `comments` TEXT,
    `adate` DATETIME,
    `status` VARCHAR(255),
    `isCYTEREL` BOOLEAN,
    `notes` TEXT,
    `shippingcosts` VARCHAR(255),
    `updatedDate` DATETIME,
    `updatedBy` INT,
    `packetSent` BOOLEAN,
    `optOut` BOOLEAN,
    `email1Sent` DATETIME,
    `email2Sent` DATETIME,
    `email3Sent` DATETIME,
    `email4Sent` DATETIME,
    `businessphone` VARCHAR(255),
    `howcontact` VARCHAR(255),
    `besttime` VARCHAR(255),
    `dob` DATETIME,
    `maritalstatus` VARCHAR(255),
    `firstchoice` VARCHAR(255),
    `secondchoice` VARCHAR(255),
    `whenstart` VARCHAR(255),
    `fulltime` VARCHAR(255),
    `currentduties` VARCHAR(255),
    `yearsatjob` VARCHAR(255),
    `annualincome` VARCHAR(255),
    `joblastyears` VARCHAR(255),
    `capital` VARCHAR(255),
    `funding` VARCHAR(255),
    `sbabankloan` BOOLEAN,
    `rollover` BOOLEAN,
    `savings` BOOLEAN,
    `homeequity` BOOLEAN,
    `otherloantype` VARCHAR(255),
    `otherfundingsource` VARCHAR(255),
    `publicrelations` INT,
    `construction` INT,
    `meetinggoals` INT,
    `timemanagement` INT,
    `contactsoon` BOOLEAN,
    `questions` TEXT,
    `nextstepdate` DATETIME,
    `SourceID` INT AS (`howdidyouhear`) VIRTUAL
);

CREATE TABLE `CYTEREL_RequestPacket_Contracts` (
    `sourceContractID` INT AUTO_INCREMENT PRIMARY KEY,
    `sourceID` INT,
    `contractStart` DATETIME,
    `contractEnd` DATETIME,
    `contractType` VARCHAR(255),
    `contractCost` VARCHAR(255),
    `contractNotes` TEXT
);

CREATE TABLE `CYTEREL_RequestPacket_Sources` (
    `sourceID` INT AUTO_INCREMENT PRIMARY KEY,
    `sourceName` VARCHAR(255),
    `displaySource` BOOLEAN,
    `notes` TEXT
);

CREATE TABLE `CYTEREL_RequestPacket_Emails` (
    `requestpacketEmailID` INT AUTO_INCREMENT PRIMARY KEY,
    `subject` VARCHAR(255),
    `title` BOOLEAN,
    `body` TEXT,
    `UpdatedBy` INT,
    `UpdatedDate` DATETIME
);

CREATE TABLE `CYTEREL_RequestPacketNotes` (
    `requestpacketNoteID` INT AUTO_INCREMENT PRIMARY KEY,
    `packetID` INT,
    `category` VARCHAR(255),
    `updatedDate` DATETIME,
    `updatedBy` INT,
    `type` VARCHAR(255),
    `note` TEXT
);

CREATE TABLE `CYTEREL_Resources` (
    `resourceID` INT AUTO_INCREMENT PRIMARY KEY,
    `ModuleID` INT,
    `categoryID` INT,
    `PortalID` INT,
    `Type` VARCHAR(255),
    `Content` TEXT,
    `Title` VARCHAR(255),
    `Description` TEXT,
    `FileName` VARCHAR(255),
    `DateUpdated` DATETIME,
    `UpdatedBy` INT,
    `DateAdded` DATETIME,
    `AddedBy` INT,
    `dSource` VARCHAR(255),
    `displayCYTEREL` VARCHAR(5),
    `displayGPI` VARCHAR(5)
);

CREATE TABLE `CYTEREL_ResourcesCategories` (
    `categoryID` INT AUTO_INCREMENT PRIMARY KEY,
    `PortalID` INT,
    `ModuleID` INT,
    `parentCategory` INT,
    `categoryName` VARCHAR(255),
    `dSource` VARCHAR(255)
);

-- displayCYTEREL and displayGPI are text "True"/"False" kept as bit values.
CREATE TRIGGER `CYTEREL_Resources_bi` BEFORE INSERT ON `CYTEREL_Resources`
FOR EACH ROW SET NEW.displayCYTEREL = to_bit(NEW.displayCYTEREL), NEW.displayGPI = to_bit(NEW.displayGPI);
CREATE TRIGGER `CYTEREL_Resources_bu` BEFORE UPDATE ON `CYTEREL_Resources`
FOR EACH ROW SET NEW.displayCYTEREL = to_bit(NEW.displayCYTEREL), NEW.displayGPI = to_bit(NEW.displayGPI);

DELIMITER ;;

-- Follow-up e-mail N is due for a packet not opted out whose e-mail N is still unset (NULL or
-- 0001-01-01), once the packet (N = 1) or e-mail N-1 has been sent.
CREATE PROCEDURE `_CYTEREL_requestpacket_GetEmailList1`()
SELECT p.* FROM CYTEREL_RequestPacket p
WHERE NOT IFNULL(p.optOut, 0) AND (p.email1Sent IS NULL OR p.email1Sent <= '0001-01-01') AND IFNULL(p.packetSent, 0);;

CREATE PROCEDURE `_CYTEREL_requestpacket_GetEmailList2`()
SELECT p.* FROM CYTEREL_RequestPacket p
WHERE NOT IFNULL(p.optOut, 0) AND (p.email2Sent IS NULL OR p.email2Sent <= '0001-01-01') AND p.email1Sent > '0001-01-01';;

CREATE PROCEDURE `_CYTEREL_requestpacket_GetEmailList3`()
SELECT p.* FROM CYTEREL_RequestPacket p
WHERE NOT IFNULL(p.optOut, 0) AND (p.email3Sent IS NULL OR p.email3Sent <= '0001-01-01') AND p.email2Sent > '0001-01-01';;

CREATE PROCEDURE `_CYTEREL_requestpacket_GetEmailList4`()
SELECT p.* FROM CYTEREL_RequestPacket p
WHERE NOT IFNULL(p.optOut, 0) AND (p.email4Sent IS NULL OR p.email4Sent <= '0001-01-01') AND p.email3Sent > '0001-01-01';;

-- Name matches a firstname, lastname or name containing it.
CREATE PROCEDURE `_CYTEREL_requestpacket_GetFiltered`(IN Status VARCHAR(255), IN State VARCHAR(255), IN Name VARCHAR(255), IN City VARCHAR(255), IN Email VARCHAR(255))
SELECT p.* FROM CYTEREL_RequestPacket p
WHERE (IFNULL(Status, '') = '' OR p.status = Status) AND (IFNULL(State, '') = '' OR p.state = State)
  AND (IFNULL(Name, '') = '' OR p.firstname LIKE CONCAT('%', Name, '%') OR p.lastname LIKE CONCAT('%', Name, '%') OR p.name LIKE CONCAT('%', Name, '%'))
  AND (IFNULL(City, '') = '' OR p.city = City) AND (IFNULL(Email, '') = '' OR p.email = Email);;

-- Packets of the source dated from StartDate through the whole day of EndDate.
CREATE PROCEDURE `_CYTEREL_requestpacket_getByFilter`(IN SourceID INT, IN StartDate DATETIME, IN EndDate DATETIME)
SELECT p.* FROM CYTEREL_RequestPacket p
WHERE (IFNULL(SourceID, -1) = -1 OR p.howdidyouhear = SourceID) AND (StartDate IS NULL OR p.adate >= StartDate)
  AND (EndDate IS NULL OR p.adate < DATE(EndDate) + INTERVAL 1 DAY);;

-- The display flags are text 'True'/'False'; SearchText is looked for in Title and Description.
CREATE PROCEDURE `_CYTEREL_Resources_GetCurrentResources`(IN CategoryID INT, IN DisplayCYTEREL VARCHAR(10), IN DisplayGPT VARCHAR(10), IN SearchText VARCHAR(255))
SELECT r.* FROM CYTEREL_Resources r
WHERE (IFNULL(CategoryID, -1) = -1 OR r.categoryID = CategoryID)
  AND (IFNULL(DisplayCYTEREL, '') = '' OR r.displayCYTEREL = to_bit(DisplayCYTEREL))
  AND (IFNULL(DisplayGPT, '') = '' OR r.displayGPI = to_bit(DisplayGPT))
  AND (IFNULL(SearchText, '') = '' OR r.Title LIKE CONCAT('%', SearchText, '%') OR r.Description LIKE CONCAT('%', SearchText, '%'));;

DELIMITER ;
