-- The database of the procedure request page (PostgreSQL).
CREATE TABLE patient (pt_no varchar(20) PRIMARY KEY, ptc_ptname varchar(100) NOT NULL, ptc_sex char(1) NOT NULL, ptd_dob date NOT NULL);
CREATE TABLE doctor (do_code varchar(20) PRIMARY KEY, doc_name varchar(100) NOT NULL);
CREATE TABLE outlet (ou_code varchar(20) PRIMARY KEY, ho_code varchar(20) NOT NULL, ouc_desc varchar(100) NOT NULL);
CREATE TABLE proc_master (pr_code varchar(20) PRIMARY KEY, prc_desc varchar(200) NOT NULL);
CREATE TABLE procedure_outlet (pr_code varchar(20) REFERENCES proc_master, ou_code varchar(20) REFERENCES outlet, PRIMARY KEY (pr_code, ou_code));
CREATE TABLE package (pk_code varchar(20) PRIMARY KEY, ho_code varchar(20) NOT NULL, pkc_desc varchar(200) NOT NULL, pkc_common char(1) NOT NULL DEFAULT 'N');
CREATE TABLE package_item (pk_code varchar(20) REFERENCES package, pr_code varchar(20) REFERENCES proc_master, units numeric NOT NULL, item_order int NOT NULL, PRIMARY KEY (pk_code, pr_code));
CREATE TABLE container (ppc_code varchar(20) PRIMARY KEY, ppc_container varchar(100) NOT NULL);
CREATE SEQUENCE proc_request_no;
CREATE TABLE proc_request (prc_reqno varchar(20) PRIMARY KEY, pt_no varchar(20) NOT NULL REFERENCES patient, ou_code varchar(20) NOT NULL REFERENCES outlet,
    do_code varchar(20) NOT NULL REFERENCES doctor, user_code varchar(20) NOT NULL, ho_code varchar(20) NOT NULL, module varchar(10) NOT NULL,
    pk_code varchar(20) REFERENCES package, prc_date timestamp NOT NULL DEFAULT now(), prc_cancel char(1) NOT NULL DEFAULT 'N');
-- bmc_slno is the bill of an item, 'N' while it is not billed.
CREATE TABLE proc_request_item (pr_slno serial PRIMARY KEY, prc_reqno varchar(20) NOT NULL REFERENCES proc_request, item_slno int NOT NULL,
    pr_code varchar(20) NOT NULL REFERENCES proc_master, qty numeric NOT NULL, req_date date NOT NULL, user_code varchar(20) NOT NULL,
    bmc_slno varchar(20) NOT NULL DEFAULT 'N', pac_mark char(1) NOT NULL DEFAULT 'N', UNIQUE (prc_reqno, item_slno));
CREATE TABLE dialysis_param (ho_code varchar(20) PRIMARY KEY, dpc_billoutlet varchar(20));
-- dvc_pendinvgst is 'Y' while the visit's investigations are pending.
CREATE TABLE dialysis_visit (dv_slno varchar(20) PRIMARY KEY, pt_no varchar(20) NOT NULL REFERENCES patient, dvc_pendinvgst char(1) NOT NULL DEFAULT 'Y');
