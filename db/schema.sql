-- Tables that the discharge bill payee allocation page reads and writes, and the settings it needs.
-- Run as often as you like: it creates what is missing and leaves data in place.

CREATE TABLE IF NOT EXISTS hospital (
    mh_code text PRIMARY KEY,
    mhc_name text NOT NULL,
    mhn_decimal int NOT NULL DEFAULT 2
);

CREATE TABLE IF NOT EXISTS users (
    us_code text PRIMARY KEY,
    usc_name text NOT NULL,
    mh_code text NOT NULL REFERENCES hospital,
    cn_code text NOT NULL DEFAULT ''
);

-- Menu rights of a user (CMENU_UNIQUEID such as ALLOW_PAYEEALLOC_DELETE) in a module.
CREATE TABLE IF NOT EXISTS usermenu (
    mh_code text NOT NULL REFERENCES hospital,
    us_code text NOT NULL REFERENCES users,
    cmenu_module text NOT NULL,
    cmenu_uniqueid text NOT NULL,
    PRIMARY KEY (mh_code, us_code, cmenu_module, cmenu_uniqueid)
);

CREATE TABLE IF NOT EXISTS customer (
    cu_code text PRIMARY KEY,
    cuc_name text NOT NULL,
    cun_creditlimit numeric NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS ipparam (
    mh_code text PRIMARY KEY REFERENCES hospital,
    ipn_netdecround int NOT NULL DEFAULT 2,
    ipn_crdecround int NOT NULL DEFAULT 2,
    ipc_allocsettlementpopup char(1) NOT NULL DEFAULT 'N',
    ipc_alloc_defadvsel char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE IF NOT EXISTS opparam (
    opc_payroll text NOT NULL DEFAULT 'N',
    opc_staffcrcocode text REFERENCES customer
);

CREATE TABLE IF NOT EXISTS patient (
    pt_no text PRIMARY KEY,
    ptc_name text NOT NULL
);

CREATE TABLE IF NOT EXISTS hospinsurance (
    hic_slno text PRIMARY KEY,
    hin_maxlimit numeric NOT NULL DEFAULT 0,
    hin_usedamt numeric NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS admission (
    ip_no text PRIMARY KEY,
    pt_no text NOT NULL REFERENCES patient,
    cu_code text REFERENCES customer,
    hic_slno text REFERENCES hospinsurance,
    ipc_insclaim text
);

CREATE TABLE IF NOT EXISTS dischargebill (
    dmc_slno text PRIMARY KEY,
    dm_no text NOT NULL,
    mh_code text NOT NULL REFERENCES hospital,
    ip_no text NOT NULL REFERENCES admission,
    dmd_prepareddt timestamp NOT NULL,
    dmd_date timestamp,
    dmn_netamt numeric NOT NULL DEFAULT 0,
    dmn_salestaxch numeric NOT NULL DEFAULT 0,
    dmn_salestaxcr numeric NOT NULL DEFAULT 0,
    dmn_cessch numeric NOT NULL DEFAULT 0,
    dmn_cesscr numeric NOT NULL DEFAULT 0,
    dmn_credit numeric NOT NULL DEFAULT 0,
    dmn_finalcredit numeric NOT NULL DEFAULT 0,
    dmn_ptpayable numeric NOT NULL DEFAULT 0,
    dmn_finalptpayable numeric NOT NULL DEFAULT 0,
    dmn_advancech numeric NOT NULL DEFAULT 0,
    dmn_recvd numeric NOT NULL DEFAULT 0,
    dmc_cacr char(1),
    dmc_allocremarks text,
    dmc_insclaim text,
    dmc_claimsubmitted char(1) NOT NULL DEFAULT 'N'
);

-- A bill held open for editing by a user on another screen of the hospital system.
CREATE TABLE IF NOT EXISTS billlock (
    dmc_slno text PRIMARY KEY REFERENCES dischargebill,
    us_code text REFERENCES users,
    trc_machine text,
    trc_osuser text
);

CREATE TABLE IF NOT EXISTS advance (
    ar_slno text PRIMARY KEY,
    ar_no text NOT NULL,
    mh_code text NOT NULL REFERENCES hospital,
    pt_no text NOT NULL REFERENCES patient,
    ip_no text REFERENCES admission,
    ard_date timestamp NOT NULL DEFAULT now(),
    arc_description text,
    arn_amount numeric NOT NULL DEFAULT 0
);

-- An advance set against a bill; OAC_CANCEL 'Y' frees it again.
CREATE TABLE IF NOT EXISTS advanceadjust (
    oac_slno serial PRIMARY KEY,
    ar_slno text NOT NULL REFERENCES advance,
    dmc_slno text NOT NULL REFERENCES dischargebill,
    oac_amount numeric NOT NULL DEFAULT 0,
    oac_mhcode text NOT NULL,
    oac_cancel char(1)
);

-- The allocation rows; dpc_billbefore keeps the bill as it was before the save, for a delete.
CREATE TABLE IF NOT EXISTS payeealloc (
    mh_code text NOT NULL REFERENCES hospital,
    dp_no text NOT NULL,
    dpn_rowslno int NOT NULL,
    dpc_slno text,
    dpc_finyear text,
    dpd_date timestamp,
    dpd_eddate timestamp,
    cn_code text,
    us_code text,
    dmc_slno text NOT NULL REFERENCES dischargebill,
    pt_no text,
    ip_no text,
    cu_code text,
    dmc_cacr char(1) NOT NULL,
    dpn_credit numeric NOT NULL DEFAULT 0,
    dpn_ptpayable numeric NOT NULL DEFAULT 0,
    dpc_staffcredit char(1) NOT NULL DEFAULT 'N',
    dpc_empcode text,
    hic_slno text,
    dpc_faposted char(1) NOT NULL DEFAULT 'N',
    dpc_billbefore jsonb,
    PRIMARY KEY (mh_code, dp_no, dpn_rowslno)
);

CREATE TABLE IF NOT EXISTS payeeallocdel (
    mh_code text NOT NULL,
    dp_no text NOT NULL,
    dpd_date timestamp,
    dmc_slno text NOT NULL,
    us_code text,
    osuser text,
    machine text,
    reason text,
    deleted_at timestamp NOT NULL DEFAULT now()
);

CREATE TABLE IF NOT EXISTS company (co_code text PRIMARY KEY, coc_name text NOT NULL);
CREATE TABLE IF NOT EXISTS designation (ds_code text PRIMARY KEY, dsc_desc text NOT NULL);
CREATE TABLE IF NOT EXISTS department (dp_code text PRIMARY KEY, dpc_desc text NOT NULL);

CREATE TABLE IF NOT EXISTS employmast (
    em_code text PRIMARY KEY,
    emc_alias text NOT NULL UNIQUE,
    emc_name text NOT NULL,
    emd_dob date,
    emd_doj date,
    ds_code text REFERENCES designation,
    dp_code text REFERENCES department,
    co_code text REFERENCES company
);

-- Settings
INSERT INTO hospital VALUES ('H1', 'Hospital', 2) ON CONFLICT DO NOTHING;
INSERT INTO ipparam VALUES ('H1', 2, 2, 'Y', 'N') ON CONFLICT DO NOTHING;
INSERT INTO customer VALUES ('STAFF', 'Staff Credit', 0) ON CONFLICT DO NOTHING;
INSERT INTO opparam SELECT 'N', 'STAFF' WHERE NOT EXISTS (SELECT 1 FROM opparam);
INSERT INTO users VALUES ('ADMIN', 'Administrator', 'H1', 'C1') ON CONFLICT DO NOTHING;
INSERT INTO usermenu VALUES ('H1', 'ADMIN', 'IP', 'ALLOW_PAYEEALLOC_DELETE') ON CONFLICT DO NOTHING;
