-- The tables of the database that the code expects (db-contract Part B), for MariaDB.
-- Loaded first by scripts/start.sh; the procedures (db/procs_*.sql) and first rows (db/seed.sql) follow.

-- E1: users, audit, alerts, watches, favourites, forum, release notes
-- USER_TYPE 'A' administrator; USER_ACTIVE 'Y'/'N'; USER_PASSWORD as Encryption.EncodeEncryption gives it;
-- FORWARD_USER_ID holds the USER_CODE that an out-of-office user hands work to.
CREATE TABLE MMUSER (
  USER_ID int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  USER_CODE varchar(50) NOT NULL, USER_NAME varchar(100), DEPARTMENT varchar(100), USER_PASSWORD varchar(255),
  USER_ACTIVE varchar(1), CREATE_DATE datetime, CREATE_BY int, USER_TYPE varchar(1), EMAIL varchar(255),
  LAST_LOGIN datetime, MMVIEW varchar(4000), FORWARD_USER_ID varchar(50), FORWARD_DESC longtext,
  KEY (USER_CODE)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMAUDIT (
  USER_ID int, DATETIME datetime, AUDIT_TYPE varchar(10), ITEM_REF varchar(255), DESCRIPTION longtext,
  REC_ID varchar(50), TIMEPERIOD varchar(50), VERSION varchar(50), EVENT varchar(10),
  KEY (DATETIME)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- ALERT_TYPE: D/N/T watched document/node/table, R/A/C review/approve/comments, P node links, S node status,
-- I table changes, O/Q/E data items (ALERT_REF 'table^id^period'), X SMTP settings (ALERT_REF 'SMTP1'/'SMTP2').
CREATE TABLE MMALERTS (
  REFNUMBER int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  USER_ID int, ALERT_TYPE varchar(10), ALERT_REF varchar(255), ALERT_DESC varchar(4000),
  CREATE_DATE datetime, VERSION varchar(255),
  KEY (USER_ID, ALERT_TYPE), KEY (ALERT_REF)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- WATCH_TYPE 'D' document, 'N' node, 'T' table; STATUS_TO_SEND 'V' every version, 'A' approved only.
CREATE TABLE MMWATCHES (
  USER_ID int NOT NULL, WATCH_TYPE varchar(1) NOT NULL, ITEM_NO int NOT NULL,
  STATUS_TO_SEND varchar(10), SEND_TYPE varchar(10), EXTERNAL_EMAIL varchar(255),
  PRIMARY KEY (USER_ID, WATCH_TYPE, ITEM_NO), KEY (WATCH_TYPE, ITEM_NO)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMFAVORITES (
  USER_ID int NOT NULL, NODE_NUM int NOT NULL, PRIMARY KEY (USER_ID, NODE_NUM)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- Threaded comments on an article: ROOT is the ID of the thread's first message.
CREATE TABLE MMFORUM (
  ID int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  PARENTID int, ARTICLEID int, TITLE varchar(255), USERID int, DESCRIPTION longtext,
  INDENT int, COMMENTTYPE int, ROOT int,
  KEY (ARTICLEID, ROOT)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMRELEASE (
  RELEASE_NO varchar(50), USERID varchar(50), KEY (RELEASE_NO, USERID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- end E1

-- E2: nodes, node types, node structure, node classes, grants
CREATE TABLE MMNODES (
  NODE_NUM int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  NODE_DESC varchar(255), NODE_TYPE varchar(20), NODE_STATUS varchar(1), SYNOPSIS varchar(4000),
  CREATE_DATE datetime, CREATE_BY int, OWNED_BY int, ICON longblob, ICON_TYPE varchar(100),
  KEY (OWNED_BY)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMNODETYPE (
  TYPE_CODE varchar(20) NOT NULL PRIMARY KEY, TYPE_DESC varchar(100), TYPE_CLASS varchar(50),
  ACTIVE varchar(1), CREATE_DATE datetime, CREATED_BY varchar(50)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- One row per direction of a link: (a,b,'P') a is parent of b, (b,a,'C') its partner, 'S' both ways.
CREATE TABLE MMNODESTRUCTURE (
  NODE_FROM int NOT NULL, NODE_TO int NOT NULL, LINK_TYPE varchar(1) NOT NULL,
  CREATE_DATE datetime, CREATED_BY int,
  PRIMARY KEY (NODE_FROM, NODE_TO, LINK_TYPE), KEY (NODE_TO)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- Status reports of a node, one per status date (Nodes/NodeStatusReporting); VIEWED is set by the service.
CREATE TABLE MMNODESTATUS (
  NODE_NUM int NOT NULL, STATUS_DATE datetime NOT NULL, STATUS longtext, STATUS_BY int,
  ACTION varchar(1), CREATE_DATE datetime, VIEWED varchar(1) NOT NULL DEFAULT 'N',
  PRIMARY KEY (NODE_NUM, STATUS_DATE)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMNODECLASS (
  NODE_NUM int NOT NULL, DOC_CLASS varchar(20) NOT NULL, REF_FMT varchar(255),
  CREATE_DATE datetime, CREATED_BY varchar(50), TEMPLATE_NAME varchar(255), TEMPLATE longblob,
  PRIMARY KEY (NODE_NUM, DOC_CLASS)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- GRANT_SET 'U' user (GRANT_CODE = USER_CODE), 'D' department, 'A,U'/'A,D' everyone (GRANT_CODE 'ALL');
-- GRANT_TYPE 'N' node, 'D' document, 'T' table; GRANT_LEVEL 'A','S','V','D' (no access); GRANT_DOWN 'Y'/'N'.
CREATE TABLE MMGRANTS (
  GRANT_SET varchar(10) NOT NULL, GRANT_CODE varchar(100) NOT NULL, GRANT_TYPE varchar(1) NOT NULL,
  GRANT_REF varchar(50) NOT NULL, GRANT_LEVEL varchar(1), GRANT_DOWN varchar(1), CREATED_BY varchar(50),
  PRIMARY KEY (GRANT_SET, GRANT_CODE, GRANT_TYPE, GRANT_REF), KEY (GRANT_TYPE, GRANT_REF)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- end E2

-- E3: documents, document classes, blobs, text, history, reviews
CREATE TABLE MMDOCUMENT (
  DOC_NO int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DOC_REF varchar(100), DOC_DESC varchar(255), DOC_TYPE int, DOC_CLASS varchar(20),
  CREATE_DATE datetime, CREATED_BY varchar(50),
  DOC_STATUS varchar(1), OLD_DOC_STATUS varchar(1), DOC_STATUS_BY varchar(50), DOC_DATETIME datetime,
  NODE_NUM int, VERSION varchar(50), SYNOPSIS longtext,
  SUBMISSION_URL varchar(500), SUBMISSION_DATE datetime, SUBMISSION_BY varchar(50),
  SERVICE_DONE datetime, DOCPROCESSED varchar(1), DOC_SIZE varchar(50), STORE_SIZE varchar(50),
  TABLENO int, ID varchar(50), TIMEPERIOD varchar(50),
  KEY (NODE_NUM), KEY (TABLENO)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMDOCCLASS (
  DOC_CLASS varchar(20) NOT NULL PRIMARY KEY, CLASS_DESC varchar(100), CLASS_ACTIVE varchar(1),
  CREATE_DATE datetime, CREATED_BY varchar(50), DOC_TYPE varchar(10)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMDOCBLOB (DOC_NO int NOT NULL PRIMARY KEY, DOC_BLOB longblob) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMDOCTEXT (DOC_NO int NOT NULL PRIMARY KEY, DOC_TEXT longtext) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMDOCHIST (
  DOC_NO int NOT NULL, VERSION varchar(50), DOC_REF varchar(100), DOC_DESC varchar(255), DOC_TYPE int,
  SYNOPSIS longtext, CREATE_DATE datetime, CREATED_BY varchar(50),
  SUBMISSION_URL varchar(500), SUBMISSION_DATE datetime, SUBMISSION_BY varchar(50), NODE_NUM int, DOC_BLOB longblob,
  KEY (DOC_NO, VERSION)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMDOCREVIEW (
  DOC_NO int NOT NULL, USER_ID int NOT NULL, REVIEW varchar(1), APPROVE varchar(1), VERSION varchar(50),
  ADDED_DATE datetime, STATUS varchar(1), NEXT_ACTION varchar(1), ACTION_DATE datetime, RESPONSE_DATE datetime,
  SERVICE_DONE datetime, DOC_BLOB longblob, BLOB_NAME varchar(255), BLOB_DATE datetime,
  PRIMARY KEY (DOC_NO, USER_ID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
CREATE TABLE MMDOCREVIEWCOMMENT (
  DOC_NO int NOT NULL, USER_ID int NOT NULL, VERSION varchar(50) NOT NULL DEFAULT '', COMMENTNO int NOT NULL,
  TYPE varchar(2), PAGE_SECTION varchar(255), COMMENT longtext, STATUS varchar(2),
  STATUS_DATE datetime, STATUS_BY varchar(50), STATUS_RESPONSE longtext,
  PRIMARY KEY (DOC_NO, USER_ID, VERSION, COMMENTNO)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- end E3

-- E4: data tables, columns, layouts, table document classes, table data
CREATE TABLE MMTABLEDEF (
  TABLENO int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  TABLE_NAME varchar(255) NULL,
  SYNOPSIS longtext NULL,
  MULTI_REC varchar(1) NULL,
  SHARABLE varchar(1) NULL,
  NODE_NO int NULL,
  EDIT_TYPE int NULL,
  DATA_CONNECT_TYPE varchar(1) NULL,
  DATA_CONNECT_PARAM longtext NULL,
  DATA_CONNECT_SELECT longtext NULL,
  DATA_CONNECT_REFRESH_TIME int NULL,
  DATA_CONNECT_LAST_REFRESH datetime NULL,
  DATA_CONNECT_REFRESH_TYPE int NULL,
  TIME_PERIOD varchar(1) NULL,
  TIME_PERIOD_YEAR_START int NULL,
  ACTIVE varchar(1) NULL,
  CREATE_DATE datetime NULL,
  CREATED_BY int NULL,
  TABLE_OWNER int NULL,
  DEFAULT_REVIEW int NULL,
  SERVICE_DONE datetime NULL,
  RECALC_NEEDED varchar(1) NULL,
  KEY IX_MMTABLEDEF_NODE (NODE_NO),
  KEY IX_MMTABLEDEF_OWNER (TABLE_OWNER)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- COLUMN_NAME is the MMDATA column that holds the values; COLUMN_DESC/COLUMN_LABEL are what users see.
CREATE TABLE MMCOLUMNDEF (
  TABLENO int NOT NULL,
  COLUMN_NAME varchar(50) NOT NULL,
  COLUMN_DESC varchar(255) NULL,
  COLUMN_LABEL varchar(255) NULL,
  COLUMN_MAXLEN int NULL,
  COLUMN_CALC longtext NULL,
  META_NAME varchar(255) NULL,
  META_DESC varchar(255) NULL,
  META_GROUP int NULL,
  META_SPREADABLE varchar(1) NULL,
  META_LINK_UP varchar(255) NULL,
  META_LINK_UP_ID varchar(50) NULL,
  META_LINK_DOWN varchar(255) NULL,
  META_LINK_DOWN_ID varchar(50) NULL,
  VALID_FORMAT varchar(255) NULL,
  VALIDATION_LIST longtext NULL,
  LINK_COLUMN varchar(255) NULL,
  VALID_TABLE int NULL,
  VALID_COLUMN varchar(500) NULL,
  VALID_DISPLAY varchar(500) NULL,
  SHOW_TYPE int NULL,
  SHOW_X varchar(50) NULL,
  COLUMN_MANDATORY varchar(1) NULL,
  COLUMN_FILTER varchar(1) NULL,
  COLUMN_LIST varchar(1) NULL,
  DEFAULT_REVIEW int NULL,
  TABLE_OWNER int NULL,
  PRIMARY KEY (TABLENO, COLUMN_NAME),
  KEY IX_MMCOLUMNDEF_META (META_NAME)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE MMTABLELAYOUT (
  TABLENO int NOT NULL,
  COLUMN_NAME varchar(50) NOT NULL,
  GROUP_NAME varchar(255) NULL,
  GROUP_ORDER int NULL,
  PROMPT_ORDER int NULL,
  PRIMARY KEY (TABLENO, COLUMN_NAME)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE MMTABLEDOCCLASS (
  TABLENO int NOT NULL,
  DOC_CLASS varchar(50) NOT NULL,
  CLASS_DESC varchar(255) NULL,
  CLASS_ACTIVE varchar(1) NULL,
  DOC_TYPE varchar(50) NULL,
  CREATED_BY int NULL,
  CREATE_DATE datetime NULL,
  PRIMARY KEY (TABLENO, DOC_CLASS)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- One row per data-sheet record: TABLENO + ID + TIMEPERIOD; the other columns are slots that MMCOLUMNDEF names.
CREATE TABLE MMDATA (
  TABLENO int NOT NULL,
  TIMEPERIOD varchar(50) NULL,
  ID varchar(255) NULL,
  NAME varchar(255) NULL,
  ADDRESS1 varchar(255) NULL,
  ADDRESS2 varchar(255) NULL,
  ADDRESS3 varchar(255) NULL,
  ADDRESS4 varchar(255) NULL,
  ADDRESS5 varchar(255) NULL,
  COUNTRY1 varchar(100) NULL,
  COUNTRY2 varchar(100) NULL,
  COUNTRY3 varchar(100) NULL,
  URL1 varchar(500) NULL,
  URL2 varchar(500) NULL,
  URL3 varchar(500) NULL,
  URL4 varchar(500) NULL,
  EMAIL1 varchar(255) NULL,
  EMAIL2 varchar(255) NULL,
  EMAIL3 varchar(255) NULL,
  EMAIL4 varchar(255) NULL,
  FAX1 varchar(50) NULL,
  FAX2 varchar(50) NULL,
  PHONE1 varchar(50) NULL,
  PHONE2 varchar(50) NULL,
  PHONE3 varchar(50) NULL,
  PHONE4 varchar(50) NULL,
  PHONE5 varchar(50) NULL,
  MOBILE1 varchar(50) NULL,
  MOBILE2 varchar(50) NULL,
  VERSION1 varchar(50) NULL,
  VERSION2 varchar(50) NULL,
  VERSION3 varchar(50) NULL,
  VERSION4 varchar(50) NULL,
  VERSION5 varchar(50) NULL,
  STATUS1 varchar(255) NULL,
  STATUS2 varchar(255) NULL,
  STATUS3 varchar(255) NULL,
  STATUS4 varchar(255) NULL,
  STATUS5 varchar(255) NULL,
  NOTES1 longtext NULL,
  NOTES2 longtext NULL,
  NOTES3 longtext NULL,
  NOTES4 longtext NULL,
  NOTES5 longtext NULL,
  VALUE1 decimal(18,2) NULL,
  VALUE2 decimal(18,2) NULL,
  VALUE3 decimal(18,2) NULL,
  VALUE4 decimal(18,2) NULL,
  VALUE5 decimal(18,2) NULL,
  VALUE6 decimal(18,2) NULL,
  VALUE7 decimal(18,2) NULL,
  VALUE8 decimal(18,2) NULL,
  VALUE9 decimal(18,2) NULL,
  VALUE10 decimal(18,2) NULL,
  VALUE11 decimal(18,2) NULL,
  VALUE12 decimal(18,2) NULL,
  VALUE13 decimal(18,2) NULL,
  VALUE14 decimal(18,2) NULL,
  VALUE15 decimal(18,2) NULL,
  VALUE16 decimal(18,2) NULL,
  VALUE17 decimal(18,2) NULL,
  VALUE18 decimal(18,2) NULL,
  VALUE19 decimal(18,2) NULL,
  VALUE20 decimal(18,2) NULL,
  USER_ID1 int NULL,
  USER_ID2 int NULL,
  USER_ID3 int NULL,
  USER_ID4 int NULL,
  USER_ID5 int NULL,
  USER_ID6 int NULL,
  USER_ID7 int NULL,
  USER_ID8 int NULL,
  USER_ID9 int NULL,
  USER_ID10 int NULL,
  REF1 int NULL,
  REF2 int NULL,
  REF3 int NULL,
  REF4 int NULL,
  REF5 int NULL,
  DATE1 datetime NULL,
  DATE2 datetime NULL,
  DATE3 datetime NULL,
  DATE4 datetime NULL,
  DATE5 datetime NULL,
  DATE6 datetime NULL,
  DATE7 datetime NULL,
  DATE8 datetime NULL,
  DATE9 datetime NULL,
  DATE10 datetime NULL,
  TIME1 datetime NULL,
  TIME2 datetime NULL,
  TIME3 datetime NULL,
  TIME4 datetime NULL,
  TIME5 datetime NULL,
  NODE_NO int NULL,
  FLAGS1 longtext NULL,
  FLAGS2 longtext NULL,
  FLAGS3 longtext NULL,
  FLAGS4 longtext NULL,
  FLAGS5 longtext NULL,
  FLAGS6 longtext NULL,
  FLAGS7 longtext NULL,
  FLAGS8 longtext NULL,
  FLAGS9 longtext NULL,
  FLAGS10 longtext NULL,
  LINE_NO int NULL,
  ASSIGNED_USER_ID varchar(50) NULL,
  VISIT_FREQ_DAYS int NULL,
  NEXT_VISIT_DATE datetime NULL,
  DONE_MARKER longtext NULL,
  SCHEDULED_START datetime NULL,
  SCHEDULED_FINISH datetime NULL,
  KEY IX_MMDATA_ROW (TABLENO, ID, TIMEPERIOD),
  KEY IX_MMDATA_NODE (NODE_NO)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
-- end E4
