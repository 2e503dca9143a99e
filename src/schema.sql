-- The host database (SQLite): the tables and columns the plug-in's SQL names, and the code tables' rows.
CREATE TABLE Student (pkID TEXT PRIMARY KEY, stu_code TEXT, stu_name TEXT, stu_sex TEXT, des_stu_sex TEXT,
  stu_nation TEXT, des_stu_nation TEXT, stu_entergrade TEXT, Graduate_Tag TEXT, des_Graduate_Tag TEXT,
  diploma TEXT, flow_type TEXT, des_flow_type TEXT, flow_time TEXT, reg_code TEXT, des_reg_code TEXT,
  sch_code TEXT, des_sch_code TEXT, ProcessState TEXT, Remark TEXT, stu_oldcode TEXT);
CREATE TABLE ExamAcm (pkID TEXT PRIMARY KEY, stu_code TEXT, stu_name TEXT,
  poli_score REAL, poli_grade TEXT, chin_score REAL, chin_grade TEXT, math_score REAL, math_grade TEXT,
  phys_score REAL, phys_grade TEXT, chem_score REAL, chem_grade TEXT, eng_score REAL, eng_grade TEXT,
  his_score REAL, his_grade TEXT, geog_score REAL, geog_grade TEXT, biol_score REAL, biol_grade TEXT,
  it_score REAL, it_grade TEXT, physexp TEXT, chemexp TEXT, biolexp TEXT, gym TEXT, worktec TEXT);
CREATE TABLE HisExamAcm (pkID TEXT PRIMARY KEY, stu_code TEXT, stu_name TEXT,
  poli_score REAL, poli_grade TEXT, chin_score REAL, chin_grade TEXT, math_score REAL, math_grade TEXT,
  phys_score REAL, phys_grade TEXT, chem_score REAL, chem_grade TEXT, eng_score REAL, eng_grade TEXT,
  his_score REAL, his_grade TEXT, geog_score REAL, geog_grade TEXT, biol_score REAL, biol_grade TEXT,
  it_score REAL, it_grade TEXT, physexp TEXT, chemexp TEXT, biolexp TEXT, gym TEXT, worktec TEXT);
CREATE TABLE SupExamAcm (pkID TEXT PRIMARY KEY, pkIDstudent TEXT, stu_code TEXT, stu_name TEXT, subject TEXT,
  des_subject TEXT, score REAL, s_exam_room TEXT, sit_num TEXT, ProcessState TEXT);
CREATE TABLE ImpExamAcm (pkID TEXT PRIMARY KEY, pkIDstudent TEXT, stu_code TEXT, stu_name TEXT, subject TEXT,
  des_subject TEXT, score REAL);
CREATE TABLE StuOrderSub (pkID TEXT PRIMARY KEY, pkIDstudent TEXT, stu_code TEXT, stu_name TEXT, subject TEXT,
  des_subject TEXT, record_type TEXT, room_num TEXT, s_room_num TEXT, sit_num TEXT);
CREATE TABLE StuOrderSub_Input (pkID TEXT, pkIDstudent TEXT, stu_code TEXT, stu_name TEXT, subject TEXT,
  des_subject TEXT, record_type TEXT, room_num TEXT, sit_num TEXT);
CREATE TABLE C_Subject (dm TEXT PRIMARY KEY, ms TEXT);
CREATE TABLE ExamType (dm TEXT PRIMARY KEY, ms TEXT);
CREATE TABLE C_Region (dm TEXT PRIMARY KEY, ms TEXT);
CREATE TABLE C_Nation (dm TEXT PRIMARY KEY, ms TEXT);
CREATE TABLE C_Sex (dm TEXT PRIMARY KEY, ms TEXT);
CREATE TABLE C_Change (dm TEXT PRIMARY KEY, ms TEXT);
CREATE TABLE C_Graduate_Tag (dm TEXT PRIMARY KEY, ms TEXT);
CREATE TABLE School (sch_code TEXT PRIMARY KEY, sch_name TEXT);
CREATE TABLE ExamSub (hk_id TEXT, subject TEXT, des_subject TEXT);
CREATE TABLE SysConfig (ConfigName TEXT PRIMARY KEY, ConfigValue TEXT);

INSERT INTO C_Sex VALUES ('1', '男'), ('2', '女');
INSERT INTO C_Nation VALUES ('01', '汉族'), ('02', '蒙古族'), ('03', '回族');
INSERT INTO C_Subject VALUES ('01', '语文'), ('02', '数学'), ('03', '外语'), ('04', '物理');
INSERT INTO ExamType VALUES ('0', '正考'), ('1', '补考');
INSERT INTO C_Region VALUES ('234', '某区');
INSERT INTO School VALUES ('23456', '第一中学');
INSERT INTO C_Change VALUES ('1', '转出'), ('2', '休学'), ('3', '流失'), ('4', '免考');
INSERT INTO C_Graduate_Tag VALUES ('1', '毕业'), ('2', '结业');
INSERT INTO ExamSub VALUES ('2026', '01', '语文'), ('2026', '02', '数学');
