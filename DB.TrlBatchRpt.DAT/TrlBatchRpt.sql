CREATE TABLE TrlRptMenu (csmYear int, csmNo int, rptSeq int, rptTitleName nvarchar(50), rptFileName nvarchar(50));
CREATE TABLE TrlActPayee (csmYear int, csmNo int, empCode nvarchar(20), payYear int, payMonth int, subjectName nvarchar(20), amount decimal(12, 0));
INSERT INTO TrlRptMenu VALUES (115, 1, 1, '受款人清冊', 'Bat01.xls'), (115, 1, 2, '科目金額表', 'Bat02.xls'), (115, 2, 1, '科目金額表', 'Bat02.xls');
INSERT INTO TrlActPayee VALUES (115, 1, 'E001', 115, 1, '鐘點費', 3200), (115, 1, 'E002', 115, 2, '鐘點費', 1600),
  (115, 1, 'E003', 115, 3, '出席費', 2500), (115, 2, 'E001', 115, 4, '審查費', 5000), (115, 2, 'E004', 115, 4, '出席費', 2000);
