-- The tables of the database that the code expects (db-contract Part B), for MariaDB.
-- Loaded first by scripts/start.sh; the procedures (db/procs_*.sql) and first rows (db/seed.sql) follow.

-- E1: users, audit, alerts, watches, favourites, forum, release notes
-- end E1

-- E2: nodes, node types, node structure, node classes, grants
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
-- end E4
