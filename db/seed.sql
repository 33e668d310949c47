-- Rows the program needs and can't create itself: the first administrator (user type 'A'), who signs in as
-- ADMIN / ADMIN and creates the other users. USER_PASSWORD is LANMETEC.ENCRYPTION.Encryption.EncodeEncryption("ADMIN").
-- CREATE_BY 0 is the built-in super user (login with the SuperAdminPassword setting).
INSERT INTO MMUSER (USER_CODE, USER_NAME, DEPARTMENT, USER_PASSWORD, USER_ACTIVE, CREATE_DATE, CREATE_BY, USER_TYPE, EMAIL)
VALUES ('ADMIN', 'Administrator', 'ADMIN', '+VpRuhu38Z+973u5SGx2FA==', 'Y', NOW(), 0, 'A', NULL);
