-- Stand-in for the CMS's own tables that the module's procedures read (only the columns the code
-- reads), and the SQL Server built-in that the given SQL calls. Loaded by stubs/setup.

CREATE TABLE `Users` (
    `UserID` INT AUTO_INCREMENT PRIMARY KEY,
    `Username` VARCHAR(255),
    `Firstname` VARCHAR(255),
    `Lastname` VARCHAR(255),
    `IsSuperUser` BOOLEAN,
    `AffiliateID` INT,
    `Email` VARCHAR(255),
    `DisplayName` VARCHAR(255),
    `UpdatePassword` BOOLEAN,
    `LastIPAddress` VARCHAR(255),
    `IsDeleted` BOOLEAN,
    `CreatedByUserID` INT,
    `CreatedOnDate` DATETIME,
    `LastModifiedByUserID` INT,
    `LastModifiedOnDate` DATETIME,
    `PasswordResetToken` CHAR(36),
    `PasswordResetExpiration` DATETIME,
    `LoweredEmail` VARCHAR(255)
);

CREATE TABLE `Modules` (
    `ModuleID` INT AUTO_INCREMENT PRIMARY KEY,
    `ModuleDefID` INT,
    `ModuleTitle` VARCHAR(255),
    `PortalID` INT
);

-- SQL Server's LEN: the length without trailing blanks, NULL for NULL.
CREATE FUNCTION `len`(s TEXT) RETURNS INT DETERMINISTIC RETURN CHAR_LENGTH(RTRIM(s));
