-- The loans schema that the DAL's stored procedures read, in PostgreSQL's dialect. Each procedure
-- is a function of the same name; the SQL Server stand-in calls it with the parameters in order.

CREATE TABLE LON_tDocumentType (DocCode int PRIMARY KEY, DocName varchar(100));
CREATE TABLE LON_tDocumentType_H (DocCode int, DocName varchar(100), ModifiedBy varchar(20));
CREATE TABLE LON_tInsHead_H (InsCode int, InsName varchar(100), ModifiedBy varchar(20));
CREATE TABLE SAM_tSplRateMst (SplRateID int PRIMARY KEY, Rate numeric(9, 4));
CREATE TABLE SAM_tSplRateMst_H (SplRateID int, Rate numeric(9, 4), ModifiedBy varchar(20));
CREATE TABLE LON_tSecDetl_H (SecID int, SecValue numeric(18, 2), ModifiedBy varchar(20));
CREATE TABLE LON_tLonDocDetl (BrID varchar(10), PrdID varchar(10), AcctID varchar(20), DocCode int, DocName varchar(100));
CREATE TABLE DEP_tDepJointHldrDetl (BrID varchar(10), PrdID varchar(10), AcctID varchar(20), HolderName varchar(100));
CREATE TABLE GEN_tBranch (BrID varchar(10) PRIMARY KEY, BrName varchar(100));
CREATE TABLE RptW_tReport (RptID int PRIMARY KEY, RptName varchar(100));
-- Bulk-upload tables: SqlBulkCopy matches these column names case-sensitively, so they are quoted.
CREATE TABLE Lon_tBulkUpld ("Consumercode" varchar(50), "Branch" varchar(10), "Name" varchar(100),
    "Amt" numeric(18, 2), "FileName" varchar(260), "Purpose" varchar(50), "ValueDt" date);
CREATE TABLE Lon_tSQFA ("Branch" varchar(10), "Amt" numeric(18, 2), "FileName" varchar(260),
    "Purpose" varchar(50), "Status" char(1), "ValueDt" date);

CREATE FUNCTION LON_sDocType_HLvl() RETURNS TABLE (doccode int) LANGUAGE sql AS
    'SELECT max(t.DocCode) FROM LON_tDocumentType t';
CREATE FUNCTION LON_sDocType_H_SEL(p_PkID int) RETURNS SETOF LON_tDocumentType_H LANGUAGE sql AS
    'SELECT * FROM LON_tDocumentType_H h WHERE h.DocCode = p_PkID';
CREATE FUNCTION LON_sInspecMst_H_SEL(p_PkID int) RETURNS SETOF LON_tInsHead_H LANGUAGE sql AS
    'SELECT * FROM LON_tInsHead_H h WHERE h.InsCode = p_PkID';
CREATE FUNCTION LON_sSplRateMst_HLvl() RETURNS TABLE (splrateid int) LANGUAGE sql AS
    'SELECT max(t.SplRateID) FROM SAM_tSplRateMst t';
CREATE FUNCTION LON_sRateMst_H_SEL(p_PkID int) RETURNS SETOF SAM_tSplRateMst_H LANGUAGE sql AS
    'SELECT * FROM SAM_tSplRateMst_H h WHERE h.SplRateID = p_PkID';
CREATE FUNCTION LON_sSecDetl_H_GetHst(p_PkID int) RETURNS SETOF LON_tSecDetl_H LANGUAGE sql AS
    'SELECT * FROM LON_tSecDetl_H h WHERE h.SecID = p_PkID';
CREATE FUNCTION HO_sViewAOD(p_BrID text, p_PrdID text, p_AcctID text) RETURNS SETOF LON_tLonDocDetl LANGUAGE sql AS
    'SELECT * FROM LON_tLonDocDetl d WHERE d.BrID = p_BrID AND d.PrdID = p_PrdID AND d.AcctID = p_AcctID';
CREATE FUNCTION DEP_sselAuthRecords(p_BrID text, p_PrdID text, p_AcctID text) RETURNS SETOF DEP_tDepJointHldrDetl LANGUAGE sql AS
    'SELECT * FROM DEP_tDepJointHldrDetl j WHERE j.BrID = p_BrID AND j.PrdID = p_PrdID AND j.AcctID = p_AcctID';
CREATE FUNCTION sSelBrName(p_BrID text) RETURNS TABLE (BrName varchar) LANGUAGE sql AS
    'SELECT b.BrName FROM GEN_tBranch b WHERE b.BrID = p_BrID';
CREATE FUNCTION RptW_sReportAllDetails() RETURNS SETOF RptW_tReport LANGUAGE sql AS
    'SELECT * FROM RptW_tReport ORDER BY RptID';
