-- Sample data: a patient's bill with an RH test line, lab technician LT01 of user U01, U01's rights, the lab's parameters.
INSERT INTO hospital VALUES ('MH01', 'City General Hospital');
INSERT INTO doctor VALUES ('DR01', 'Dr. Anil Menon');
INSERT INTO patient VALUES ('P1001', 'Fathima K', 'F', 34, 2, 0);
INSERT INTO bill VALUES ('BB2026001', 'OP/2026/0001', 'MH01', 'P1001', 'DR01', 'O');
INSERT INTO labtest VALUES ('RH', 'RH Type', 60);
INSERT INTO testresult (bmc_slno, bmc_cnt, pd_code, tsc_pdcodesub, lb_code, pg_code, pdc_testreptype, wl_no, smc_slno, sample_time)
    VALUES ('BB2026001', '1', 'BG', 'RH', 'LB01', 'PG01', 'Y', 'WL-17', 'S-0451', now() - interval '40 minutes');
INSERT INTO labtech VALUES ('LT01', 'Ravi Kumar', 'U01');
INSERT INTO userright VALUES ('MH01', 'U01', 'LR', 'S', 'ALLOW_LABTECH_CHANGE'), ('MH01', 'U01', 'LR', 'S', 'PROVI_RESULTMARK_INENTRY'),
    ('MH01', 'U01', 'LR', 'S', 'ALLOW_TO_VIEW_HIDDEN_RESU');
INSERT INTO labparameter VALUES ('MH01', 'LB01', 'Y', 'Y');
