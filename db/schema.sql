-- The lab's tables for the RH type result screen, names unquoted (the page's condition text names testresult's columns).
DROP SCHEMA public CASCADE;
CREATE SCHEMA public;
CREATE TABLE hospital (mh_code varchar PRIMARY KEY, mh_name varchar NOT NULL);
CREATE TABLE doctor (dr_code varchar PRIMARY KEY, dr_name varchar NOT NULL);
CREATE TABLE patient (ptn_no varchar PRIMARY KEY, ptn_name varchar NOT NULL, ptn_sex varchar NOT NULL, ptn_yearage int, ptn_monthage int, ptn_dayage int);
CREATE TABLE bill (bmc_slno varchar PRIMARY KEY, bm_no varchar NOT NULL, mh_code varchar REFERENCES hospital, ptn_no varchar REFERENCES patient,
    dr_code varchar REFERENCES doctor, bmc_ipop varchar NOT NULL);
CREATE TABLE labtest (tsc_pdcodesub varchar PRIMARY KEY, pdn_name varchar NOT NULL, pdn_duration int);
-- A bill line's test: tsc_entrystatus Y when its result is entered, tsc_verified Y once verified, tsc_printed B when blocked.
CREATE TABLE testresult (bmc_slno varchar REFERENCES bill, bmc_cnt varchar, pd_code varchar, tsc_pdcodesub varchar REFERENCES labtest,
    lb_code varchar, pg_code varchar, pdc_testreptype varchar, wl_no varchar, smc_slno varchar, sample_time timestamp,
    tsc_provisional varchar NOT NULL DEFAULT 'N', tsc_resulthide varchar NOT NULL DEFAULT 'N', tsc_entrystatus varchar NOT NULL DEFAULT 'N',
    tsc_verified varchar NOT NULL DEFAULT 'N', tsc_printed varchar NOT NULL DEFAULT 'N', PRIMARY KEY (bmc_slno, bmc_cnt));
CREATE TABLE labtech (lt_code varchar PRIMARY KEY, ltc_desc varchar NOT NULL, user_code varchar);
CREATE TABLE userright (mh_code varchar, user_code varchar, module_code varchar, menu_type varchar, cmenu_uniqueid varchar);
CREATE TABLE labparameter (mh_code varchar, lb_code varchar, worklist_required varchar, sc_required varchar);
CREATE TABLE rhtyperesult (ptc_slno varchar PRIMARY KEY, bgc_rhtype varchar NOT NULL, bgc_remarks_type varchar, bgc_done varchar REFERENCES labtech,
    mh_code varchar, outlet_code varchar, entry_date timestamp, bmc_slno varchar, bmc_cnt varchar, user_code varchar, pd_code varchar,
    tsc_pdcodesub varchar, provisional boolean, hide boolean);
