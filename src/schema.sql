-- The database and the three tables that Form1 reads and writes.
CREATE DATABASE IF NOT EXISTS pelretia_rcu_db CHARACTER SET utf8mb4;
USE pelretia_rcu_db;

CREATE TABLE IF NOT EXISTS tbl_devmode_firmware_info (
    ID INT AUTO_INCREMENT PRIMARY KEY,
    UserName VARCHAR(64),
    UpTime DATETIME(3),
    FirmwareEnable INT,
    HostVersion VARCHAR(32),
    HostName VARCHAR(255),
    FirmwareVersion VARCHAR(32),
    FirmwareName VARCHAR(255),
    DevName VARCHAR(255),
    DevVersion VARCHAR(32)
);

CREATE TABLE IF NOT EXISTS tbl_firmware_upload_logs (
    ID INT AUTO_INCREMENT PRIMARY KEY,
    DateTime DATETIME(3),
    AppType VARCHAR(32),
    FilePath VARCHAR(255),
    FileName VARCHAR(255),
    Ver VARCHAR(32),
    MD5Val CHAR(32),
    Handler VARCHAR(64),
    Remark TEXT,
    PC_MAC VARCHAR(32),
    PC_NAME VARCHAR(64),
    IsValid INT,
    Luncher_Ver VARCHAR(32),
    HOTEL_ID INT,
    ROOM_TYPE_ID INT
);

CREATE TABLE IF NOT EXISTS tbl_model_file_data (
    MFD_ID INT AUTO_INCREMENT PRIMARY KEY,
    Available INT,
    Directory VARCHAR(255),
    XML_FileName VARCHAR(255),
    UploadDateTime DATETIME(3),
    Author VARCHAR(64),
    XLM_MD5 CHAR(32),
    Remark TEXT,
    Brand VARCHAR(255),
    ModelNo VARCHAR(255),
    ModelName VARCHAR(255),
    Description VARCHAR(255),
    Image VARCHAR(255),
    DAT_FileName VARCHAR(255),
    Version VARCHAR(32),
    DAT_MD5 CHAR(32),
    PartNumber VARCHAR(255)
);
