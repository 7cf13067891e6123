-- Stand-in data for the host's database: sample rows for the example host and the tests.
-- db.sh loads it in sql_mode ORACLE after the schema and uchk00.sql.

INSERT INTO T_PERSON_MS VALUES ('P001', '田中 太郎');
INSERT INTO T_PERSON_MS VALUES ('P002', 'John Smith');
INSERT INTO T_PERSON_MS VALUES ('P003', '王 偉');

-- GUEST's person has no T_PERSON_MS row; GUEST has no terminal either.
INSERT INTO T_ID_CTRL_MS VALUES ('TANAKA', 'P001', 'JA');
INSERT INTO T_ID_CTRL_MS VALUES ('SMITH', 'P002', 'US');
INSERT INTO T_ID_CTRL_MS VALUES ('GUEST', 'P999', 'JA');
-- No caption files ship for CN.
INSERT INTO T_ID_CTRL_MS VALUES ('WANG', 'P003', 'CN');

INSERT INTO T_TERM_MS VALUES (12, 'TANAKA');
INSERT INTO T_TERM_MS VALUES (7, 'SMITH');

INSERT INTO T_COMPANY_CONDITION_MS VALUES ('000001', '00');

INSERT INTO T_PROCESS_CTL_MS VALUES ('TANAKA', 'MSTITEM.EXE', 'F01');
INSERT INTO T_PROCESS_CTL_MS VALUES ('TANAKA', 'MSTCUST', 'F01');
INSERT INTO T_PROCESS_CTL_MS VALUES ('SMITH', 'MSTITEM', 'F02');
INSERT INTO T_PROCESS_CTL_MS VALUES ('SMITH', 'MSTCUST.EXE', 'F02');
-- RPTSALES is not in the button-caption file.
INSERT INTO T_PROCESS_CTL_MS VALUES ('GUEST', 'RPTSALES.EXE', 'F01');

INSERT INTO T_CLS_MS VALUES ('632', '変更・削除理由');
INSERT INTO T_DESC_MS VALUES ('632', '001', '入力誤りの訂正', 'ﾆｭｳﾘｮｸｱﾔﾏﾘ');
INSERT INTO T_DESC_MS VALUES ('632', '002', '取引先からの依頼による変更', 'ﾄﾘﾋｷｻｷｲﾗｲ');
INSERT INTO T_DESC_MS VALUES ('632', '003', '価格改定', 'ｶｶｸｶｲﾃｲ');
INSERT INTO T_DESC_MS VALUES ('632', '004', 'Discontinued item', 'ﾊｲﾊﾞﾝ');

INSERT INTO T_MSG_MS VALUES (1005, '00', '該当するデータがありません。');
INSERT INTO T_MSG_MS VALUES (10004, '00', 'よろしいですか？');
INSERT INTO T_MSG_MS VALUES (10024, '00', 'エラー番号');
INSERT INTO T_MSG_MS VALUES (10025, '00', 'エラー発生元');
INSERT INTO T_MSG_MS VALUES (10026, '00', 'エラー内容');
INSERT INTO T_MSG_MS VALUES (20627, '00', '理由を入力してください。');
INSERT INTO T_MSG_MS VALUES (51110, '00', '理由の入力を取り消しますか？');
INSERT INTO T_MSG_MS VALUES (1005, '01', 'No matching data.');
INSERT INTO T_MSG_MS VALUES (10004, '01', 'Are you sure?');
INSERT INTO T_MSG_MS VALUES (10024, '01', 'Error number');
INSERT INTO T_MSG_MS VALUES (10025, '01', 'Error source');
INSERT INTO T_MSG_MS VALUES (10026, '01', 'Error description');
INSERT INTO T_MSG_MS VALUES (20627, '01', 'Enter a reason.');
INSERT INTO T_MSG_MS VALUES (51110, '01', 'Cancel the reason entry?');
