-- Sample rows: hospital H1 with two outlets, two doctors, a few procedures, a package and a patient.
INSERT INTO outlet VALUES ('OU1', 'H1', 'Blood Bank'), ('OU2', 'H1', 'Dialysis Unit');
INSERT INTO doctor VALUES ('D1', 'Dr. Anna Mathew'), ('D2', 'Dr. Ravi Kumar');
INSERT INTO proc_master VALUES ('P1', 'Blood Grouping'), ('P2', 'Cross Matching'), ('P3', 'Platelet Transfusion'), ('P4', 'Haemodialysis'), ('P5', 'Indirect Coombs'' Test');
INSERT INTO procedure_outlet VALUES ('P1', 'OU1'), ('P2', 'OU1'), ('P3', 'OU1'), ('P1', 'OU2'), ('P4', 'OU2'), ('P5', 'OU1');
INSERT INTO package VALUES ('PK1', 'H1', 'Transfusion Package', 'Y');
INSERT INTO package_item VALUES ('PK1', 'P1', 1, 1), ('PK1', 'P2', 2, 2);
INSERT INTO container VALUES ('C1', 'Blood Bag');
INSERT INTO patient VALUES ('PT001', 'John Varghese', 'M', current_date - interval '40 years 3 months 5 days');
INSERT INTO dialysis_visit VALUES ('DV1', 'PT001', 'Y');
