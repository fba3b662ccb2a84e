-- The tables that the pages read and write (PostgreSQL here; SQL Server in production).
CREATE TABLE IF NOT EXISTS basDep (depCode varchar(10) PRIMARY KEY, depName varchar(60) NOT NULL);
CREATE TABLE IF NOT EXISTS basAccKind (accKind varchar(10) PRIMARY KEY, accKindName varchar(60) NOT NULL);
-- 計畫：codCodeVer 為代碼版本(年度)，begDate/endDate 為有效期間
CREATE TABLE IF NOT EXISTS bcdPlan (
    codCodeVer int NOT NULL, subPlanCode varchar(20) NOT NULL, workPlanName varchar(100) NOT NULL, subPlanName varchar(100) NOT NULL,
    begDate date, endDate date, PRIMARY KEY (codCodeVer, subPlanCode));
-- 預算科項
CREATE TABLE IF NOT EXISTS bcdOutlay (
    codCodeVer int NOT NULL, subPlanCode varchar(20) NOT NULL, oulOutlayCode varchar(20) NOT NULL, oulOutlayName varchar(100) NOT NULL,
    PRIMARY KEY (codCodeVer, subPlanCode, oulOutlayCode));
-- 支付資料；acmNo 為 0 表示尚未開傳票
CREATE TABLE IF NOT EXISTS actPayVisa (
    acmYear int NOT NULL, acmNo int NOT NULL DEFAULT 0, acvNo int NOT NULL DEFAULT 0, acmNo1 int NOT NULL DEFAULT 0, acvNo1 int NOT NULL DEFAULT 0,
    acmNo2 int NOT NULL DEFAULT 0, acvNo2 int NOT NULL DEFAULT 0, acpPayYear int NOT NULL DEFAULT 0, acpPayNo int NOT NULL DEFAULT 0,
    acvSubNo int NOT NULL DEFAULT 0, acmWordNum varchar(20), acpGroupNo varchar(20), accKind varchar(10), workDep varchar(10), bgtDep varchar(10),
    trnEntryNo varchar(20), acvOutlayYear int, acvPlanCode varchar(20), acvOutlayCode varchar(20), acvMoney numeric(14, 2) NOT NULL DEFAULT 0,
    acvMemo varchar(200), acvWTranBNo varchar(20), acvWTranID varchar(20), acvWExchNo varchar(10));
-- 一期支出資料
CREATE TABLE IF NOT EXISTS actPayVisa1 (
    LIKE actPayVisa INCLUDING DEFAULTS, acpPayNo1 int NOT NULL DEFAULT 0, acvSubNo1 int NOT NULL DEFAULT 0,
    acvWTranID1 varchar(20), acvWExchNo1 varchar(10));
