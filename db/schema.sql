-- MiteDex database: the tables and columns the code in src/ reads and writes.
-- Identifiers are unquoted, so PostgreSQL folds them to lower case and the mixed case of the
-- project's SQL (UID, AllowedSMS, LogDate, ...) finds them.

-- One column per public field of UserDetails (src/clsdb.vb): PopulateUser reads each by name.
-- Registered and LastModified hold the text the code formats ("dd-MMM-yyyy hh:mm" or Now as
-- text), not a date. UID is 16 long, as the @UserId parameter of CreditAcc is.
create table users (
    uid              varchar(16) primary key,
    owner            varchar(16),
    pin              varchar(50),
    emailaddr        varchar(100),
    sourceaddr       varchar(20),
    smorigname       varchar(50),
    allowedsms       int not null default 0,
    maxallowedsms    int not null default 0,
    access           int not null default 0,
    sendnotification varchar(10),
    notifmsisdn      varchar(20),
    a                varchar(50),
    registered       varchar(50),
    lastmodified     varchar(50),
    subuser          varchar(50),
    details          varchar(255)
);

-- Unit transfers between accounts; id is the reference number InsertUnitHistory returns.
create table transferhistory (
    id              serial primary key,
    transferfrom    varchar(16),
    transferto      varchar(16),
    transferedunits int,
    dateoftransfer  timestamp,
    interface       varchar(20)
);

-- Written by the SMS gateway, read by the history reports.
-- status 0: sent; any other value: failed.
create table sentsms (
    id      serial primary key,
    uid     varchar(16),
    source  varchar(20),
    dest    varchar(20),
    sms     varchar(1000),
    appname varchar(50),
    logdate timestamp,
    status  int
);

-- status is null for a message the reports list.
create table receivedsms (
    msisdn   varchar(20),
    destadr  varchar(20),
    sms      varchar(1000),
    received timestamp,
    status   int
);

create table receipts (
    source   varchar(20),
    dest     varchar(20),
    msg_id   varchar(50),
    received timestamp
);

-- Competition services. begint and endt hold the text typed in the grid (any text IsDate
-- accepts, "12-12-06 00:00" for a new row), written back as quoted literals.
create table compsetup (
    id       serial primary key,
    uid      varchar(16),
    compname varchar(50),
    begint   varchar(50),
    endt     varchar(50),
    smsreply varchar(1000),
    sendref  varchar(10)
);

create table competition (
    compname varchar(50),
    msisdn   varchar(20),
    answer   varchar(1000),
    dt       timestamp
);

-- Voting services; begint and endt as in compsetup.
create table votesetup (
    id               serial primary key,
    uid              varchar(16),
    voteid           varchar(50),
    begint           varchar(50),
    endt             varchar(50),
    smsreply         varchar(1000),
    replyifnotinlist varchar(1000)
);

create table votes (
    voteid varchar(50),
    name   varchar(100),
    cnt    int
);
