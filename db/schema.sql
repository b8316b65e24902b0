-- Tables, function and procedures of the CB module, in MariaDB's SQL. db/start.sh loads this
-- file into the database CBBZ. Dates passed as strings are 'YYYYMMDD' text.

CREATE TABLE TA_CB900 (
  USER_ID            VARCHAR(20) NOT NULL,
  IO_DATE            CHAR(8)     NOT NULL,
  PERMISSION_DATE_FR CHAR(8),
  PERMISSION_DATE_TO CHAR(8),
  INPUT_DATE         DATETIME,
  INPUT_EMP_NO       VARCHAR(20),
  UPDATE_DATE        DATETIME,
  UPDATE_EMP_NO      VARCHAR(20),
  PRIMARY KEY (USER_ID, IO_DATE)
);
