CREATE TABLE IF NOT EXISTS Languages (
    LangID INT NOT NULL PRIMARY KEY,
    CultureString VARCHAR(20) NOT NULL
);
INSERT IGNORE INTO Languages (LangID, CultureString) VALUES (1, 'en-US'), (2, 'th-TH');

CREATE TABLE IF NOT EXISTS ProductLevel (
    ProductLevelID INT NOT NULL PRIMARY KEY,
    ProductLevelName VARCHAR(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS StaffRoleAccessProductLevel (
    StaffRoleID INT NOT NULL,
    ProductLevelID INT NOT NULL,
    PRIMARY KEY (StaffRoleID, ProductLevelID)
);

CREATE TABLE IF NOT EXISTS VoucherType (
    VoucherTypeID INT NOT NULL PRIMARY KEY,
    VoucherTypeName VARCHAR(100) NOT NULL,
    IsBuzzeBee TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS BuzzeBeeRedeem (
    RedeemID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    ShopID INT NOT NULL,
    VoucherTypeID INT NOT NULL,
    RedeemCode VARCHAR(50) NOT NULL,
    ReceiptNumber VARCHAR(50) NOT NULL,
    RedeemDateTime DATETIME NOT NULL,
    KEY (RedeemDateTime)
);
