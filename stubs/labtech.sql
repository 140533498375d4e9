-- Stand-in for the host's database: the tables and columns GalbeDex reads and writes, and a small sample.
CREATE TABLE `clients` (
  `ClientID` int(11) NOT NULL AUTO_INCREMENT,
  `Name` varchar(100) NOT NULL DEFAULT '',
  PRIMARY KEY (`ClientID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

CREATE TABLE `locations` (
  `LocationID` int(11) NOT NULL AUTO_INCREMENT,
  `ClientID` int(11) NOT NULL DEFAULT 0,
  `Name` varchar(100) NOT NULL DEFAULT '',
  PRIMARY KEY (`LocationID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

CREATE TABLE `computers` (
  `ComputerID` int(11) NOT NULL AUTO_INCREMENT,
  `Name` varchar(45) NOT NULL DEFAULT '',
  `ClientID` int(11) NOT NULL DEFAULT 0,
  `LocationID` int(11) NOT NULL DEFAULT 0,
  `OS` varchar(100) NOT NULL DEFAULT '',
  `LastContact` datetime DEFAULT NULL,
  PRIMARY KEY (`ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

CREATE TABLE `users` (
  `UserID` int(11) NOT NULL AUTO_INCREMENT,
  `Name` varchar(50) NOT NULL DEFAULT '',
  PRIMARY KEY (`UserID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- A user's rights: ComputerID 0 is a right on the whole client.
CREATE TABLE `usersec` (
  `UserID` int(11) NOT NULL,
  `ClientID` int(11) NOT NULL,
  `ComputerID` int(11) NOT NULL DEFAULT 0,
  PRIMARY KEY (`UserID`,`ClientID`,`ComputerID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

CREATE TABLE `userclasses` (
  `ClassID` int(11) NOT NULL AUTO_INCREMENT,
  `Name` varchar(50) NOT NULL DEFAULT '',
  `Permissions` varchar(255) DEFAULT NULL,
  PRIMARY KEY (`ClassID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- Which classes each user is in.
CREATE TABLE `userclassmembers` (
  `UserID` int(11) NOT NULL,
  `ClassID` int(11) NOT NULL,
  PRIMARY KEY (`UserID`,`ClassID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

CREATE TABLE `lt_scripts` (
  `ScriptId` int(11) NOT NULL AUTO_INCREMENT,
  `FolderId` int(11) DEFAULT NULL,
  `ScriptName` varchar(250) DEFAULT NULL,
  `ScriptNotes` text,
  `Permission` varchar(255) DEFAULT NULL,
  `EditPermission` varchar(255) DEFAULT NULL,
  `ComputerScript` tinyint(1) DEFAULT NULL,
  `LocationScript` tinyint(1) DEFAULT NULL,
  `MaintenanceScript` tinyint(1) DEFAULT NULL,
  `FunctionScript` tinyint(1) DEFAULT NULL,
  `LicenseData` mediumblob,
  `ScriptData` mediumblob,
  `ScriptVersion` int(11) DEFAULT NULL,
  `ScriptGuid` varchar(50) DEFAULT NULL,
  `ScriptFlags` int(11) DEFAULT NULL,
  `Parameters` text,
  `Last_User` varchar(50) DEFAULT NULL,
  `Last_Date` datetime DEFAULT NULL,
  PRIMARY KEY (`ScriptId`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

CREATE TABLE `scheduledscripts` (
  `ScheduleID` int(11) NOT NULL AUTO_INCREMENT,
  `ComputerID` int(11) NOT NULL DEFAULT 0,
  `ScriptID` int(11) NOT NULL DEFAULT 0,
  `NextRun` datetime DEFAULT NULL,
  `Interval` int(11) DEFAULT 0,
  `Repeat` tinyint(1) DEFAULT 0,
  `Priority` int(11) DEFAULT 0,
  `Parameters` text,
  `ScheduleType` int(11) DEFAULT 0,
  `EffectiveStartDate` date DEFAULT NULL,
  PRIMARY KEY (`ScheduleID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;

INSERT INTO `clients` (`ClientID`,`Name`) VALUES (1,'Harbor Dental'),(2,'Birch Legal'),(3,'Maple Farms');
INSERT INTO `locations` (`LocationID`,`ClientID`,`Name`) VALUES (1,1,'Main Office'),(2,1,'Clinic'),(3,2,'Head Office'),(4,3,'Barn Office');
INSERT INTO `computers` (`ComputerID`,`Name`,`ClientID`,`LocationID`,`OS`,`LastContact`) VALUES
  (1,'HD-WS01',1,1,'Microsoft Windows 10 Pro x64',NOW()),
  (2,'HD-SRV01',1,1,'Microsoft Windows Server 2019 Standard x64',NOW()),
  (3,'HD-MAC01',1,2,'Darwin 22.1.0 (macOS 13.0)',NOW()),
  (4,'HD-LNX01',1,2,'Linux Ubuntu 22.04',NOW()),
  (5,'BL-WS01',2,3,'Microsoft Windows 10 Enterprise x64',NOW()),
  (6,'BL-MAC01',2,3,'Darwin 21.6.0 (macOS 12.5)',NOW()),
  (7,'MF-WS01',3,4,'Microsoft Windows 10 Home x64',NOW()),
  (8,'MF-SRV01',3,4,'Microsoft Windows Server 2016 Essentials x64',NOW());
INSERT INTO `users` (`UserID`,`Name`) VALUES (1,'admin');
INSERT INTO `usersec` (`UserID`,`ClientID`,`ComputerID`) VALUES (1,1,0),(1,2,0),(1,3,0),(1,1,1),(1,1,2),(1,1,3),(1,1,4),(1,2,5),(1,2,6),(1,3,7),(1,3,8);
INSERT INTO `userclasses` (`ClassID`,`Name`,`Permissions`) VALUES (1,'Super Admin','0');
INSERT INTO `userclassmembers` (`UserID`,`ClassID`) VALUES (1,1);
