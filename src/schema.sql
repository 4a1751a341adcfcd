-- The tables and columns that the module's SQL and its login and reason forms use (MariaDB).
CREATE TABLE IF NOT EXISTS StaffRole (
    StaffRoleID INT NOT NULL PRIMARY KEY,
    StaffRoleName VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS Staffs (
    StaffID INT NOT NULL PRIMARY KEY,
    StaffRoleID INT NOT NULL,
    StaffCode VARCHAR(50) NOT NULL DEFAULT '',
    StaffPassword VARCHAR(100) NOT NULL DEFAULT '',
    StaffFirstName VARCHAR(100) NOT NULL DEFAULT '',
    StaffLastName VARCHAR(100) NOT NULL DEFAULT '',
    LangID INT NOT NULL DEFAULT 1,
    Deleted TINYINT NOT NULL DEFAULT 0,
    Activated TINYINT NOT NULL DEFAULT 1
);

CREATE TABLE IF NOT EXISTS PermissionItem (
    PermissionItemID INT NOT NULL PRIMARY KEY,
    PermissionItemParam VARCHAR(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS StaffPermission (
    StaffRoleID INT NOT NULL,
    PermissionItemID INT NOT NULL,
    PRIMARY KEY (StaffRoleID, PermissionItemID)
);

-- The shops (ProductLevelID) that a role may use, for program property 90 = 2.
CREATE TABLE IF NOT EXISTS StaffAccess (
    StaffRoleID INT NOT NULL,
    ProductLevelID INT NOT NULL,
    PRIMARY KEY (StaffRoleID, ProductLevelID)
);

-- The shops that a staff member is assigned to, for program property 90 = 1.
CREATE TABLE IF NOT EXISTS StaffShopData (
    StaffID INT NOT NULL,
    ProductLevelID INT NOT NULL,
    PRIMARY KEY (StaffID, ProductLevelID)
);

CREATE TABLE IF NOT EXISTS ReasonText (
    ReasonID INT NOT NULL PRIMARY KEY,
    ReasonTextGroupID INT NOT NULL,
    ReasonText VARCHAR(200),
    Ordering INT NOT NULL DEFAULT 0
);
