-- GI.mdb 的表结构：数据库文件不存在时按本文件建立（语句以分号分隔）
-- userinfo、loginfo 由 UserBusiness 建立

-- 病人
CREATE TABLE PATIENT(病人编号 TEXT(50) NOT NULL,病人名称 TEXT(50),性别 TEXT(10),年龄 INT,身高 TEXT(20),体重 TEXT(20),出生年月 TEXT(20),婚否 TEXT(10),住址 TEXT(200),联系方式 TEXT(50),主要症状 TEXT(200),住院号 TEXT(50),备注 TEXT(200),临床诊断 TEXT(200),用药情况 TEXT(200),ID TEXT(50),婴幼儿 BIT,登记日期 TEXT(20),CONSTRAINT PATIENT_PK PRIMARY KEY(病人编号));

-- 检查（开始时间为 yyyyMMddHHmmss）
CREATE TABLE Study(病人编号 TEXT(50),操作编号 TEXT(20) NOT NULL,操作类型 TEXT(50),数据路径 TEXT(255),医生 TEXT(50),操作者 TEXT(50),日期 TEXT(20),开始时间 TEXT(20),分析 TEXT(10),打印 TEXT(10),申请单号 TEXT(50),CONSTRAINT Study_PK PRIMARY KEY(操作编号));

-- 检查描述
CREATE TABLE studyDes(操作编号 TEXT(20),报告描述 LONGTEXT,结论 LONGTEXT);

-- 分析结果
CREATE TABLE AnalyseData(操作编号 TEXT(20),iUprightTime TEXT(50),iSupineTime TEXT(50),iTime_sum TEXT(50),iUprightPercentage TEXT(50),iSupinePercentage TEXT(50),iPercentage_sum TEXT(50),iRefluxUprightTime TEXT(50),iRefluxSupineTime TEXT(50),iRefluxTime_sum TEXT(50),iRefluxUprightPercentage TEXT(50),iRefluxSupinePercentage TEXT(50),iRefluxPercentage_sum TEXT(50),iRefluxCircle_Upright TEXT(50),iRefluxCircle_Supine TEXT(50),iRefluxCircle_sum TEXT(50),iRefluxUprightL5 TEXT(50),iRefluxSupineL5 TEXT(50),iRefluxL5_sum TEXT(50),iMaxRefluxUprightTime TEXT(50),iMaxRefluxSupineTime TEXT(50),iMaxRefluxTime_sum TEXT(50),iMinPHUprigth TEXT(50),iMinPHSupine TEXT(50),iMinPH_sum TEXT(50));

-- 诊断报告
CREATE TABLE DiagnoseReport(操作编号 TEXT(20),病人编号 TEXT(50),病人姓名 TEXT(50),医生姓名 TEXT(50),诊断结果 LONGTEXT,诊断结论 LONGTEXT,医生建议 LONGTEXT,诊断日期 TEXT(20));

-- 医生和操作者（职务：医师、操作者）
CREATE TABLE DOCTOR(医生编号 TEXT(50) NOT NULL,医生姓名 TEXT(50),职务 TEXT(50),联系方式 TEXT(50),住址 TEXT(200),工作单位 TEXT(200),备注 TEXT(200),CONSTRAINT DOCTOR_PK PRIMARY KEY(医生编号));

-- 医院信息
CREATE TABLE HOSPITAL(医院编号 TEXT(50),医院名称 TEXT(100),科室 TEXT(50),地址 TEXT(200),电话 TEXT(50),邮编 TEXT(20),联系人 TEXT(50),备注 TEXT(200));

-- 电极（导管）
CREATE TABLE ELECTRODE(电极编号 TEXT(50),电极名称 TEXT(50),规格型号 TEXT(50),电极类型 TEXT(50),pH电极类型 TEXT(50),pH通道数量 TEXT(10),P距离1 TEXT(20),P距离2 TEXT(20),阻抗通道数量 TEXT(10),阻抗金属环数量 TEXT(10),Z距离1 TEXT(20),Z距离2 TEXT(20),Z距离3 TEXT(20),Z距离4 TEXT(20),Z距离5 TEXT(20),Z距离6 TEXT(20),Z距离7 TEXT(20),Z距离8 TEXT(20),Z距离9 TEXT(20),Z距离10 TEXT(20),Z距离11 TEXT(20),Z距离12 TEXT(20),配对码1 TEXT(20),配对码2 TEXT(20),配对码3 TEXT(20),配对码4 TEXT(20),配对码5 TEXT(20),配对码6 TEXT(20),日期 TEXT(20),状态 TEXT(20));

-- 校准液
CREATE TABLE CALIBRATIONFLUID(校准液组号 TEXT(50),名称 TEXT(50),校准液组规格 TEXT(50),PH值1 TEXT(20),PH值2 TEXT(20),日期 TEXT(20),状态 TEXT(20));

-- 系统表：数据库中的表和视图
CREATE VIEW MSysObjects AS SELECT name COLLATE NOCASE AS Name, type AS Type FROM sqlite_master WHERE type IN ('table','view');
