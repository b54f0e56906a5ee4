-- The tests' own rows, loaded after App_Data/schema.sql into the test site's copy of the database.
INSERT INTO HOSPITAL_SETTINGS VALUES ('Green Valley Hospital', '12 Park Road, Springfield');

INSERT INTO PATIENT VALUES
 ('P1', 'Mr. ', 'JOHN SMITH', 'M', '1980-05-12', 46, 7, 4, '9876543210', '0441234567', '12 Main Street', 'Near Park', 'Springfield'),
 ('P2', 'Baby ', 'ANNA ROSE', 'F', '2022-03-01', 4, 9, 15, NULL, NULL, '7 Hill View', 'Lake Side', NULL),
 ('P3', 'Mrs. ', 'MARY JONES', 'F', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);

INSERT INTO DOCTOR VALUES
 ('D1', 'Dr.', 'Asha Menon', 'Dietetics', 'MSc Nutrition', 'asha@hospital.test'),
 ('D2', 'Dr.', 'Ravi Kumar', 'Paediatrics', 'MD Paediatrics', NULL);

INSERT INTO ADMISSION VALUES
 ('IP1', 'P2', 'D2', '2026-12-01 09:30:00', 'B-12'),
 ('IP2', 'P1', 'D1', '2026-12-03 14:05:00', 'C-3');

-- Global assessment: V1 scores 10 (moderate); B0..B15 are the score bands' edges; IP2 is an admission.
INSERT INTO SUBGLOBAL_ASSESSMENT (PT_NO, DO_CODE, SAC_VISITNO, SAC_OPIP, SAN_WEIGHTCHANGE, SAN_CHANGEFOOD, SAN_GISYMPTOM,
    SAN_FUNCSTATUS, SAN_DISEASESTATE, SAN_LOSSOFSUBFAT, SAN_PRESENCEOEDEMA) VALUES
 ('P1', 'D1', 'V1', 'OP', 2, 2, 1, 1, 2, 1, 1),
 ('P1', 'D1', 'B0', 'OP', 0, 0, 0, 0, 0, 0, 0),
 ('P1', 'D1', 'B7', 'OP', 1, 1, 1, 1, 1, 1, 1),
 ('P1', 'D1', 'B8', 'OP', 2, 1, 1, 1, 1, 1, 1),
 ('P1', 'D1', 'B14', 'OP', 2, 2, 2, 2, 2, 2, 2),
 ('P1', 'D1', 'B15', 'OP', 3, 2, 2, 2, 2, 2, 2),
 ('P1', 'D1', 'IP2', 'IP', 3, 3, 3, 3, 3, 3, 3);

-- Follow-up: three entries for V1 (the latest is DFC_SLNO 3), one without TEE for P3.
INSERT INTO DIET_FOLLOWUP (DFC_SLNO, PT_NO, DO_CODE, DFC_VISITNO, DFC_OPIP, DFN_HEIGHT, DFN_WEIGHT, DFN_BMI, DFN_PROTREQ, DFN_TEE,
    DFD_DATETIME, DFC_DIETPRESC, DFC_DIETINTAKE) VALUES
 (1, 'P1', 'D1', 'V1', 'OP', 170, 80, 27.7, 64, 1900, '2026-11-01 10:00:00', 'Low fat diet', 'Poor intake'),
 (3, 'P1', 'D1', 'V1', 'OP', 171, 76.5, 26.2, 61, 1750, '2026-12-01 10:00:00', 'Diabetic diet', 'Good intake'),
 (2, 'P1', 'D1', 'V1', 'OP', 170, 78, 27, 62, 1800, '2026-11-15 10:00:00', 'Soft diet', 'Fair intake'),
 (4, 'P3', 'D1', 'V2', 'OP', 160, 55, 21.5, 44, NULL, '2026-12-02 11:00:00', 'Normal diet', 'Ate <50% of tray');

-- Paediatric nutrition: P2's admission IP1 (every section) and visit V5 (measures only).
INSERT INTO NUTRITION_ASSESSMENT_PAED (PT_NO, DNC_IPNO, DNC_VISITNO, DNN_HEADCIRC, DNN_MIDUPARMCIRC, DNN_WEIGHT,
    DNN_WEIGHTFORHEIGHT, DNN_HEIGHT, DNN_HEIGHTFORAGE, DNC_WEIGHTFORHEIGHTWASTING, DNV_HEIGHTFORAGESTUNTING,
    DNC_CHEWORSWALLOWDIFF, DNC_TPNPPNTUBEFEED, DNC_NAUSEA, DNC_DIARRHOEA, DNC_SEPSIS, DNC_OBESITY, DNC_OTHERDIAGNOSIS,
    DNC_SURGINTERVENTION, DNC_DROOLINGSALIVA, DNC_LACTOINTOLERENCE, DNC_FOODPREFER, DNC_FOODPREFEROTHER, DNC_DIETPRESCRIBED) VALUES
 ('P2', 'IP1', '', 48, 15, 15, 16, 100, 105, 2, 1, 1, 1, 1, 1, 1, 1, 'Anaemia, Hb <10', 0, 1, 0, 2, 'Eggs only', 'High protein diet'),
 ('P2', '', 'V5', 0, 0, 14, 0, 98, 0, 0, 0, 0, 0, 0, 0, 0, 0, NULL, -1, -1, -1, -1, NULL, NULL);

-- Diet bookings of IP1: running on the 2nd, cancelled for NPO on the 3rd, running again on the 4th (NPO
-- stopped, one item stopped), cancelled for no food on the 5th.
INSERT INTO DIET_GROUP VALUES ('G1', 'Soft Diet'), ('G2', 'Liquid Diet');
INSERT INTO SUPPLY_TIME VALUES ('S1', 'Breakfast'), ('S2', 'Lunch');
INSERT INTO DIET_TYPE VALUES ('T1', 'Normal'), ('T2', 'Diabetic');
INSERT INTO EXTRA_FOOD VALUES ('F1', 'Milk');
INSERT INTO DIET_BOOKING VALUES (1, 'P2', 'IP1', '2026-12-02', 'N'), (2, 'P2', 'IP1', '2026-12-03', 'C'),
 (3, 'P2', 'IP1', '2026-12-04', 'N'), (4, 'P2', 'IP1', '2026-12-05', 'C');
INSERT INTO DIET_BOOKING_ITEM (DBM_SLNO, DBD_DATE, DG_CODE, CS_CODE, DT_CODE, FI_CODE, DBC_TYPE, DBC_STOP, DBC_CANCEL, DBC_APPROVED) VALUES
 (1, '2026-12-02', 'G1', 'S1', 'T1', 'F1', 'Regular', 'N', 'N', 'Y'),
 (1, '2026-12-02', 'G1', 'S2', 'T1', NULL, 'Regular', 'N', 'N', 'N'),
 (1, '2026-12-02', 'G2', 'S2', 'T2', NULL, 'Extra', 'N', 'N', 'Y'),
 (2, '2026-12-03', 'G1', 'S1', 'T1', NULL, 'Regular', 'N', 'C', 'N'),
 (3, '2026-12-04', 'G2', 'S1', 'T2', NULL, 'Regular', 'Y', 'N', 'Y'),
 (4, '2026-12-05', 'G1', 'S1', 'T1', NULL, 'Regular', 'N', 'C', 'N');
INSERT INTO NPO (PT_NO, IP_NO, SDD_DATE, SDC_NPO, SDC_RESTART) VALUES
 ('P2', 'IP1', '2026-12-03', 'Y', 'N'), ('P2', 'IP1', '2026-12-04', 'N', 'Y'), ('P2', 'IP1', '2026-12-05', 'F', 'N');
