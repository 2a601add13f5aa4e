-- The store database's tables that AP309 reads, on PostgreSQL.
-- Text columns default to '' as the sales system writes them; TypeNo is numeric since the
-- reports compare it with numbers; dates are date, FileDate a timestamp, times 'HH:mm:ss' text.
DROP TABLE IF EXISTS ORDERI, MENUITEM, MENUTYPE, PRODI, PRODRPT, OCHECK, TBLINFO, RPTTIMESET, CODETBL;

CREATE TABLE ORDERI (
    RNo         serial PRIMARY KEY,
    OrderDate   date,
    OPDate      date,
    OrderTime   varchar(8)    DEFAULT '',
    FileDate    timestamp,
    TypeNo      numeric,
    ItemName    varchar(60)   DEFAULT '',
    ItemCode    varchar(20)   DEFAULT '',
    ItemType    varchar(4)    DEFAULT '',
    PriceType   varchar(4)    DEFAULT '',
    PriceCap    varchar(30)   DEFAULT '',
    Price       numeric       DEFAULT 0,
    Qty         numeric       DEFAULT 0,
    Amt         numeric       DEFAULT 0,
    Remark      varchar(60)   DEFAULT '',
    RefKPType   varchar(4)    DEFAULT '',
    RefCheckNo  varchar(20)   DEFAULT '',
    OrderPID    varchar(20)   DEFAULT '',
    OrderUserID varchar(20)   DEFAULT '',
    TblName     varchar(20)   DEFAULT '',
    KPort       varchar(20)   DEFAULT '',
    DelMark     varchar(4)    DEFAULT '',
    ServType    varchar(20)   DEFAULT ''
);

CREATE TABLE MENUTYPE (
    RNo         serial,
    TypeNo      numeric PRIMARY KEY,
    TypeName    varchar(40)   DEFAULT '',
    Price1Cap   varchar(20)   DEFAULT '',
    Price2Cap   varchar(20)   DEFAULT '',
    Price3Cap   varchar(20)   DEFAULT '',
    Remark      varchar(60)   DEFAULT ''
);

CREATE TABLE MENUITEM (
    TypeNo      numeric,
    ItemNo      integer,
    ItemName    varchar(60)   DEFAULT '',
    Price1      numeric       DEFAULT 0,
    Price2      numeric       DEFAULT 0,
    Price3      numeric       DEFAULT 0,
    KPType      varchar(4)    DEFAULT '',
    ItemType    varchar(4)    DEFAULT '',
    Remark      varchar(60)   DEFAULT ''
);

-- Kitchen stock lines: PriceType '4' is waste, PriceCap 轉入 / 轉出 a transfer.
CREATE TABLE PRODI (
    OPDate      date,
    ItemName    varchar(60)   DEFAULT '',
    PriceType   varchar(4)    DEFAULT '',
    PriceCap    varchar(30)   DEFAULT '',
    Qty         numeric       DEFAULT 0,
    Amt         numeric       DEFAULT 0,
    Remark      varchar(60)   DEFAULT ''
);

-- Daily production report: quantities transferred in, out, and taken off the menu (sold out).
CREATE TABLE PRODRPT (
    ProdDate    date,
    ItemName    varchar(60)   DEFAULT '',
    Price       numeric       DEFAULT 0,
    InQty       numeric       DEFAULT 0,
    OutQty      numeric       DEFAULT 0,
    OdQty       numeric       DEFAULT 0
);

CREATE TABLE OCHECK (
    CheckNo     varchar(20) PRIMARY KEY,
    CheckDate   date,
    BillTime    varchar(8)    DEFAULT '',
    CheckAmt    numeric       DEFAULT 0,
    Discount    numeric       DEFAULT 0,
    CustTotal   numeric       DEFAULT 0,
    VIPNo       varchar(20)   DEFAULT '',
    Remark      varchar(60)   DEFAULT ''
);

CREATE TABLE TBLINFO (
    TblName     varchar(20) PRIMARY KEY,
    TblType     varchar(20)   DEFAULT '',
    AreaNo      numeric       DEFAULT 0
);

-- Report time slots, 'HH:mm'.
CREATE TABLE RPTTIMESET (
    ListNo      integer,
    RptTimeName varchar(20)   DEFAULT '',
    TimeB       varchar(5)    DEFAULT '',
    TimeE       varchar(5)    DEFAULT '',
    Remark      varchar(60)   DEFAULT ''
);

-- Code descriptions: KPTYPE (kitchen departments), FREETYPE (complimentary reasons).
CREATE TABLE CODETBL (
    CodeType    varchar(20),
    CodeNo      varchar(20),
    Dscp        varchar(60)   DEFAULT '',
    PRIMARY KEY (CodeType, CodeNo)
);
