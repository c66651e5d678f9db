-- The tests' own data: hospital T1, receipts 9001 to 9008. Loaded again on every run.
DELETE FROM refund WHERE rpc_slno BETWEEN 9001 AND 9099;
DELETE FROM receipt_bill WHERE rpc_slno BETWEEN 9001 AND 9099;
DELETE FROM receipt WHERE rpc_slno BETWEEN 9001 AND 9099;
DELETE FROM patient WHERE pt_no LIKE 'TP%';
DELETE FROM customer WHERE cu_code LIKE 'TC%';
DELETE FROM hospital WHERE mh_code = 'T1';

INSERT INTO hospital VALUES ('T1', 'Test General Hospital', '1 Test Street, Kochi', '0484 1111111', 2);
INSERT INTO customer VALUES ('TC1', 'NEW INDIA ASSURANCE'), ('TC2', 'VIDAL HEALTH TPA');
INSERT INTO patient VALUES
    ('TP1', 'RAHUL NAIR', '1990-03-15', 'M', '21 Hill Road', 'Edappally', 'Kochi', NULL, '9800000001', 'AAAPN1111A'),
    ('TP2', 'MEERA DAS', '1975-08-01', 'F', 'Flat 4B', NULL, 'Thrissur', NULL, NULL, NULL);

INSERT INTO receipt (rpc_slno, mh_code, rc_no, rcd_date, cu_code, pt_no, rcn_cash, rcn_chk, rcn_card, rcn_dd, rcn_neft, rcn_tds,
                     rcc_chqddno, rcd_chqdddate, rcc_accno, rcc_bank, rcc_hosbank, rcc_neftrefno, rcd_neftdate, rcc_neftbank,
                     rcf_remarks, rcc_patientadvance, usc_name, cnc_desc) VALUES
    (9001, 'T1', 'RC/T/9001', '2026-11-05', 'TC1', 'TP1', 0, 123456, 0, 0, 0, 2500,
     'CHQ7781', '2026-11-01', '50100200300', 'Canara Bank', 'Federal Bank', NULL, NULL, NULL, NULL, 'N', 'Anil Joseph', 'Counter 3'),
    (9002, 'T1', 'RC/T/9002', '2026-11-06', 'TC1', 'TP1', 0, 0, 4200, 0, 0, NULL,
     'CARD4455', '2026-11-06', NULL, 'Axis Bank', 'Federal Bank', NULL, NULL, NULL, NULL, 'N', 'Anil Joseph', 'Counter 3'),
    (9003, 'T1', 'RC/T/9003', '2026-11-07', 'TC2', 'TP2', 0, 0, 0, 8800, 0, NULL,
     'DD30303', '2026-11-04', NULL, 'Indian Bank', 'South Indian Bank', NULL, NULL, NULL, NULL, 'N', 'Anil Joseph', 'Counter 3'),
    (9004, 'T1', 'RC/T/9004', '2026-11-08', 'TC2', 'TP2', 0, 0, 0, 0, 65000, NULL,
     NULL, NULL, '60700800900', NULL, 'Union Bank', 'UTR555666', '2026-11-07', 'ICICI Bank', NULL, 'N', 'Anil Joseph', 'Counter 3'),
    (9005, 'T1', 'RC/T/9005', '2026-11-09', 'TC1', 'TP1', 750, 0, 0, 0, 0, NULL,
     NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 'N', 'Anil Joseph', 'Counter 3'),
    (9006, 'T1', 'RC/T/9006', '2026-11-10', 'TC1', 'TP1', 1000, 9000, 0, 0, 0, NULL,
     'CHQ1212', '2026-11-09', '70100', 'Bank of Baroda', 'Federal Bank', NULL, NULL, NULL, NULL, 'N', 'Anil Joseph', 'Counter 3'),
    (9007, 'T1', 'RC/T/9007', '2026-11-11', 'TC2', 'TP2', 20000, 0, 0, 0, 0, NULL,
     NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 'Excess advance returned', 'Y', 'Anil Joseph', 'Counter 3'),
    (9008, 'T1', 'RC/T/9008', '2026-11-12', 'TC1', 'TP1', 500, 0, 1500, 0, 0, NULL,
     'CARD9090', '2026-11-12', NULL, 'HDFC Bank', 'Federal Bank', NULL, NULL, NULL, NULL, 'N', 'Anil Joseph', 'Counter 3');

INSERT INTO receipt_bill VALUES
    (9001, 'IPB/101', 'ip final bill', '2026-10-28', 'TP1', 100000, 1000, 2000),
    (9001, 'OPB/202', 'op consultation', '2026-10-30', 'TP2', 23456, 44, 500);

INSERT INTO refund VALUES
    (9701, 9007, '2026-11-20', 1500, 0, 0, 0, NULL, NULL, 'Latha Varma'),
    (9702, 9007, '2026-11-21', 0, 3250, 0, 0, 'RCHQ8899', 'Federal Bank', 'Latha Varma');
