-- The tables of the CRM tickets screen, in the application's own schema crm.
-- Its connections search crm first, then pg_catalog (Web.config), so crm.to_date below serves the page's SQL.
DROP SCHEMA IF EXISTS crm CASCADE;
CREATE SCHEMA crm;
SET search_path = crm, pg_catalog;

-- PostgreSQL's own to_date drops the time of day; the page's filters compare CRMTICKETS.TSD_DATE with
-- to_date('dd/MM/yyyy hh24:mi:ss' text), which must keep it.
CREATE FUNCTION to_date(text, text) RETURNS timestamp
    AS 'SELECT pg_catalog.to_timestamp($1, $2)::timestamp' LANGUAGE sql STABLE;

CREATE TABLE CRMUSERS (
    US_CODE varchar(20) PRIMARY KEY,
    HO_CODE varchar(20) NOT NULL,
    US_NAME varchar(100) NOT NULL
);

-- The menus granted to each user in each module (CM: the CRM).
CREATE TABLE CRMUSERMENUS (
    US_CODE varchar(20) NOT NULL REFERENCES CRMUSERS,
    MODULE_CODE varchar(10) NOT NULL,
    CMENU_UNIQUEID varchar(50) NOT NULL,
    PRIMARY KEY (US_CODE, MODULE_CODE, CMENU_UNIQUEID)
);

CREATE TABLE CRMSTATUS (
    TSC_ID varchar(3) PRIMARY KEY,
    TSC_STATUS varchar(30) NOT NULL
);

CREATE TABLE CRMGROUPS (
    GRC_CODE varchar(10) PRIMARY KEY,
    GRC_DESC varchar(100) NOT NULL
);

CREATE TABLE CRMSUBGROUPS (
    SGC_CODE varchar(10) PRIMARY KEY,
    GRC_CODE varchar(10) NOT NULL REFERENCES CRMGROUPS,
    SGC_DESC varchar(100) NOT NULL
);

CREATE TABLE CRMTKTTYPES (
    PFC_CODE varchar(10) PRIMARY KEY,
    PFC_OPTION varchar(50) NOT NULL
);

CREATE TABLE CRMPRIORITY (
    CPC_CODE varchar(10) PRIMARY KEY,
    CPC_PRIORITY varchar(30) NOT NULL
);

CREATE TABLE CRMTICKETS (
    CT_SLNO serial PRIMARY KEY,
    TSD_DATE timestamp(0) NOT NULL DEFAULT now(),
    TSC_ID varchar(3) NOT NULL REFERENCES CRMSTATUS,
    TSC_SUBJECT varchar(500),
    GRC_CODE varchar(10) REFERENCES CRMGROUPS,
    SGC_CODE varchar(10) REFERENCES CRMSUBGROUPS,
    PFC_CODE varchar(10) REFERENCES CRMTKTTYPES,
    CPC_CODE varchar(10) REFERENCES CRMPRIORITY,
    CTC_NAME varchar(100),
    CTC_GENDER varchar(1),
    CTN_YEARAGE integer,
    CTN_MONTHAGE integer,
    CTN_DAYAGE integer,
    CTC_MOBILE varchar(20),
    PT_NO varchar(20),
    CTC_AGENTUSCODE varchar(20) REFERENCES CRMUSERS
);

-- In-patient admissions: the patient is admitted while DISCHARGE_DATE is empty.
CREATE TABLE IPADMISSIONS (
    IP_NO varchar(20) PRIMARY KEY,
    PT_NO varchar(20) NOT NULL,
    ADMIT_DATE timestamp(0) NOT NULL,
    DISCHARGE_DATE timestamp(0)
);

CREATE TABLE OPVISITS (
    VISIT_KEY varchar(20) PRIMARY KEY,
    PT_NO varchar(20) NOT NULL,
    VISIT_DATE timestamp(0) NOT NULL
);
