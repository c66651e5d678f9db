-- Tables of the receipt prints (PostgreSQL); safe to apply again.
CREATE TABLE IF NOT EXISTS hospital (
    mh_code     varchar(10) PRIMARY KEY,
    mhc_name    varchar(100) NOT NULL,
    mhc_address varchar(200),
    mhc_phone   varchar(40),
    mhn_decimal integer NOT NULL DEFAULT 2
);

-- the insurer or company a receipt is collected from
CREATE TABLE IF NOT EXISTS customer (
    cu_code  varchar(10) PRIMARY KEY,
    cuc_name varchar(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS patient (
    pt_no      varchar(20) PRIMARY KEY,
    ptc_ptname varchar(100) NOT NULL,
    ptd_dob    date,
    ptc_sex    char(1),
    ptc_loadd1 varchar(100),
    ptc_loadd2 varchar(100),
    ptc_loadd3 varchar(100),
    ptc_loadd4 varchar(100),
    ptc_mobile varchar(20),
    ptc_pan    varchar(10)
);

CREATE TABLE IF NOT EXISTS receipt (
    rpc_slno       integer PRIMARY KEY,
    mh_code        varchar(10) NOT NULL REFERENCES hospital,
    rc_no          varchar(20) NOT NULL,
    rcd_date       date NOT NULL,
    cu_code        varchar(10) NOT NULL REFERENCES customer,
    pt_no          varchar(20) REFERENCES patient,
    rcn_cash       numeric(14,2) NOT NULL DEFAULT 0,
    rcn_chk        numeric(14,2) NOT NULL DEFAULT 0,
    rcn_card       numeric(14,2) NOT NULL DEFAULT 0,
    rcn_dd         numeric(14,2) NOT NULL DEFAULT 0,
    rcn_neft       numeric(14,2) NOT NULL DEFAULT 0,
    rcn_tds        numeric(14,2),
    rcc_chqddno    varchar(30),   -- cheque, card or DD number
    rcd_chqdddate  date,
    rcc_accno      varchar(30),
    rcc_bank       varchar(100),  -- bank that issued the cheque, card or DD
    rcc_hosbank    varchar(100),  -- hospital's bank it went into
    rcc_neftrefno  varchar(30),
    rcd_neftdate   date,
    rcc_neftbank   varchar(100),
    rcf_remarks    varchar(200),
    rcc_patientadvance char(1) NOT NULL DEFAULT 'N',
    usc_name       varchar(60),   -- user who made the receipt
    cnc_desc       varchar(60)    -- counter
);

-- the bills a receipt settles
CREATE TABLE IF NOT EXISTS receipt_bill (
    rpc_slno     integer NOT NULL REFERENCES receipt,
    billno       varchar(20) NOT NULL,
    billdesc     varchar(100),
    billdate     date,
    pt_no        varchar(20) REFERENCES patient,
    rcn_amount   numeric(14,2) NOT NULL DEFAULT 0,
    rdn_discount numeric(14,2) NOT NULL DEFAULT 0,
    rsn_tds      numeric(14,2) NOT NULL DEFAULT 0,
    PRIMARY KEY (rpc_slno, billno)
);

CREATE TABLE IF NOT EXISTS refund (
    rf_slno     integer PRIMARY KEY,
    rpc_slno    integer NOT NULL REFERENCES receipt,
    rfd_date    date NOT NULL,
    rfn_cash    numeric(14,2) NOT NULL DEFAULT 0,
    rfn_chk     numeric(14,2) NOT NULL DEFAULT 0,
    rfn_card    numeric(14,2) NOT NULL DEFAULT 0,
    rfn_dd      numeric(14,2) NOT NULL DEFAULT 0,
    rfc_chqddno varchar(30),
    rfc_hosbank varchar(100),   -- hospital's bank it was paid from
    usc_name    varchar(60)     -- user who made the refund
);
