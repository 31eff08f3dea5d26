-- Sample data for the tickets screen: two users (ADMIN with all three CRM menus, AGENT1 without All Tickets),
-- tickets of each status, dated from now when loaded.
SET search_path = crm, pg_catalog;

INSERT INTO CRMUSERS VALUES ('ADMIN', 'HO1', 'Anita Rao'), ('AGENT1', 'HO1', 'Suresh Menon');
INSERT INTO CRMUSERMENUS VALUES
    ('ADMIN', 'CM', 'CRM_MYTICKETS'), ('ADMIN', 'CM', 'CRM_ALLTICKETS'), ('ADMIN', 'CM', 'CRM_NEWTICKETS'),
    ('AGENT1', 'CM', 'CRM_MYTICKETS'), ('AGENT1', 'CM', 'CRM_NEWTICKETS');

INSERT INTO CRMSTATUS VALUES ('OPN', 'OPEN'), ('PDG', 'PENDING'), ('RLD', 'RESOLVED');
INSERT INTO CRMGROUPS VALUES ('BIL', 'BILLING'), ('CLN', 'CLINICAL');
INSERT INTO CRMSUBGROUPS VALUES ('REF', 'BIL', 'REFUND'), ('INS', 'BIL', 'INSURANCE'), ('APT', 'CLN', 'APPOINTMENT');
INSERT INTO CRMTKTTYPES VALUES ('CMP', 'COMPLAINT'), ('ENQ', 'ENQUIRY');
INSERT INTO CRMPRIORITY VALUES ('H', 'HIGH'), ('N', 'NORMAL');

INSERT INTO IPADMISSIONS VALUES ('IP1001', 'PT1001', now() - interval '3 days', NULL),
    ('IP0907', 'PT1002', now() - interval '90 days', now() - interval '80 days');
INSERT INTO OPVISITS VALUES ('OPV2001', 'PT1002', now() - interval '2 days');

INSERT INTO CRMTICKETS (TSD_DATE, TSC_ID, TSC_SUBJECT, GRC_CODE, SGC_CODE, PFC_CODE, CPC_CODE, CTC_NAME, CTC_GENDER,
                        CTN_YEARAGE, CTN_MONTHAGE, CTN_DAYAGE, CTC_MOBILE, PT_NO, CTC_AGENTUSCODE) VALUES
    (now() - interval '5 minutes', 'OPN', 'refund not received for cancelled scan', 'BIL', 'REF', 'CMP', 'H',
     'ravi kumar', 'M', 45, 2, 0, '9847012345', 'PT1001', 'AGENT1'),
    (now() - interval '3 hours', 'PDG', 'insurance approval for surgery', 'BIL', 'INS', 'ENQ', 'N',
     'meera nair', 'F', 32, 0, 0, '9847054321', 'PT1002', 'ADMIN'),
    (now() - interval '10 days', 'RLD', 'appointment moved without notice', 'CLN', 'APT', 'CMP', 'N',
     'joseph thomas', 'M', 0, 8, 12, '9847098765', NULL, 'AGENT1'),
    (now() - interval '20 days', 'OPN', 'wrong name on the discharge bill', 'BIL', NULL, 'CMP', 'H',
     'lakshmi pillai', 'F', 60, 0, 0, '9847011111', 'PT1003', NULL),
    (now() - interval '4 months', 'RLD', 'old ticket outside the default dates', 'CLN', 'APT', 'ENQ', 'N',
     'old caller', 'M', 50, 0, 0, '9847000000', NULL, 'ADMIN');
