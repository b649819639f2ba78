-- Tables the add-in's queries use (MariaDB). No rows: licences are never created here.
CREATE TABLE IF NOT EXISTS WV_license (
    license_key VARCHAR(255) NOT NULL PRIMARY KEY,
    groupIdentity VARCHAR(100),
    alreadyUsed TINYINT(1) NOT NULL DEFAULT 0,
    emailAddress VARCHAR(255),
    currentVersion VARCHAR(50),
    expiryDate DATE NULL,
    department VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS WV_Config (
    emailAddress VARCHAR(255) NOT NULL PRIMARY KEY,
    `Client Name` VARCHAR(255),
    CustomClientVersion VARCHAR(50),
    custom_Info TEXT,
    custom_Asset TEXT,
    custom_Tabletools TEXT,
    custom_ShapeLayoutTools TEXT,
    custom_TextDataTools TEXT,
    custom_SlideTools TEXT,
    custom_AITools TEXT,
    custom_OtherTools TEXT,
    custom_Activation TEXT,
    Tab_Name VARCHAR(255),
    InfoImage TEXT
);

CREATE TABLE IF NOT EXISTS WV_CustomClient (
    `Client Name` VARCHAR(255) NOT NULL,
    Email VARCHAR(255),
    Version VARCHAR(50),
    VersionDescription TEXT,
    UpdateLink TEXT
);

CREATE TABLE IF NOT EXISTS WV_VersionNow (
    versionNumber VARCHAR(50) NOT NULL,
    versionDesc TEXT
);

CREATE TABLE IF NOT EXISTS WV_userInfo (
    email_address VARCHAR(255) NOT NULL PRIMARY KEY,
    first_name VARCHAR(255),
    middle_name VARCHAR(255),
    last_name VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS WV_INTERNAL_SlideDesc (
    JobID VARCHAR(100) NOT NULL,
    Ex_Slides VARCHAR(255),
    Ex_Type VARCHAR(100)
);
