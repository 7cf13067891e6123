-- Stand-in for the host database's own objects that UchkExt00 calls and that are not here:
-- TO_DATE, which MariaDB 10.11 lacks, and the startup-check package UCHK00. db.sh loads it in
-- sql_mode ORACLE.
DELIMITER $$

-- Oracle's TO_DATE for the formats the code uses (YYYY, MM, DD, HH24, MI, SS).
CREATE OR REPLACE FUNCTION TO_DATE(pText VARCHAR2, pFormat VARCHAR2) RETURN DATE AS
BEGIN
    RETURN STR_TO_DATE(pText, REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(pFormat,
        'YYYY', '%Y'), 'MM', '%m'), 'DD', '%d'), 'HH24', '%H'), 'MI', '%i'), 'SS', '%s'));
END;
$$

CREATE OR REPLACE PACKAGE UCHK00 AS
    FUNCTION UCHK00U1(pUser VARCHAR2, pFacCd VARCHAR2, pPgId VARCHAR2,
                      pSakiPGID OUT VARCHAR2, pSakiPGNM OUT VARCHAR2) RETURN NUMBER;
END;
$$

CREATE OR REPLACE PACKAGE BODY UCHK00 AS
    -- The host's real rule is not known. This plain one: 0, with the program id (the name
    -- without .EXE) and the name as stored, when T_PROCESS_CTL_MS has a row for the user and
    -- the program (stored with or without .EXE) at the facility; otherwise 1, with NULLs.
    FUNCTION UCHK00U1(pUser VARCHAR2, pFacCd VARCHAR2, pPgId VARCHAR2,
                      pSakiPGID OUT VARCHAR2, pSakiPGNM OUT VARCHAR2) RETURN NUMBER AS
        vProgram VARCHAR2(64) := UPPER(pPgId);
    BEGIN
        IF vProgram LIKE '%.EXE' THEN
            vProgram := SUBSTR(vProgram, 1, LENGTH(vProgram) - 4);
        END IF;
        SELECT MIN(I_EXE_NAME) INTO pSakiPGNM FROM T_PROCESS_CTL_MS
         WHERE I_USER_ID = pUser AND I_FAC_CD = pFacCd
           AND UPPER(I_EXE_NAME) IN (vProgram, vProgram || '.EXE');
        IF pSakiPGNM IS NULL THEN
            pSakiPGID := NULL;
            RETURN 1;
        END IF;
        pSakiPGID := vProgram;
        RETURN 0;
    END;
END;
$$

DELIMITER ;
