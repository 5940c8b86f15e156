-- The local store Template.SELDAREX, which Start_Load copies to Data.SELDAREX. The build makes it
-- from this file. Yes/No fields are BIT, Long fields INT, Currency fields DECIMAL, dates DATETIME
-- and Text fields TEXT, compared without regard to case as Jet compares them.

-- Spread orders held on the workstation until the legs are sent (frmOrderSpread, compSpreadMon).
CREATE TABLE SpreadOrders (
    TranId INTEGER PRIMARY KEY AUTOINCREMENT,
    BadlaType TEXT COLLATE NOCASE,
    SpreadSeriesId INT,
    NrMthSeriesId INT,
    NrMthSeriesPrice DECIMAL,
    FrMthSeriesId INT,
    FrMthSeriesPrice DECIMAL,
    Qty INT,
    RemQty INT,
    Price DECIMAL,
    ClientType TEXT COLLATE NOCASE,
    ClientCode TEXT COLLATE NOCASE,
    Retention TEXT COLLATE NOCASE,
    Days INT,
    OrdType TEXT COLLATE NOCASE,
    OrdDateTime DATETIME,
    UnderProcessFlag BIT,
    TraderCode TEXT COLLATE NOCASE,
    MemberCode TEXT COLLATE NOCASE,
    OrderId TEXT COLLATE NOCASE,
    LastGroupNo INT,
    DelFlag BIT
);

-- The leg orders sent for each spread order (ParTranId), one group per match.
CREATE TABLE OrderLog (
    TranId INTEGER PRIMARY KEY AUTOINCREMENT,
    ParTranId INT,
    OrderTime DATETIME,
    OrderType INT,
    SeriesId INT,
    BuyORSell TEXT COLLATE NOCASE,
    OrdQty INT,
    Price DECIMAL,
    TradeQty INT,
    OrderId TEXT COLLATE NOCASE,
    GroupId INT
);

-- The last order number given out for each spread series.
CREATE TABLE GenSrl (
    SeriesId INT,
    LastNo INT
);

-- The day the store was last rolled over to; one row.
CREATE TABLE DefSetup (
    DateToday DATETIME
);
INSERT INTO DefSetup (DateToday) VALUES ('2000-01-01 00:00:00');
