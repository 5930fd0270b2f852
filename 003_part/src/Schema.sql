-- 生产排程管理系统: creates BriroVo.db on first use (SQLite). Dates are text 'yyyy-MM-dd HH:mm:ss'.

-- Framework definitions
CREATE TABLE Sys_User(FID INTEGER PRIMARY KEY, FUserName TEXT NOT NULL UNIQUE, FRealName TEXT NOT NULL DEFAULT '', FPassword TEXT NOT NULL DEFAULT '',
    FEmployeeID INTEGER NOT NULL DEFAULT 0, FIsAdmin INTEGER NOT NULL DEFAULT 0, FDisabled INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Sys_UserRight(FUserID INTEGER NOT NULL, FRightKey TEXT NOT NULL);
CREATE TABLE Sys_Menu(FID INTEGER PRIMARY KEY, FParentID INTEGER NOT NULL DEFAULT 0, FOrder INTEGER NOT NULL DEFAULT 0, FText TEXT NOT NULL,
    FType TEXT NOT NULL DEFAULT 'Group', FKey TEXT NOT NULL DEFAULT '', FRightKey TEXT NOT NULL DEFAULT '');
CREATE TABLE Sys_Trial(FSoftKey TEXT PRIMARY KEY, FFirstUseDate DATETIME NOT NULL, FLastUseDate DATETIME NOT NULL);
CREATE TABLE Sys_Script(FID INTEGER PRIMARY KEY, FMoment TEXT NOT NULL, FSQL TEXT NOT NULL, FEnabled INTEGER NOT NULL DEFAULT 1);
CREATE TABLE Sys_GridSetting(FUserID INTEGER NOT NULL, FKey TEXT NOT NULL, FSetting TEXT NOT NULL DEFAULT '', PRIMARY KEY (FUserID, FKey));

INSERT INTO Sys_User(FID, FUserName, FRealName, FPassword, FEmployeeID, FIsAdmin, FDisabled) VALUES (1, 'admin', '系统管理员', '', 0, 1, 0);

INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (1, 0, 1, '生产排程', 'Group', '');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (2, 1, 1, '自动排产', 'Program', 'AutoMPS');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (3, 1, 2, '甘特图', 'Program', 'ShowGantt');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (4, 1, 3, '生产管理', 'Program', 'ProduceMgr');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (5, 0, 2, '帮助', 'Group', '');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (6, 5, 1, '帮助', 'Program', 'Help');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (7, 5, 2, '关于', 'Program', 'About');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (8, 0, 3, '退出', 'Program', 'Exit');

-- Application tables
-- Base data
CREATE TABLE Base_WorkCenter(FID INTEGER PRIMARY KEY, FCode TEXT NOT NULL DEFAULT '', FName TEXT NOT NULL DEFAULT '',
    FWorkClassID INTEGER NOT NULL DEFAULT 0, FDisabled INTEGER NOT NULL DEFAULT 0);
-- Work classes and their shift sections (FParentID = the class; times 'HH:mm:ss', walked in FCode order).
CREATE TABLE Base_Work_Class(FID INTEGER PRIMARY KEY, FCode TEXT NOT NULL DEFAULT '', FName TEXT NOT NULL DEFAULT '', FDisabled INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Base_Work_Sect(FID INTEGER PRIMARY KEY, FParentID INTEGER NOT NULL DEFAULT 0, FCode TEXT NOT NULL DEFAULT '',
    FOnWorkTime TEXT NOT NULL DEFAULT '', FOffWorkTime TEXT NOT NULL DEFAULT '', FDisabled INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Base_WorkingProcedure(FID INTEGER PRIMARY KEY, FCode TEXT NOT NULL DEFAULT '', FName TEXT NOT NULL DEFAULT '', FDisabled INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Base_Materiel(FID INTEGER PRIMARY KEY, FCode TEXT NOT NULL DEFAULT '', FName TEXT NOT NULL DEFAULT '', FName_Spell TEXT NOT NULL DEFAULT '',
    FDisabled INTEGER NOT NULL DEFAULT 0);
-- A material's procedures (FID = material) and child materials (FID = parent material, FNumber per parent).
CREATE TABLE Materiel_WP(FID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FWorkingProcedureID INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Materiel_ChildMat(FID INTEGER NOT NULL, FMaterielID INTEGER NOT NULL DEFAULT 0, FNumber REAL NOT NULL DEFAULT 0);
-- Unit hours of a procedure (FID = procedure); 0 in FWorkCenterID / FMaterielID means any.
CREATE TABLE WP_Hours(FID INTEGER NOT NULL, FWorkCenterID INTEGER NOT NULL DEFAULT 0, FMaterielID INTEGER NOT NULL DEFAULT 0, FHours REAL NOT NULL DEFAULT 0);
CREATE TABLE Base_Mould(FID INTEGER PRIMARY KEY, FCode TEXT NOT NULL DEFAULT '', FName TEXT NOT NULL DEFAULT '', FDisabled INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Base_Client(FID INTEGER PRIMARY KEY, FCode TEXT NOT NULL DEFAULT '', FName TEXT NOT NULL DEFAULT '', FShortName TEXT NOT NULL DEFAULT '',
    FName_Spell TEXT NOT NULL DEFAULT '', FDisabled INTEGER NOT NULL DEFAULT 0);
CREATE TABLE t_Employee(FID INTEGER PRIMARY KEY, FCode TEXT NOT NULL DEFAULT '', FName TEXT NOT NULL DEFAULT '', FName_Spell TEXT NOT NULL DEFAULT '',
    FDisabled INTEGER NOT NULL DEFAULT 0);

-- Bills: a base table (FBillID) and one table per grid (FBillID, FOrder = line number).
CREATE TABLE Bill_SaleOrder_Base(FBillID INTEGER PRIMARY KEY, FBillNo TEXT NOT NULL DEFAULT '', FDate DATETIME, FClientID INTEGER NOT NULL DEFAULT 0,
    FCheck1 INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Bill_SaleOrder_Detail(FBillID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FMaterielID INTEGER NOT NULL DEFAULT 0,
    FNumber REAL NOT NULL DEFAULT 0);

-- Requirement plan (template MRPPlan): products to make (MPS) and the exploded material needs (MRP).
CREATE TABLE Bill_RequPlan_Base(FBillID INTEGER PRIMARY KEY, FBillNo TEXT NOT NULL DEFAULT '', FDate DATETIME, FCheck1 INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Bill_RequPlan_MPS(FBillID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FSaleOrderBillID INTEGER NOT NULL DEFAULT 0,
    FProductID INTEGER NOT NULL DEFAULT 0, FManuNumber REAL NOT NULL DEFAULT 0);
CREATE TABLE Bill_RequPlan_MRP(FBillID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FSaleOrderBillID INTEGER NOT NULL DEFAULT 0,
    FMaterielID INTEGER NOT NULL DEFAULT 0, FRequNumber REAL NOT NULL DEFAULT 0, FManuNumber REAL NOT NULL DEFAULT 0, FDetail INTEGER NOT NULL DEFAULT 0);

-- Production plan (template MPSPlan): plan lines (MPS) and one detail line per procedure; FPlanNumber is the quantity scheduled.
CREATE TABLE Bill_MPSPlan_Base(FBillID INTEGER PRIMARY KEY, FBillNo TEXT NOT NULL DEFAULT '', FDate DATETIME, FCheck1 INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Bill_MPSPlan_MPS(FBillID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FPlanBillID INTEGER NOT NULL DEFAULT 0,
    FPlanDetailOrder INTEGER NOT NULL DEFAULT 0, FSaleOrderBillID INTEGER NOT NULL DEFAULT 0, FMaterielID INTEGER NOT NULL DEFAULT 0,
    FNumber REAL NOT NULL DEFAULT 0);
CREATE TABLE Bill_MPSPlan_Detail(FBillID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FPlanBillID INTEGER NOT NULL DEFAULT 0,
    FPlanDetailOrder INTEGER NOT NULL DEFAULT 0, FSaleOrderBillID INTEGER NOT NULL DEFAULT 0, FMaterielID INTEGER NOT NULL DEFAULT 0,
    FWorkingProcedureID INTEGER NOT NULL DEFAULT 0, FMouldID INTEGER NOT NULL DEFAULT 0, FNumber REAL NOT NULL DEFAULT 0,
    FPlanNumber REAL NOT NULL DEFAULT 0, FPlanFinishedDate DATETIME);

-- Production plan by procedure (template MPSPlan2).
CREATE TABLE Bill_MPSPlan2_Base(FBillID INTEGER PRIMARY KEY, FBillNo TEXT NOT NULL DEFAULT '', FDate DATETIME, FCheck1 INTEGER NOT NULL DEFAULT 0,
    FMaterielID INTEGER NOT NULL DEFAULT 0, FHoursPerDay REAL NOT NULL DEFAULT 0);
CREATE TABLE Bill_MPSPlan2_WP(FBillID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FWorkingProcedureID INTEGER NOT NULL DEFAULT 0,
    FUnitHours REAL NOT NULL DEFAULT 0, FHours REAL NOT NULL DEFAULT 0, FOverHours REAL NOT NULL DEFAULT 0, FRequDays REAL NOT NULL DEFAULT 0,
    FStartDate DATETIME, FPlanEndDate DATETIME);

-- Production day report (template ProduceDayReport), filled from plan lines.
CREATE TABLE Bill_ProduceDayReport_Base(FBillID INTEGER PRIMARY KEY, FBillNo TEXT NOT NULL DEFAULT '', FDate DATETIME, FCheck1 INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Bill_ProduceDayReport_Detail(FBillID INTEGER NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FPlanBillID INTEGER NOT NULL DEFAULT 0,
    FPlanDetailOrder INTEGER NOT NULL DEFAULT 0, FMaterielID INTEGER NOT NULL DEFAULT 0, FWorkingProcedureID INTEGER NOT NULL DEFAULT 0,
    FPlanHours REAL NOT NULL DEFAULT 0, FHours REAL NOT NULL DEFAULT 0, FNumber REAL NOT NULL DEFAULT 0);

-- The schedule: one row per block segment of a work centre. Main blocks have FParentWorkCenterID 0; the segments of a split
-- block point at it (FParentWorkCenterID, FParentStartTime). FType: 0 work, 1 repair, 2 maintain, 3 break, 4 holiday, 5 other.
CREATE TABLE WorkCenter_MPS(FWorkCenterID INTEGER NOT NULL DEFAULT 0, FStartTime DATETIME NOT NULL, FEndTime DATETIME NOT NULL,
    FType INTEGER NOT NULL DEFAULT 0, FHours REAL NOT NULL DEFAULT 0, FSubHours REAL NOT NULL DEFAULT 0,
    FParentWorkCenterID INTEGER NOT NULL DEFAULT 0, FParentStartTime DATETIME,
    FPlanBillID INTEGER NOT NULL DEFAULT 0, FSaleOrderBillID INTEGER NOT NULL DEFAULT 0, FMaterielID INTEGER NOT NULL DEFAULT 0,
    FWorkingProcedureID INTEGER NOT NULL DEFAULT 0, FMouldID INTEGER NOT NULL DEFAULT 0, FNumber REAL NOT NULL DEFAULT 0, FComment TEXT NOT NULL DEFAULT '',
    FStart INTEGER NOT NULL DEFAULT 0, FStarter TEXT NOT NULL DEFAULT '', FFactStartTime DATETIME, FWorkerEmpID INTEGER NOT NULL DEFAULT 0,
    FFinished INTEGER NOT NULL DEFAULT 0, FFinisher TEXT NOT NULL DEFAULT '', FFactEndTime DATETIME, FFactHours REAL NOT NULL DEFAULT 0);

-- Issue 4 (scheduling jobs B1-B7): the grid queries that EasyBill.ContructGrid builds grids from. An "@" marks where
-- a grid's filter goes; ProduceMgrMPS gets its Where from frmProduceMgr, WorkMPS its "@ Order by" from GridMPS.
CREATE TABLE Sys_GridQuery(FName TEXT PRIMARY KEY, FSQL TEXT NOT NULL);
INSERT INTO Sys_GridQuery(FName, FSQL) VALUES ('PlanMPS', 'Select ''MPSPlan'' as FBillType,a.FBillID,a.FBillNo,a.FDate,b.FSaleOrderBillID,o.FBillNo as FSaleOrderBillNo,b.FMaterielID,m.FName as FMaterielName,b.FWorkingProcedureID,wp.FName as FWorkingProcedureName,b.FMouldID,md.FCode as FMouldCode,b.FNumber,b.FPlanNumber,b.FNumber-IsNull(b.FPlanNumber,0) as FUnPlanNumber,b.FPlanFinishedDate from Bill_MPSPlan_Base a inner join Bill_MPSPlan_Detail b on a.FBillID=b.FBillID left outer join Bill_SaleOrder_Base o on b.FSaleOrderBillID=o.FBillID left outer join Base_Materiel m on b.FMaterielID=m.FID left outer join Base_WorkingProcedure wp on b.FWorkingProcedureID=wp.FID left outer join Base_Mould md on b.FMouldID=md.FID Where a.FCheck1=1 And b.FNumber>IsNull(b.FPlanNumber,0) @ Order by a.FBillNo,b.FOrder');
INSERT INTO Sys_GridQuery(FName, FSQL) VALUES ('ProduceMgrMPS', 'Select a.FWorkCenterID,w.FName as FWorkCenterName,a.FStartTime,a.FEndTime,a.FHours,a.FSubHours,p.FBillNo as FPlanBillNo,o.FBillNo as FSaleOrderBillNo,m.FName as FMaterielName,wp.FName as FWorkingProcedureName,md.FCode as FMouldCode,a.FNumber,a.FStart,a.FStarter,a.FFactStartTime,a.FFinished,a.FFinisher,a.FFactEndTime,a.FFactHours,e.FName as FWorkerName,a.FComment from WorkCenter_MPS a left outer join Base_WorkCenter w on a.FWorkCenterID=w.FID left outer join Bill_MPSPlan_Base p on a.FPlanBillID=p.FBillID left outer join Bill_SaleOrder_Base o on a.FSaleOrderBillID=o.FBillID left outer join Base_Materiel m on a.FMaterielID=m.FID left outer join Base_WorkingProcedure wp on a.FWorkingProcedureID=wp.FID left outer join Base_Mould md on a.FMouldID=md.FID left outer join t_Employee e on a.FWorkerEmpID=e.FID');
INSERT INTO Sys_GridQuery(FName, FSQL) VALUES ('WorkMPS', 'Select a.FWorkCenterID,w.FName as FWorkCenterName,a.FType,case a.FType when 0 then ''工作'' when 1 then ''维修'' when 2 then ''保养'' when 3 then ''下班'' when 4 then ''放假'' else ''其它'' end as FTypeName,a.FStartTime,a.FEndTime,a.FHours,a.FSubHours,a.FParentWorkCenterID,a.FParentStartTime,p.FBillNo as FPlanBillNo,o.FBillNo as FSaleOrderBillNo,m.FName as FMaterielName,wp.FName as FWorkingProcedureName,md.FCode as FMouldCode,a.FNumber,a.FStart,a.FFinished,a.FComment from WorkCenter_MPS a inner join Base_WorkCenter w on a.FWorkCenterID=w.FID left outer join Bill_MPSPlan_Base p on a.FPlanBillID=p.FBillID left outer join Bill_SaleOrder_Base o on a.FSaleOrderBillID=o.FBillID left outer join Base_Materiel m on a.FMaterielID=m.FID left outer join Base_WorkingProcedure wp on a.FWorkingProcedureID=wp.FID left outer join Base_Mould md on a.FMouldID=md.FID Where w.FDisabled=0');

-- Issue 5: bill templates (P2-P5) and custom selections, read by the bill window (Easy.Win.EasyBill).
-- A template has a base table (the header, key FBillID, with FBillNo and FCheck1) and grids; a grid is named by its table
-- (key FBillID, FOrder = line number). A field lives in the base table (header) or in a grid's table (a column); FLookup is
-- a Select of (value, text) shown as a drop-down. Commands are the template's own buttons (raising CommandClick).
CREATE TABLE Sys_BillTemplate(FTemplateID TEXT PRIMARY KEY, FName TEXT NOT NULL, FBaseTable TEXT NOT NULL);
CREATE TABLE Sys_BillGrid(FTemplateID TEXT NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FTable TEXT NOT NULL, FCaption TEXT NOT NULL DEFAULT '');
CREATE TABLE Sys_BillField(FTemplateID TEXT NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FTable TEXT NOT NULL, FField TEXT NOT NULL,
    FCaption TEXT NOT NULL DEFAULT '', FLookup TEXT NOT NULL DEFAULT '', FReadOnly INTEGER NOT NULL DEFAULT 0);
CREATE TABLE Sys_BillCommand(FTemplateID TEXT NOT NULL, FOrder INTEGER NOT NULL DEFAULT 0, FCommand TEXT NOT NULL, FCaption TEXT NOT NULL);
-- A custom selection: the rows of FSQL, offered for ticking (EasyBill.SelCustomData).
CREATE TABLE Sys_CustomSelection(FKey TEXT PRIMARY KEY, FCaption TEXT NOT NULL, FSQL TEXT NOT NULL);

INSERT INTO Sys_BillTemplate VALUES ('SaleOrder', '销售订单', 'Bill_SaleOrder_Base');
INSERT INTO Sys_BillTemplate VALUES ('MRPPlan', '物料需求计划', 'Bill_RequPlan_Base');
INSERT INTO Sys_BillTemplate VALUES ('MPSPlan', '生产计划', 'Bill_MPSPlan_Base');
INSERT INTO Sys_BillTemplate VALUES ('MPSPlan2', '工序生产计划', 'Bill_MPSPlan2_Base');
INSERT INTO Sys_BillTemplate VALUES ('ProduceDayReport', '生产日报', 'Bill_ProduceDayReport_Base');

INSERT INTO Sys_BillGrid VALUES ('SaleOrder', 1, 'Bill_SaleOrder_Detail', '订单明细');
INSERT INTO Sys_BillGrid VALUES ('MRPPlan', 1, 'Bill_RequPlan_MPS', '产品');
INSERT INTO Sys_BillGrid VALUES ('MRPPlan', 2, 'Bill_RequPlan_MRP', '物料需求');
INSERT INTO Sys_BillGrid VALUES ('MPSPlan', 1, 'Bill_MPSPlan_MPS', '计划物料');
INSERT INTO Sys_BillGrid VALUES ('MPSPlan', 2, 'Bill_MPSPlan_Detail', '工序明细');
INSERT INTO Sys_BillGrid VALUES ('MPSPlan2', 1, 'Bill_MPSPlan2_WP', '工序');
INSERT INTO Sys_BillGrid VALUES ('ProduceDayReport', 1, 'Bill_ProduceDayReport_Detail', '日报明细');

INSERT INTO Sys_BillField VALUES ('SaleOrder', 1, 'Bill_SaleOrder_Base', 'FBillNo', '单号', '', 0);
INSERT INTO Sys_BillField VALUES ('SaleOrder', 2, 'Bill_SaleOrder_Base', 'FDate', '日期', '', 0);
INSERT INTO Sys_BillField VALUES ('SaleOrder', 3, 'Bill_SaleOrder_Base', 'FClientID', '客户', 'Select FID,FName from Base_Client', 0);
INSERT INTO Sys_BillField VALUES ('SaleOrder', 4, 'Bill_SaleOrder_Detail', 'FMaterielID', '产品', 'Select FID,FName from Base_Materiel', 0);
INSERT INTO Sys_BillField VALUES ('SaleOrder', 5, 'Bill_SaleOrder_Detail', 'FNumber', '数量', '', 0);

INSERT INTO Sys_BillField VALUES ('MRPPlan', 1, 'Bill_RequPlan_Base', 'FBillNo', '单号', '', 0);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 2, 'Bill_RequPlan_Base', 'FDate', '日期', '', 0);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 3, 'Bill_RequPlan_MPS', 'FSaleOrderBillID', '销售订单', 'Select FBillID,FBillNo from Bill_SaleOrder_Base', 0);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 4, 'Bill_RequPlan_MPS', 'FProductID', '产品', 'Select FID,FName from Base_Materiel', 0);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 5, 'Bill_RequPlan_MPS', 'FManuNumber', '生产数量', '', 0);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 6, 'Bill_RequPlan_MRP', 'FSaleOrderBillID', '销售订单', 'Select FBillID,FBillNo from Bill_SaleOrder_Base', 1);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 7, 'Bill_RequPlan_MRP', 'FMaterielID', '物料', 'Select FID,FName from Base_Materiel', 1);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 8, 'Bill_RequPlan_MRP', 'FRequNumber', '需求数量', '', 1);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 9, 'Bill_RequPlan_MRP', 'FManuNumber', '生产数量', '', 0);
INSERT INTO Sys_BillField VALUES ('MRPPlan', 10, 'Bill_RequPlan_MRP', 'FDetail', '末级', '', 1);

INSERT INTO Sys_BillField VALUES ('MPSPlan', 1, 'Bill_MPSPlan_Base', 'FBillNo', '单号', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 2, 'Bill_MPSPlan_Base', 'FDate', '日期', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 3, 'Bill_MPSPlan_MPS', 'FPlanBillID', '需求计划', 'Select FBillID,FBillNo from Bill_RequPlan_Base', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 4, 'Bill_MPSPlan_MPS', 'FPlanDetailOrder', '行号', '', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 5, 'Bill_MPSPlan_MPS', 'FSaleOrderBillID', '销售订单', 'Select FBillID,FBillNo from Bill_SaleOrder_Base', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 6, 'Bill_MPSPlan_MPS', 'FMaterielID', '物料', 'Select FID,FName from Base_Materiel', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 7, 'Bill_MPSPlan_MPS', 'FNumber', '数量', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 8, 'Bill_MPSPlan_Detail', 'FPlanBillID', '需求计划', 'Select FBillID,FBillNo from Bill_RequPlan_Base', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 9, 'Bill_MPSPlan_Detail', 'FPlanDetailOrder', '行号', '', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 10, 'Bill_MPSPlan_Detail', 'FSaleOrderBillID', '销售订单', 'Select FBillID,FBillNo from Bill_SaleOrder_Base', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 11, 'Bill_MPSPlan_Detail', 'FMaterielID', '物料', 'Select FID,FName from Base_Materiel', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 12, 'Bill_MPSPlan_Detail', 'FWorkingProcedureID', '工序', 'Select FID,FName from Base_WorkingProcedure', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 13, 'Bill_MPSPlan_Detail', 'FMouldID', '模具', 'Select FID,FName from Base_Mould', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 14, 'Bill_MPSPlan_Detail', 'FNumber', '数量', '', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 15, 'Bill_MPSPlan_Detail', 'FPlanNumber', '已排程数量', '', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan', 16, 'Bill_MPSPlan_Detail', 'FPlanFinishedDate', '计划完工', '', 1);

INSERT INTO Sys_BillField VALUES ('MPSPlan2', 1, 'Bill_MPSPlan2_Base', 'FBillNo', '单号', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 2, 'Bill_MPSPlan2_Base', 'FDate', '日期', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 3, 'Bill_MPSPlan2_Base', 'FMaterielID', '物料', 'Select FID,FName from Base_Materiel', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 4, 'Bill_MPSPlan2_Base', 'FHoursPerDay', '每天工时', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 5, 'Bill_MPSPlan2_WP', 'FWorkingProcedureID', '工序', 'Select FID,FName from Base_WorkingProcedure', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 6, 'Bill_MPSPlan2_WP', 'FUnitHours', '单位工时', '', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 7, 'Bill_MPSPlan2_WP', 'FHours', '工时', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 8, 'Bill_MPSPlan2_WP', 'FOverHours', '加班工时', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 9, 'Bill_MPSPlan2_WP', 'FRequDays', '需要天数', '', 1);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 10, 'Bill_MPSPlan2_WP', 'FStartDate', '开始日期', '', 0);
INSERT INTO Sys_BillField VALUES ('MPSPlan2', 11, 'Bill_MPSPlan2_WP', 'FPlanEndDate', '计划完工', '', 1);

INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 1, 'Bill_ProduceDayReport_Base', 'FBillNo', '单号', '', 0);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 2, 'Bill_ProduceDayReport_Base', 'FDate', '日期', '', 0);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 3, 'Bill_ProduceDayReport_Detail', 'FPlanBillID', '工序计划', 'Select FBillID,FBillNo from Bill_MPSPlan2_Base', 1);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 4, 'Bill_ProduceDayReport_Detail', 'FPlanDetailOrder', '行号', '', 1);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 5, 'Bill_ProduceDayReport_Detail', 'FMaterielID', '物料', 'Select FID,FName from Base_Materiel', 1);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 6, 'Bill_ProduceDayReport_Detail', 'FWorkingProcedureID', '工序', 'Select FID,FName from Base_WorkingProcedure', 1);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 7, 'Bill_ProduceDayReport_Detail', 'FPlanHours', '计划工时', '', 1);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 8, 'Bill_ProduceDayReport_Detail', 'FHours', '实际工时', '', 0);
INSERT INTO Sys_BillField VALUES ('ProduceDayReport', 9, 'Bill_ProduceDayReport_Detail', 'FNumber', '完成数量', '', 0);

INSERT INTO Sys_BillCommand VALUES ('MRPPlan', 1, 'cmdSelOrderData', '选择销售订单');
INSERT INTO Sys_BillCommand VALUES ('MPSPlan', 1, 'cmdSelPlanData', '选择需求计划');
INSERT INTO Sys_BillCommand VALUES ('ProduceDayReport', 1, 'cmdSelPlanData', '选择工序计划');

-- Approved sales-order lines not yet in a requirement plan.
INSERT INTO Sys_CustomSelection VALUES ('SaleOrderToMRPPlan', '选择销售订单', 'Select o.FBillNo as 订单号, c.FName as 客户, m.FName as 产品, d.FNumber as 数量,
 d.FBillID as FSaleOrderBillID, d.FMaterielID as FProductID, d.FNumber as FManuNumber
 from Bill_SaleOrder_Detail d inner join Bill_SaleOrder_Base o on d.FBillID=o.FBillID left join Base_Client c on o.FClientID=c.FID
 left join Base_Materiel m on d.FMaterielID=m.FID
 Where o.FCheck1=1 And Not Exists (Select 1 from Bill_RequPlan_MPS x Where x.FSaleOrderBillID=d.FBillID And x.FProductID=d.FMaterielID)
 Order by o.FBillNo, d.FOrder');
-- Lines of approved requirement plans not yet planned: the products, then the materials (FPlanDetailOrder numbers them in that order).
INSERT INTO Sys_CustomSelection VALUES ('RequPlanToMPSPlan', '选择需求计划', 'Select p.FBillNo as 需求计划, m.FName as 物料, x.FNumber as 数量,
 x.FBillID, x.FBillID as FPlanBillID, x.FPlanDetailOrder, x.FSaleOrderBillID, x.FMaterielID, x.FNumber
 from (Select FBillID, FOrder as FPlanDetailOrder, FSaleOrderBillID, FProductID as FMaterielID, FManuNumber as FNumber from Bill_RequPlan_MPS
  Union All Select FBillID, (Select count(*) from Bill_RequPlan_MPS s Where s.FBillID=d.FBillID)+FOrder, FSaleOrderBillID, FMaterielID, FManuNumber
  from Bill_RequPlan_MRP d) x
 inner join Bill_RequPlan_Base p on x.FBillID=p.FBillID left join Base_Materiel m on x.FMaterielID=m.FID
 Where p.FCheck1=1 And x.FNumber>0 And Not Exists (Select 1 from Bill_MPSPlan_MPS y Where y.FPlanBillID=x.FBillID And y.FPlanDetailOrder=x.FPlanDetailOrder)
 Order by p.FBillNo, x.FPlanDetailOrder');
-- Lines of approved procedure plans.
INSERT INTO Sys_CustomSelection VALUES ('Plan2ToDayReport', '选择工序计划', 'Select b.FBillNo as 工序计划, m.FName as 物料, w.FName as 工序, d.FHours as 计划工时,
 d.FBillID as FPlanBillID, d.FOrder as FPlanDetailOrder, b.FMaterielID, d.FWorkingProcedureID, d.FHours as FPlanHours
 from Bill_MPSPlan2_WP d inner join Bill_MPSPlan2_Base b on d.FBillID=b.FBillID left join Base_Materiel m on b.FMaterielID=m.FID
 left join Base_WorkingProcedure w on d.FWorkingProcedureID=w.FID
 Where b.FCheck1=1 Order by b.FBillNo, d.FOrder');

INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (20, 0, 1, '单据', 'Group', '');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (21, 20, 1, '销售订单', 'Bill', 'SaleOrder');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (22, 20, 2, '物料需求计划', 'Bill', 'MRPPlan');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (23, 20, 3, '生产计划', 'Bill', 'MPSPlan');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (24, 20, 4, '工序生产计划', 'Bill', 'MPSPlan2');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (25, 20, 5, '生产日报', 'Bill', 'ProduceDayReport');

-- Issue 6 (base data P6, help/about P7): the base-data classes and the report that the framework's windows show,
-- and their menu rows (Sys_Menu FIDs 40-69). A class is a table with its key (FID, or rowid where the table has none
-- of its own) and its fields "Field:Caption" or "Field:Caption:LookupTable" (a key into that table's FID, shown by
-- its FName). A class with the field FDisabled may also be deleted logically (FDisabled = 1).
CREATE TABLE Sys_BaseClass(FClassID TEXT PRIMARY KEY, FName TEXT NOT NULL, FTableName TEXT NOT NULL, FKeyField TEXT NOT NULL DEFAULT 'FID',
    FFields TEXT NOT NULL);
INSERT INTO Sys_BaseClass VALUES ('01', '职员', 't_Employee', 'FID', 'FCode:编码,FName:姓名,FName_Spell:助记码,FDisabled:禁用');
INSERT INTO Sys_BaseClass VALUES ('Client', '客户', 'Base_Client', 'FID', 'FCode:编码,FName:名称,FShortName:简称,FName_Spell:助记码,FDisabled:禁用');
INSERT INTO Sys_BaseClass VALUES ('WorkClass', '班次', 'Base_Work_Class', 'FID', 'FCode:编码,FName:名称,FDisabled:禁用');
INSERT INTO Sys_BaseClass VALUES ('WorkSect', '班次时段', 'Base_Work_Sect', 'FID', 'FParentID:班次:Base_Work_Class,FCode:编码,FOnWorkTime:上班时间,FOffWorkTime:下班时间,FDisabled:禁用');
INSERT INTO Sys_BaseClass VALUES ('WorkCenter', '工作中心', 'Base_WorkCenter', 'FID', 'FCode:编码,FName:名称,FWorkClassID:班次:Base_Work_Class,FDisabled:禁用');
INSERT INTO Sys_BaseClass VALUES ('WP', '工序', 'Base_WorkingProcedure', 'FID', 'FCode:编码,FName:名称,FDisabled:禁用');
INSERT INTO Sys_BaseClass VALUES ('Mat', '物料', 'Base_Materiel', 'FID', 'FCode:编码,FName:名称,FName_Spell:助记码,FDisabled:禁用');
INSERT INTO Sys_BaseClass VALUES ('MatWP', '物料工序', 'Materiel_WP', 'rowid', 'FID:物料:Base_Materiel,FOrder:顺序,FWorkingProcedureID:工序:Base_WorkingProcedure');
INSERT INTO Sys_BaseClass VALUES ('MatChild', '物料子件', 'Materiel_ChildMat', 'rowid', 'FID:物料:Base_Materiel,FMaterielID:子件:Base_Materiel,FNumber:用量');
INSERT INTO Sys_BaseClass VALUES ('WPHours', '工序工时', 'WP_Hours', 'rowid', 'FID:工序:Base_WorkingProcedure,FWorkCenterID:工作中心:Base_WorkCenter,FMaterielID:物料:Base_Materiel,FHours:单位工时');
INSERT INTO Sys_BaseClass VALUES ('Mould', '模具', 'Base_Mould', 'FID', 'FCode:编码,FName:名称,FDisabled:禁用');
-- A report: its SQL (the project's dialect) gives the rows and, by its column names, the headings.
CREATE TABLE Sys_Report(FID TEXT PRIMARY KEY, FName TEXT NOT NULL, FSQL TEXT NOT NULL);
INSERT INTO Sys_Report VALUES ('MPSList', '排程明细表', 'Select w.FName as 工作中心,a.FStartTime as 开始时间,a.FEndTime as 结束时间,case a.FType when 0 then ''工作'' when 1 then ''维修'' when 2 then ''保养'' when 3 then ''下班'' when 4 then ''放假'' else ''其它'' end as 类型,p.FBillNo as 计划单号,o.FBillNo as 订单号,m.FName as 物料,wp.FName as 工序,md.FName as 模具,a.FNumber as 数量,a.FHours as 工时,case when a.FFinished=1 then ''完工'' when a.FStart=1 then ''开工'' else '''' end as 状态,a.FComment as 备注 from WorkCenter_MPS a left outer join Base_WorkCenter w on a.FWorkCenterID=w.FID left outer join Bill_MPSPlan_Base p on a.FPlanBillID=p.FBillID left outer join Bill_SaleOrder_Base o on a.FSaleOrderBillID=o.FBillID left outer join Base_Materiel m on a.FMaterielID=m.FID left outer join Base_WorkingProcedure wp on a.FWorkingProcedureID=wp.FID left outer join Base_Mould md on a.FMouldID=md.FID Where IsNull(a.FParentWorkCenterID,0)=0 Order by w.FCode,a.FStartTime');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (40, 0, 1, '基础资料', 'Group', '');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (41, 40, 1, '职员', 'Base', '01');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (42, 40, 2, '客户', 'Base', 'Client');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (43, 40, 3, '班次', 'Base', 'WorkClass');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (44, 40, 4, '班次时段', 'Base', 'WorkSect');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (45, 40, 5, '工作中心', 'Base', 'WorkCenter');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (46, 40, 6, '工序', 'Base', 'WP');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (47, 40, 7, '物料', 'Base', 'Mat');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (48, 40, 8, '物料工序', 'Base', 'MatWP');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (49, 40, 9, '物料子件', 'Base', 'MatChild');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (50, 40, 10, '工序工时', 'Base', 'WPHours');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (51, 40, 11, '模具', 'Base', 'Mould');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (60, 0, 1, '报表', 'Group', '');
INSERT INTO Sys_Menu(FID, FParentID, FOrder, FText, FType, FKey) VALUES (61, 60, 1, '排程明细表', 'Report', 'MPSList');
