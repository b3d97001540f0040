-- The program's database: every table and column that its SQL reads or writes.
-- Flags that the SQL compares with 1 are integers. Names are unquoted, as in the program's SQL.
drop table if exists project, work, userx, UserLevel, userPW, pw, ServerDateVersion, fiels, fielsData, danweiku,
    Contract, jiesuanlist, wkjindu, 工程款批款, 零星扣款单, 签证申报, sp审批, sp流程类型, sp流程明细, weixiumulu, weixiu,
    weixiuZhifu, 售后维修, yusuanList, wkToubiao, 工程立项, 工程验收, work保修管理记录, 审批人, 签名 cascade;

create table project (id serial primary key, pid int not null default 0, coid int not null default 0, name varchar(200) not null default '',
    isclear int not null default 0, imgid int not null default 0, Darea numeric(18,2) not null default 0, Jarea numeric(18,2) not null default 0,
    展开节点 int not null default 0, 群共享 int not null default 0, 移交物业 int not null default 0, 是工程 int not null default 0,
    Layer int not null default 0, No int not null default 0, 指定部门 varchar(200) not null default '', 甲方ID int not null default 0);
create table work (id serial primary key, coid int not null default 0, pjid int not null default 0, code varchar(50) not null default '',
    name varchar(200) not null default '', yfid int not null default 0, 已竣工 int not null default 0, 竣工日期 timestamp,
    保修终止期 timestamp, 默认保修合格 int not null default 0, 确认保修合格 int not null default 0, isapply2 int not null default 0,
    验收合格 int not null default 0, 工程不合格 int not null default 0, 已结算 int not null default 0, 结算总额 numeric(18,2) not null default 0,
    预结算额 numeric(18,2) not null default 0, 合同总额 numeric(18,2) not null default 0, 立项金额 numeric(18,2) not null default 0,
    完工产值 numeric(18,2) not null default 0, 应付进度款 numeric(18,2) not null default 0, 批款金额 numeric(18,2) not null default 0,
    付款总额 numeric(18,2) not null default 0, 质保金 numeric(18,2) not null default 0);
create table UserLevel (id serial primary key, text varchar(50) not null default '');
-- coid, cotext, coids, closeqx, pjidsme and pjidsall are what the sign-in stand-in reads for the user.
create table userx (id serial primary key, text varchar(50) not null default '', Lid int not null default 0,
    coid int not null default 0, cotext varchar(200) not null default '', coids varchar(200) not null default '',
    closeqx int not null default 0, pjidsme text not null default '', pjidsall text not null default '');
create table pw (id serial primary key, text varchar(100) not null default '');
create table userPW (id serial primary key, userid int not null, PWID int not null);
create table ServerDateVersion (id serial primary key, coid int not null, TableID int not null, version int not null default 0);
create table fiels (id serial primary key, tbid int not null, fid int not null, filename varchar(260) not null default '',
    md5 varchar(32) not null default '', size bigint not null default 0, coid int not null default 0);
create table fielsData (id serial primary key, md5 varchar(32) not null);
create table danweiku (id serial primary key, coID int not null default 0, type int not null default 0, name varchar(200) not null default '',
    text varchar(200) not null default '', tel varchar(50) not null default '');
create table Contract (id serial primary key, code varchar(50) not null default '', name varchar(200) not null default '',
    type int not null default 0, jsID int not null default 0);
create table jiesuanlist (id serial primary key, wkid int not null default 0, pjid int not null default 0, userid int not null default 0,
    text varchar(200) not null default '', jine numeric(18,2) not null default 0, Accuracy int not null default 0, tag text not null default '',
    tag2 text not null default '', crdate timestamp not null default localtimestamp, isapply int not null default 0, ok int not null default 0,
    备注 text not null default '');
create table wkjindu (id serial primary key, coid int not null default 0, wkid int not null default 0, pjid int not null default 0,
    wjine numeric(18,2) not null default 0, jjine numeric(18,2) not null default 0, ddate timestamp not null default localtimestamp,
    yfjine numeric(18,2) not null default 0, jyjine numeric(18,2) not null default 0, type int not null default 0,
    累计审批额 numeric(18,2) not null default 0, 已批额满 int not null default 0, 累计付款额 numeric(18,2) not null default 0,
    无效 int not null default 0, 申报金额 numeric(18,2) not null default 0, tag text not null default '');
create table 工程款批款 (id serial primary key, coid int not null default 0, jdid int not null default 0, wkid int not null default 0,
    jine numeric(18,2) not null default 0, crdate timestamp not null default localtimestamp);
create table 零星扣款单 (id serial primary key, code varchar(50) not null default '', text varchar(200) not null default '',
    yfid int not null default 0, jine numeric(18,2) not null default 0, isapply int not null default 0, ok int not null default 0,
    pjid int not null default 0, wkid int not null default 0, wxid int not null default 0, userid int not null default 0,
    crdate timestamp not null default localtimestamp, tag text not null default '');
create table 签证申报 (id serial primary key, htid int not null default 0, wkID int not null default 0, pjid int not null default 0,
    coID int not null default 0, yfID int not null default 0, userid int not null default 0, crdate timestamp not null default localtimestamp,
    name varchar(200) not null default '', jine numeric(18,2) not null default 0, 原因 text not null default '', 依据 text not null default '',
    备注 text not null default '', jine2 numeric(18,2) not null default 0, 签证日期 timestamp);
create table sp流程类型 (id serial primary key, type int not null default 0, name varchar(100) not null default '');
create table sp审批 (id serial primary key, type int not null default 0, pjid int not null default 0, name varchar(200) not null default '',
    事项 text not null default '', 结论描述 text not null default '', 审批通过 int not null default 0, jine2 numeric(18,2) not null default 0);
create table sp流程明细 (id serial primary key, spid int not null default 0, 审批人 int not null default 0, 次序 int not null default 0,
    已审批 int not null default 0, 审批通过 int not null default 0, 并且 int not null default 0, tag text not null default '');
create table weixiumulu (id serial primary key, crdate timestamp not null default localtimestamp, code varchar(50) not null default '',
    text varchar(200) not null default '', bjine numeric(18,2) not null default 0, tag text not null default '', yfid int not null default 0);
create table weixiu (id serial primary key, pid int not null default 0, fanghao varchar(50) not null default '', wenti text not null default '');
create table weixiuZhifu (id serial primary key, wxid int not null default 0, crdate1 timestamp, crdate2 timestamp,
    jine numeric(18,2) not null default 0, name varchar(200) not null default '', tag text not null default '');
create table 售后维修 (id serial primary key, userid int not null default 0, crdate timestamp not null default localtimestamp,
    手机号 varchar(20) not null default '', 姓名 varchar(50) not null default '', 地址 varchar(200) not null default '',
    规格型号 varchar(100) not null default '', 投诉问题 text not null default '', 已受理 int not null default 0, 受理日期 timestamp,
    已核实 int not null default 0, 核实结果 text not null default '', 核实日期 timestamp, 处置方式 int not null default 0,
    处置方法 text not null default '', 维修进度 numeric(5,1) not null default 0, 维修日期 timestamp, 完结 int not null default 0, 完结日期 timestamp,
    隐藏 int not null default 0, 撤诉 int not null default 0, 撤诉日期 timestamp);
create table yusuanList (id serial primary key, pjid int not null default 0, text varchar(200) not null default '',
    jine numeric(18,2) not null default 0, tag text not null default '');
create table wkToubiao (id serial primary key, name varchar(200) not null default '', jine numeric(18,2) not null default 0,
    tag text not null default '', tag2 text not null default '', 招标人 varchar(200) not null default '', CoName varchar(200) not null default '');
create table 工程立项 (ID serial primary key, pjID int not null default 0, coid int not null default 0, name varchar(200) not null default '',
    text text not null default '', CrDate timestamp not null default localtimestamp, isApply int not null default 0,
    jine numeric(18,2) not null default 0, jine2 numeric(18,2) not null default 0, 指标 text not null default '',
    isTrue1 int not null default 0, isTrue2 int not null default 0, OK int not null default 0, notOK int not null default 0);
create table 工程验收 (id serial primary key, wkid int not null default 0, crdate timestamp not null default localtimestamp,
    是竣工 int not null default 0, name varchar(200) not null default '', text text not null default '', isOK int not null default 0);
create table work保修管理记录 (id serial primary key, wkid int not null default 0, userid int not null default 0,
    crdate timestamp not null default localtimestamp, tag text not null default '');
-- The approvers of each form type, in order, and the signatures given on a record (tbid: the record's table).
create table 审批人 (id serial primary key, coid int not null default 0, type int not null default 0, 次序 int not null default 0,
    userid int not null default 0);
create table 签名 (id serial primary key, tbid int not null default 0, fid int not null default 0, userid int not null default 0,
    crdate timestamp not null default localtimestamp, 意见 text not null default '', 同意 int not null default 0);
