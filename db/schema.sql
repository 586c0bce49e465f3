-- Pharmacy petty cash: schema and seed rows, loaded into a fresh database by ./run.
CREATE TABLE hospital (hospitaldecimal integer NOT NULL);

CREATE TABLE ph_outlet (ou_code varchar(10) PRIMARY KEY, ho_code varchar(10) NOT NULL, work_date date NOT NULL);

CREATE TABLE ph_dayclose (ou_code varchar(10) NOT NULL, cn_code varchar(10) NOT NULL, dc_date date NOT NULL);

CREATE SEQUENCE pcc_slno_seq;

CREATE TABLE ph_pettycash (
    pcc_slno varchar(30) PRIMARY KEY,
    pc_no integer NOT NULL,
    pcd_date date NOT NULL,
    pcc_type varchar(1) NOT NULL,
    pcn_amount numeric NOT NULL,
    pcc_desc text NOT NULL,
    pcc_cancel varchar(4),
    us_code varchar(10) NOT NULL,
    cn_code varchar(10) NOT NULL,
    ou_code varchar(10) NOT NULL REFERENCES ph_outlet,
    pcc_mhcode varchar(10) NOT NULL
);

CREATE TABLE applog (
    apc_module varchar(10), apc_docno varchar(30), apd_docdate varchar(40), apc_type varchar(30),
    apc_before text, apc_action varchar(1), apc_after text, pt_no varchar(30), us_code varchar(10),
    created_us_code varchar(10), apc_mhcode varchar(10), apc_reason text, created_at timestamp NOT NULL DEFAULT now()
);

-- The hospital, and the outlet of head office HO01 that the sign-in stand-in signs in with (user U01, counter C01).
INSERT INTO hospital VALUES (2);
INSERT INTO ph_outlet VALUES ('PH01', 'HO01', CURRENT_DATE);
