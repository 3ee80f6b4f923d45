-- The lab database's tables that the Sample Cancellation page reads and writes.
CREATE TABLE IF NOT EXISTS salutation (
    sa_code    VARCHAR(10) PRIMARY KEY,
    sac_alias  VARCHAR(20)
);

CREATE TABLE IF NOT EXISTS patient (
    pt_no       VARCHAR(12) PRIMARY KEY,
    sa_code     VARCHAR(10),
    ptc_name    VARCHAR(100),
    ptc_servno  VARCHAR(30)
);

-- test master
CREATE TABLE IF NOT EXISTS prodmast (
    pd_code   VARCHAR(12) PRIMARY KEY,
    pdc_desc  VARCHAR(100)
);

CREATE TABLE IF NOT EXISTS billmast (
    bmc_slno  VARCHAR(20) PRIMARY KEY,
    bm_no     VARCHAR(10),
    bmd_date  TIMESTAMP,
    pt_no     VARCHAR(12)
);

-- a billed test: bill line bmc_cnt, test pd_code (tsc_pdcodesub within a profile), sample smc_slno
CREATE TABLE IF NOT EXISTS testresult (
    bmc_slno          VARCHAR(20),
    bmc_cnt           INTEGER,
    pd_code           VARCHAR(12),
    tsc_pdcodesub     VARCHAR(12),
    smc_slno          VARCHAR(20),
    laboutlet         VARCHAR(10),
    tsc_frlaboutlet   VARCHAR(10),
    tsc_smpdelivered  VARCHAR(1),
    tsc_smpaccepted   VARCHAR(1),
    tsc_testoutside   VARCHAR(1),
    tsc_cancel        VARCHAR(1),
    tsc_cancelreason  VARCHAR(100),
    tsc_canceluser    VARCHAR(20),
    tsd_canceldate    TIMESTAMP,
    PRIMARY KEY (bmc_slno, bmc_cnt, pd_code, tsc_pdcodesub)
);

CREATE TABLE IF NOT EXISTS laboutlet (
    lb_code   VARCHAR(10) PRIMARY KEY,
    mh_code   VARCHAR(10),
    lbc_desc  VARCHAR(50)
);

-- a lab outlet's settings, Y or N
CREATE TABLE IF NOT EXISTS labparameter (
    mh_code                  VARCHAR(10),
    lb_code                  VARCHAR(10),
    lpc_showcancelreason     VARCHAR(1),
    lpc_enablesrvcenosearch  VARCHAR(1),
    lpc_screquired           VARCHAR(1),
    PRIMARY KEY (mh_code, lb_code)
);

CREATE TABLE IF NOT EXISTS cancelreason (
    rs_code   VARCHAR(10) PRIMARY KEY,
    rsc_desc  VARCHAR(100)
);

-- the menu rights a user holds in a module's menus of one type
CREATE TABLE IF NOT EXISTS usermenurights (
    mh_code         VARCHAR(10),
    us_code         VARCHAR(20),
    cmenu_module    VARCHAR(10),
    cmenu_type      VARCHAR(5),
    cmenu_uniqueid  VARCHAR(50)
);
