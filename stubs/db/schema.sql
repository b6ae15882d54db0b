-- Stand-in for the DNN database on MariaDB (owner "dnn", object qualifier "dnn_"): the DNN tables
-- that the module's procedures and the stand-in DNN calls read, the module's table and procedures
-- ported from src/01.00.00.SqlDataProvider, and the stand-in DNN procedures.
CREATE DATABASE IF NOT EXISTS dnn CHARACTER SET utf8mb4;
USE dnn;

CREATE TABLE dnn_Portals (PortalID int PRIMARY KEY, PortalName varchar(128), HomeDirectory varchar(100) NOT NULL);
CREATE TABLE dnn_Users (UserID int PRIMARY KEY, Username varchar(100), DisplayName varchar(128));
CREATE TABLE dnn_Folders (FolderID int AUTO_INCREMENT PRIMARY KEY, PortalID int, FolderPath varchar(300) NOT NULL, UNIQUE (PortalID, FolderPath));
CREATE TABLE dnn_Files (FileId int AUTO_INCREMENT PRIMARY KEY, PortalId int, FileName varchar(246) NOT NULL, FolderID int NOT NULL, UNIQUE (FolderID, FileName));
CREATE TABLE dnn_Modules (ModuleID int PRIMARY KEY, TabID int, PortalID int, ModuleTitle varchar(256), FriendlyName varchar(128), FolderName varchar(128));
CREATE TABLE dnn_ModuleSettings (ModuleID int, SettingName varchar(50), SettingValue varchar(2000), PRIMARY KEY (ModuleID, SettingName));

CREATE TABLE dnn_GaldeNo_psSlideRotator (
  ItemId int AUTO_INCREMENT PRIMARY KEY,
  ModuleId int NOT NULL,
  FileURL varchar(500),
  Title varchar(500),
  AltText longtext,
  HTML longtext,
  `Order` int NOT NULL DEFAULT 0,
  LinkURL varchar(500),
  LinkType varchar(10),
  ContentType int NOT NULL DEFAULT 1,
  CreatedByUser int,
  CreatedDate datetime NOT NULL DEFAULT NOW(),
  ThumbFileURL varchar(500),
  ButtonFileURL varchar(500),
  ButtonOnFileURL varchar(500),
  ButtonHexColour varchar(20),
  ButtonOnHexColour varchar(20),
  ButtonTextHexColour varchar(20),
  ButtonTextOnHexColour varchar(20)
);

CREATE VIEW dnn_GaldeNo_vw_psSlideRotator AS
SELECT s.*, u.DisplayName AS CreatedByUserName,
  CONCAT(p.HomeDirectory, '/', fo.FolderPath, f.FileName) AS FilePath,
  CONCAT(tp.HomeDirectory, '/', tfo.FolderPath, t.FileName) AS ThumbFilePath
FROM dnn_GaldeNo_psSlideRotator s
LEFT JOIN dnn_Users u ON u.UserID = s.CreatedByUser
LEFT JOIN dnn_Files f ON s.FileURL LIKE 'FileID=%' AND f.FileId = CAST(SUBSTRING(s.FileURL, 8) AS SIGNED)
LEFT JOIN dnn_Folders fo ON fo.FolderID = f.FolderID
LEFT JOIN dnn_Portals p ON p.PortalID = f.PortalId
LEFT JOIN dnn_Files t ON s.ThumbFileURL LIKE 'FileID=%' AND t.FileId = CAST(SUBSTRING(s.ThumbFileURL, 8) AS SIGNED)
LEFT JOIN dnn_Folders tfo ON tfo.FolderID = t.FolderID
LEFT JOIN dnn_Portals tp ON tp.PortalID = t.PortalId;

DELIMITER //

CREATE PROCEDURE dnn_GaldeNo_GetpsSlideRotators(p_ModuleId int, p_ContentType int)
SELECT * FROM dnn_GaldeNo_vw_psSlideRotator
WHERE ModuleId = p_ModuleId AND (p_ContentType = 0 OR ContentType = p_ContentType)
ORDER BY `Order`, ItemId //

CREATE PROCEDURE dnn_GaldeNo_GetpsSlideRotator(p_ModuleId int, p_ItemId int)
SELECT * FROM dnn_GaldeNo_vw_psSlideRotator WHERE ModuleId = p_ModuleId AND ItemId = p_ItemId //

CREATE PROCEDURE dnn_GaldeNo_AddpsSlideRotator(p_ModuleId int, p_FileURL varchar(500), p_Title varchar(500), p_AltText longtext, p_HTML longtext, p_Order int, p_LinkURL varchar(500), p_LinkType varchar(10), p_ContentType int, p_UserId int, p_ThumbFileURL varchar(500), p_ButtonFileURL varchar(500), p_ButtonOnFileURL varchar(500), p_ButtonHexColour varchar(20), p_ButtonOnHexColour varchar(20), p_ButtonTextHexColour varchar(20), p_ButtonTextOnHexColour varchar(20))
BEGIN
  IF p_Order = 0 THEN
    SELECT IFNULL(MAX(`Order`), 0) + 1 INTO p_Order FROM dnn_GaldeNo_psSlideRotator WHERE ModuleId = p_ModuleId;
  END IF;
  INSERT INTO dnn_GaldeNo_psSlideRotator (ModuleId, FileURL, Title, AltText, HTML, `Order`, LinkURL, LinkType, ContentType, CreatedByUser, CreatedDate, ThumbFileURL, ButtonFileURL, ButtonOnFileURL, ButtonHexColour, ButtonOnHexColour, ButtonTextHexColour, ButtonTextOnHexColour)
  VALUES (p_ModuleId, p_FileURL, p_Title, p_AltText, p_HTML, p_Order, p_LinkURL, p_LinkType, p_ContentType, p_UserId, NOW(), p_ThumbFileURL, p_ButtonFileURL, p_ButtonOnFileURL, p_ButtonHexColour, p_ButtonOnHexColour, p_ButtonTextHexColour, p_ButtonTextOnHexColour);
END //

CREATE PROCEDURE dnn_GaldeNo_UpdatepsSlideRotator(p_ModuleId int, p_ItemId int, p_FileURL varchar(500), p_Title varchar(500), p_AltText longtext, p_HTML longtext, p_Order int, p_LinkURL varchar(500), p_LinkType varchar(10), p_ContentType int, p_UserId int, p_ThumbFileURL varchar(500), p_ButtonFileURL varchar(500), p_ButtonOnFileURL varchar(500), p_ButtonHexColour varchar(20), p_ButtonOnHexColour varchar(20), p_ButtonTextHexColour varchar(20), p_ButtonTextOnHexColour varchar(20))
UPDATE dnn_GaldeNo_psSlideRotator
SET FileURL = p_FileURL, Title = p_Title, AltText = p_AltText, HTML = p_HTML, `Order` = p_Order,
  LinkURL = p_LinkURL, LinkType = p_LinkType, ContentType = p_ContentType,
  CreatedByUser = p_UserId, CreatedDate = NOW(),
  ThumbFileURL = p_ThumbFileURL, ButtonFileURL = p_ButtonFileURL, ButtonOnFileURL = p_ButtonOnFileURL,
  ButtonHexColour = p_ButtonHexColour, ButtonOnHexColour = p_ButtonOnHexColour,
  ButtonTextHexColour = p_ButtonTextHexColour, ButtonTextOnHexColour = p_ButtonTextOnHexColour
WHERE ModuleId = p_ModuleId AND ItemId = p_ItemId //

CREATE PROCEDURE dnn_GaldeNo_DeletepsSlideRotator(p_ModuleId int, p_ItemId int)
DELETE FROM dnn_GaldeNo_psSlideRotator WHERE ModuleId = p_ModuleId AND ItemId = p_ItemId //

-- Stand-in DNN procedures
CREATE PROCEDURE dnn_GetModuleByDefinition(p_PortalId int, p_FriendlyName varchar(128))
SELECT * FROM dnn_Modules WHERE PortalID = p_PortalId AND FriendlyName = p_FriendlyName ORDER BY ModuleID LIMIT 1 //

CREATE PROCEDURE dnn_GetModuleSettings(p_ModuleId int)
SELECT SettingName, SettingValue FROM dnn_ModuleSettings WHERE ModuleID = p_ModuleId //

CREATE PROCEDURE dnn_GetTabModules(p_TabId int)
SELECT * FROM dnn_Modules WHERE TabID = p_TabId ORDER BY ModuleID //

CREATE PROCEDURE dnn_GetFileById(p_FileId int, p_PortalId int)
SELECT f.FileName, fo.FolderPath AS Folder
FROM dnn_Files f JOIN dnn_Folders fo ON fo.FolderID = f.FolderID
WHERE f.FileId = p_FileId AND f.PortalId = p_PortalId //

DELIMITER ;
