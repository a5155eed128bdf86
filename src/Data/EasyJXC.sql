-- The EasyJXC database for PostgreSQL 15, run by EasyUser.InstallDB on a new database.
-- The program's SQL texts run on it unchanged through the SQL Server stand-in (stubs/TdsServer).

create function isnull(a anycompatible, b anycompatible) returns anycompatible language sql immutable as 'select coalesce(a, b)';
create function getdate() returns timestamp language sql stable as 'select localtimestamp(0)';

-- Framework tables: users, rights, shared values, custom data, filter parameter sets, account sets, keys.
create table t_User (FUserID int primary key, FName varchar(50) not null, FRealName varchar(50), FPassword varchar(50) default '', FAdmin int default 0);
create table t_UserRight (FUserID int, FRight varchar(100));
create table t_PublicValue (FKey varchar(100) primary key, FValue varchar(255));
create table t_CustomData (FName varchar(50) primary key, FSQL text);
create table t_WhereParameter (FSetName varchar(50), FName varchar(50), FValue varchar(50), FDescript varchar(100), FIndex int);
create table t_AccountSet (FDBName varchar(100), FEndDate date);
create table t_DBKey (FTableName varchar(100), FFieldName varchar(50), FMaxKey varchar(50) default '');
create table t_m_form (FTemplateID varchar(50) primary key, FTemplateName varchar(50), FClass int default 0, FVisible int default 1, FUpdateTableName varchar(100) default '', FIndex int, FMaxKey varchar(50) default '');
create table t_m_ctl_base (FTemplateID varchar(50), FFieldName varchar(50));
create table t_ItemClass (FItemClassID varchar(50) primary key, FName varchar(50), FSQLTableName varchar(100));
create table t_m_DBTable (FSQLTableName varchar(100));
create table t_Item (FItemID int, FItemClassID varchar(50), FName varchar(100));
create table t_ItemGroup (FGroupID int, FItemClassID varchar(50), FName varchar(100));
create table t_Message (FID int, FText varchar(255));
create table t_LockData (FID int, FTableName varchar(100));
create table t_OperateLog (FID int, FText varchar(255));
create table t_r_syspara (FKey varchar(50) primary key, FValue varchar(255));
create table Period (FPeriod varchar(6) primary key, FYear int, FMonth int, FStartDate date, FEndDate date, FCreateDate timestamp, FCreator varchar(50));

-- Base data.
create table Base_Client (FID int primary key, FCode varchar(50), FName varchar(100), FShortName varchar(100), FName_Spell varchar(100), FDisabled int default 0,
  FUnApportionPayMoney numeric default 0, FUnApportionGatherMoney numeric default 0,
  FInitPayable numeric default 0, FLessPayable numeric default 0, FInitReceivable numeric default 0, FLessReceivable numeric default 0,
  FInitBorrow numeric default 0, FLessBorrow numeric default 0, FInitLend numeric default 0, FLessLend numeric default 0);
create table Base_Storage (FID int primary key, FCode varchar(50), FName varchar(100), FName_Spell varchar(100), FDisabled int default 0);
create table Base_Materiel (FID int primary key, FCode varchar(50), FName varchar(100), FName_Spell varchar(100), FDisabled int default 0);
create table Base_Account (FID int primary key, FCode varchar(50), FName varchar(100), FName_Spell varchar(100), FDisabled int default 0, FInitMoney numeric default 0, FMoney numeric default 0);
create table Base_Expense (FID int primary key, FCode varchar(50), FName varchar(100), FName_Spell varchar(100));
create table Base_IncomeType (FID int primary key, FCode varchar(50), FName varchar(100), FName_Spell varchar(100));
create table Base_Comment (FID int primary key, FCode varchar(50), FName varchar(100), FName_Spell varchar(100));
create table Materiel_Stock (FMaterielID int, FStorageID int, FInitNumber numeric default 0, FInitMoney numeric default 0, FStockNumber numeric default 0, FStockMoney numeric default 0, primary key (FMaterielID, FStorageID));
create table Materiel_Stock_Check (FMaterielID int, FStorageID int, FDate date, FStockNumber numeric, FStockMoney numeric);

-- Bills: a base and a detail table each.
create table Bill_StockInput_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FProviderID int, FStorageID int, FAccountID int default 0, FMoney numeric default 0, FPayMoney numeric default 0, FCurPayMoney numeric default 0, FPayBillID int default 0);
create table Bill_StockInput_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FPrice numeric, FMoney numeric);
create table Bill_SaleOutput_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FClientID int, FStorageID int, FAccountID int default 0, FMoney numeric default 0, FGatherMoney numeric default 0, FCurGatherMoney numeric default 0, FGatherBillID int default 0);
create table Bill_SaleOutput_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FPrice numeric, FMoney numeric, FCostPrice numeric, FCostMoney numeric);
create table Bill_StockPay_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FProviderID int, FAccountID int, FType int default 1, FMoney numeric default 0, FComment varchar(255));
create table Bill_StockPay_Detail (FBillID int, FOrder int, FStockInputBillID int, FInputMoney numeric, FPayMoney numeric, FLessMoney numeric, FMoney numeric);
create table Bill_SaleGather_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FClientID int, FAccountID int, FType int default 1, FMoney numeric default 0, FComment varchar(255));
create table Bill_SaleGather_Detail (FBillID int, FOrder int, FSaleOutBillID int, FSaleMoney numeric, FGatherMoney numeric, FLessMoney numeric, FMoney numeric);
create table Bill_StorageCheck_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FStorageID int, FLossBillID int default 0);
create table Bill_StorageCheck_Detail (FBillID int, FOrder int, FMaterielID int, FAccountNumber numeric, FAccountMoney numeric, FStockNumber numeric, FStockMoney numeric, FMarginNumber numeric, FMarginMoney numeric, FPrice numeric);
create table Bill_StorageCheckInput_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FStorageID int);
create table Bill_StorageCheckInput_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FMoney numeric);
create table Bill_Loss_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FStorageID int, FRemark varchar(255));
create table Bill_Loss_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FPrice numeric, FMoney numeric);
create table Bill_Move_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FStorageOutID int, FStorageInID int);
create table Bill_Move_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FPrice numeric, FMoney numeric);
create table Bill_TJD_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FStorageID int);
create table Bill_TJD_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FMoney numeric);
create table Bill_StockOrder_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FProviderID int);
create table Bill_StockOrder_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FPrice numeric, FMoney numeric);
create table Bill_SaleOrder_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FClientID int);
create table Bill_SaleOrder_Detail (FBillID int, FOrder int, FMaterielID int, FNumber numeric, FPrice numeric, FMoney numeric);
create table Bill_Borrow_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FClientID int, FAccountID int, FDirection varchar(20), FMoney numeric default 0);
create table Bill_Borrow_Detail (FBillID int, FOrder int, FComment varchar(255));
create table Bill_Lend_Base (FBillID int primary key, FBillNo varchar(50), FBillType varchar(50), FDate date, FCheck1 int default 0, FDisabled int default 0, FPeriod varchar(6) default '000000', FMaker varchar(50), FMakeDate date, FChecker1 varchar(50), FCheckDate1 date,
  FClientID int, FAccountID int, FDirection varchar(20), FMoney numeric default 0);
create table Bill_Lend_Detail (FBillID int, FOrder int, FComment varchar(255));

-- Sync triggers: a change of an opening figure moves the matching current figure by the same amount,
-- unless the same statement sets the current figure itself.
create function t_I_SynEditOnMaterielStock() returns trigger language plpgsql as $$
begin
  if tg_op = 'INSERT' then
    new.FStockNumber := coalesce(new.FInitNumber, 0); new.FStockMoney := coalesce(new.FInitMoney, 0);
  else
    if new.FStockNumber is not distinct from old.FStockNumber then new.FStockNumber := coalesce(new.FStockNumber, 0) + coalesce(new.FInitNumber, 0) - coalesce(old.FInitNumber, 0); end if;
    if new.FStockMoney is not distinct from old.FStockMoney then new.FStockMoney := coalesce(new.FStockMoney, 0) + coalesce(new.FInitMoney, 0) - coalesce(old.FInitMoney, 0); end if;
  end if;
  return new;
end $$;
create trigger t_I_SynEditOnMaterielStock before insert or update on Materiel_Stock for each row execute function t_I_SynEditOnMaterielStock();

create function t_I_SynEditOnClient() returns trigger language plpgsql as $$
begin
  if tg_op = 'INSERT' then
    new.FLessPayable := coalesce(new.FInitPayable, 0); new.FLessReceivable := coalesce(new.FInitReceivable, 0);
    new.FLessBorrow := coalesce(new.FInitBorrow, 0); new.FLessLend := coalesce(new.FInitLend, 0);
  else
    if new.FLessPayable is not distinct from old.FLessPayable then new.FLessPayable := coalesce(new.FLessPayable, 0) + coalesce(new.FInitPayable, 0) - coalesce(old.FInitPayable, 0); end if;
    if new.FLessReceivable is not distinct from old.FLessReceivable then new.FLessReceivable := coalesce(new.FLessReceivable, 0) + coalesce(new.FInitReceivable, 0) - coalesce(old.FInitReceivable, 0); end if;
    if new.FLessBorrow is not distinct from old.FLessBorrow then new.FLessBorrow := coalesce(new.FLessBorrow, 0) + coalesce(new.FInitBorrow, 0) - coalesce(old.FInitBorrow, 0); end if;
    if new.FLessLend is not distinct from old.FLessLend then new.FLessLend := coalesce(new.FLessLend, 0) + coalesce(new.FInitLend, 0) - coalesce(old.FInitLend, 0); end if;
  end if;
  return new;
end $$;
create trigger t_I_SynEditOnClient before insert or update on Base_Client for each row execute function t_I_SynEditOnClient();

create function t_I_SynEditOnAccount() returns trigger language plpgsql as $$
begin
  if tg_op = 'INSERT' then
    new.FMoney := coalesce(new.FInitMoney, 0);
  else
    if new.FMoney is not distinct from old.FMoney then new.FMoney := coalesce(new.FMoney, 0) + coalesce(new.FInitMoney, 0) - coalesce(old.FInitMoney, 0); end if;
  end if;
  return new;
end $$;
create trigger t_I_SynEditOnAccount before insert or update on Base_Account for each row execute function t_I_SynEditOnAccount();

-- Approved, not voided movements. Stock: opening (dated 1900-01-01), inputs in, outputs out at cost,
-- losses by sign, moves out of one storage into the other, price adjustments in money. FIn marks what
-- comes in at its own price.
create view v_Materiel_Move as
  select FMaterielID, FStorageID, date '1900-01-01' as FDate, FInitNumber as FNumber, FInitMoney as FMoney, 1 as FIn from Materiel_Stock
  union all select b.FMaterielID, a.FStorageID, a.FDate, b.FNumber, b.FMoney, 1 from Bill_StockInput_Base a join Bill_StockInput_Detail b on a.FBillID = b.FBillID where a.FCheck1 = 1 and a.FDisabled = 0
  union all select b.FMaterielID, a.FStorageID, a.FDate, -b.FNumber, -coalesce(b.FCostMoney, 0), 0 from Bill_SaleOutput_Base a join Bill_SaleOutput_Detail b on a.FBillID = b.FBillID where a.FCheck1 = 1 and a.FDisabled = 0
  union all select b.FMaterielID, a.FStorageID, a.FDate, b.FNumber, b.FMoney, 1 from Bill_Loss_Base a join Bill_Loss_Detail b on a.FBillID = b.FBillID where a.FCheck1 = 1 and a.FDisabled = 0
  union all select b.FMaterielID, a.FStorageOutID, a.FDate, -b.FNumber, -b.FMoney, 0 from Bill_Move_Base a join Bill_Move_Detail b on a.FBillID = b.FBillID where a.FCheck1 = 1 and a.FDisabled = 0
  union all select b.FMaterielID, a.FStorageInID, a.FDate, b.FNumber, b.FMoney, 1 from Bill_Move_Base a join Bill_Move_Detail b on a.FBillID = b.FBillID where a.FCheck1 = 1 and a.FDisabled = 0
  union all select b.FMaterielID, a.FStorageID, a.FDate, 0, b.FMoney, 1 from Bill_TJD_Base a join Bill_TJD_Detail b on a.FBillID = b.FBillID where a.FCheck1 = 1 and a.FDisabled = 0;

-- Partners' money by kind: Pay (payables), Gather (receivables), Borrow, Lend; accounts' cash and bank.
create view v_Client_Move as
  select FID as FClientID, date '1900-01-01' as FDate, 'Pay' as FKind, FInitPayable as FMoney from Base_Client
  union all select FID, date '1900-01-01', 'Gather', FInitReceivable from Base_Client
  union all select FID, date '1900-01-01', 'Borrow', FInitBorrow from Base_Client
  union all select FID, date '1900-01-01', 'Lend', FInitLend from Base_Client
  union all select FProviderID, FDate, 'Pay', FMoney from Bill_StockInput_Base where FCheck1 = 1 and FDisabled = 0
  union all select FProviderID, FDate, 'Pay', -FMoney from Bill_StockPay_Base where FCheck1 = 1 and FDisabled = 0
  union all select FClientID, FDate, 'Gather', FMoney from Bill_SaleOutput_Base where FBillType = 'SaleOutput' and FCheck1 = 1 and FDisabled = 0
  union all select FClientID, FDate, 'Gather', -FMoney from Bill_SaleGather_Base where FCheck1 = 1 and FDisabled = 0
  union all select FClientID, FDate, 'Borrow', case when FDirection = '借入款' then FMoney else -FMoney end from Bill_Borrow_Base where FCheck1 = 1 and FDisabled = 0
  union all select FClientID, FDate, 'Lend', case when FDirection = '借出款' then FMoney else -FMoney end from Bill_Lend_Base where FCheck1 = 1 and FDisabled = 0;

create view v_Account_Move as
  select FID as FAccountID, date '1900-01-01' as FDate, FInitMoney as FMoney from Base_Account
  union all select FAccountID, FDate, FMoney from Bill_SaleGather_Base where FCheck1 = 1 and FDisabled = 0
  union all select FAccountID, FDate, -FMoney from Bill_StockPay_Base where FCheck1 = 1 and FDisabled = 0
  union all select FAccountID, FDate, case when FDirection = '借入款' then FMoney else -FMoney end from Bill_Borrow_Base where FCheck1 = 1 and FDisabled = 0
  union all select FAccountID, FDate, case when FDirection = '借出款' then -FMoney else FMoney end from Bill_Lend_Base where FCheck1 = 1 and FDisabled = 0;

-- The procedures. @ID 0 and @NodeKey '' select all; Before_ is the balance before startDate, Less_ up to endDate.
create function GET_Materiel_InOut(id int, nodekey text, stockid int, startdate timestamp, enddate timestamp)
returns table (FMaterielID int, Before_Number numeric, Before_Money numeric, Less_Number numeric, Less_Money numeric) language sql stable as $$
  select m.FMaterielID, sum(case when m.FDate < startdate then m.FNumber else 0 end), sum(case when m.FDate < startdate then m.FMoney else 0 end),
    sum(case when m.FDate <= enddate then m.FNumber else 0 end), sum(case when m.FDate <= enddate then m.FMoney else 0 end)
  from v_Materiel_Move m join Base_Materiel c on c.FID = m.FMaterielID
  where m.FStorageID = stockid and (id = 0 or c.FID = id) and (nodekey = '' or c.FCode like nodekey || '%')
  group by m.FMaterielID order by m.FMaterielID $$;

create function Client_InOut(kind text, id int, nodekey text, customfilter text, startdate timestamp, enddate timestamp)
returns table (FID int, Before_LessMoney numeric, Less_Money numeric) language plpgsql stable as $$
begin
  return query execute 'select m.FClientID, sum(case when m.FDate < $4 then m.FMoney else 0 end), sum(case when m.FDate <= $5 then m.FMoney else 0 end)
    from v_Client_Move m join Base_Client on Base_Client.FID = m.FClientID
    where m.FKind = $1 and ($2 = 0 or Base_Client.FID = $2) and ($3 = '''' or Base_Client.FCode like $3 || ''%'') and (' || coalesce(nullif(customfilter, ''), 'true') || ')
    group by m.FClientID order by m.FClientID' using kind, id, nodekey, startdate, enddate;
end $$;

create function GET_Pay_InOut(id int, nodekey text, customfilter text, startdate timestamp, enddate timestamp)
returns table (FProviderID int, Before_LessMoney numeric, Less_Money numeric) language sql stable as $$ select * from Client_InOut('Pay', id, nodekey, customfilter, startdate, enddate) $$;
create function GET_Gather_InOut(id int, nodekey text, customfilter text, startdate timestamp, enddate timestamp)
returns table (FClientID int, Before_LessMoney numeric, Less_Money numeric) language sql stable as $$ select * from Client_InOut('Gather', id, nodekey, customfilter, startdate, enddate) $$;
create function GET_Borrow_InOut(id int, nodekey text, customfilter text, startdate timestamp, enddate timestamp)
returns table (FClientID int, Before_LessMoney numeric, Less_Money numeric) language sql stable as $$ select * from Client_InOut('Borrow', id, nodekey, customfilter, startdate, enddate) $$;
create function GET_Lend_InOut(id int, nodekey text, customfilter text, startdate timestamp, enddate timestamp)
returns table (FClientID int, Before_LessMoney numeric, Less_Money numeric) language sql stable as $$ select * from Client_InOut('Lend', id, nodekey, customfilter, startdate, enddate) $$;

create function GET_Account_InOut(id int, nodekey text, startdate timestamp, enddate timestamp)
returns table (FAccountID int, Before_LessMoney numeric, Less_Money numeric) language sql stable as $$
  select m.FAccountID, sum(case when m.FDate < startdate then m.FMoney else 0 end), sum(case when m.FDate <= enddate then m.FMoney else 0 end)
  from v_Account_Move m join Base_Account c on c.FID = m.FAccountID
  where (id = 0 or c.FID = id) and (nodekey = '' or c.FCode like nodekey || '%')
  group by m.FAccountID order by m.FAccountID $$;

-- The period's weighted-average cost price of each material in each storage (balance before the start
-- plus what came in during the range), written into the cost columns of the range's outgoing rows.
create function ReCalculatePrice(startdate timestamp, enddate timestamp) returns void language sql as $$
  update Bill_SaleOutput_Detail d set FCostPrice = round(c.FPrice, 4), FCostMoney = round(d.FNumber * c.FPrice, 2)
  from Bill_SaleOutput_Base a,
    (select FMaterielID, FStorageID, sum(FMoney) / sum(FNumber) as FPrice from v_Materiel_Move
      where FDate < startdate or (FIn = 1 and FDate <= enddate) group by FMaterielID, FStorageID having sum(FNumber) <> 0) c
  where a.FBillID = d.FBillID and a.FDate between startdate and enddate and c.FMaterielID = d.FMaterielID and c.FStorageID = a.FStorageID $$;

-- The rows the framework and the program look up.
insert into Period (FPeriod, FYear, FMonth, FStartDate) values ('000000', 0, 0, date_trunc('month', current_date));
insert into t_r_syspara (FKey, FValue) values ('PeriodDay', '0');
insert into t_User (FUserID, FName, FRealName, FPassword, FAdmin) values (1, 'admin', '系统管理员', '', 1), (2, 'user', '普通用户', '', 0);
insert into t_m_form (FTemplateID, FTemplateName, FUpdateTableName, FIndex) values
  ('StockOrder', '采购订单', 'Bill_StockOrder_Base', 1), ('StockInput', '采购入库单', 'Bill_StockInput_Base', 2), ('StockPay', '付款单', 'Bill_StockPay_Base', 3),
  ('SaleOrder', '销售订单', 'Bill_SaleOrder_Base', 4), ('SaleOutput', '销售出库单', 'Bill_SaleOutput_Base', 5), ('SaleGather', '收款单', 'Bill_SaleGather_Base', 6),
  ('YieldOutput', '生产领料单', 'Bill_SaleOutput_Base', 7), ('OtherOutput', '其他出库单', 'Bill_SaleOutput_Base', 8), ('MoveBill', '调拨单', 'Bill_Move_Base', 9),
  ('TJD', '调价单', 'Bill_TJD_Base', 10), ('CheckInput', '盘点录入单', 'Bill_StorageCheckInput_Base', 11), ('CheckBill', '盘点单', 'Bill_StorageCheck_Base', 12),
  ('LossBill', '损溢单', 'Bill_Loss_Base', 13), ('Borrow', '借入还款单', 'Bill_Borrow_Base', 14), ('Lend', '借出收回单', 'Bill_Lend_Base', 15);
insert into t_m_ctl_base (FTemplateID, FFieldName) select FTemplateID, 'FDate' from t_m_form;
insert into t_m_ctl_base (FTemplateID, FFieldName) select FTemplateID, 'FPeriod' from t_m_form where FTemplateID not in ('StockOrder', 'SaleOrder', 'CheckInput');
insert into t_ItemClass (FItemClassID, FName, FSQLTableName) values ('Client', '往来单位', 'Base_Client'), ('02', '仓库', 'Base_Storage'), ('04', '商品', 'Base_Materiel'),
  ('Account', '帐户', 'Base_Account'), ('Expense', '费用类别', 'Base_Expense'), ('IncomeType', '收入类别', 'Base_IncomeType'), ('Comment', '常用摘要', 'Base_Comment');
insert into t_m_DBTable (FSQLTableName) select FUpdateTableName from t_m_form group by FUpdateTableName union all select replace(FUpdateTableName, '_Base', '_Detail') from t_m_form group by FUpdateTableName;
insert into t_CustomData (FName, FSQL) values
  ('StockOrderData', 'Select a.FProviderID, a.FBillNo as FOrderBillNo, b.FMaterielID, b.FNumber, b.FPrice, b.FMoney from Bill_StockOrder_Base a join Bill_StockOrder_Detail b on a.FBillID = b.FBillID Where a.FCheck1 = 1 And a.FDisabled = 0'),
  ('SaleOrderData', 'Select a.FClientID, a.FBillNo as FOrderBillNo, b.FMaterielID, b.FNumber, b.FPrice, b.FMoney from Bill_SaleOrder_Base a join Bill_SaleOrder_Detail b on a.FBillID = b.FBillID Where a.FCheck1 = 1 And a.FDisabled = 0'),
  ('PointStock', 'Select a.FStorageID, a.FMaterielID, a.FStockNumber as FAccountNumber, a.FStockMoney as FAccountMoney from Materiel_Stock_Check a');
insert into t_WhereParameter (FSetName, FName, FDescript, FIndex)
  select s, p, '', i from unnest(array['PeriodFilter', 'ExpensesDetail', 'Total', 'AccountTotal', 'Get_Borrow_InOut', 'Get_Lend_InOut', 'GatherTotal', 'PayTotal']) s,
    (values ('@startDate', 1), ('@endDate', 2)) v(p, i);
