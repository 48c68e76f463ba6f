CREATE TABLE IF NOT EXISTS MemberActivateReNewSetting (
    SettingID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    SettingFor INT NOT NULL,
    Description VARCHAR(255),
    MemberExpireDateType INT NOT NULL DEFAULT 0,
    NumberOfExpireDate INT NOT NULL DEFAULT 0,
    IsAtEndOfMonthYear INT NOT NULL DEFAULT 0,
    IsDefaultSetting INT NOT NULL DEFAULT 0,
    UpdateStaffID INT,
    UpdateDate DATETIME
);
CREATE TABLE IF NOT EXISTS MemberActivateReNewSettingMemberGroup (
    SettingID INT NOT NULL,
    MemberGroupID INT NOT NULL
);
