-- Schema and sample data of the pharmacy store, for PostgreSQL. Dates count back from the day the file is loaded.
create table hospital (ho_code text primary key, ho_name text, hon_decimal int, hon_inventorydecimal int);
create table store (st_code text primary key, ho_code text, psc_desc text);
create table supplier (su_code text primary key, ho_code text, suc_name text);
create table users (usc_code text primary key, usc_name text);
create table user_menu (ho_code text, usc_code text, module text, cmenu_uniqueid text);
create table tax (txc_code text primary key, txc_desc text);
create table item (it_code text primary key, itc_alias text, itc_desc text, itc_purtype text, itc_fretype text);
-- poc_status: N not approved, A approved, C approval cancelled
create table po_head (poc_slno int primary key, ho_code text, po_no text, pod_date date, st_code text, su_code text, usc_code text,
  typedesc text, poc_remark text, pon_amount numeric(12,2), poc_status char(1), po_appr_usr text, poc_appremark text);
create table po_detail (poc_slno int, sl int, it_code text, pdn_qty numeric(12,3), pdn_free numeric(12,3), pdn_rate numeric(12,3),
  pdn_mrp numeric(12,3), pdn_disamt numeric(12,2), pdn_taxamt numeric(12,2), txc_code text, pdn_value numeric(12,2));
create table purchase_receipt (doc text, bill text, grn_date date, su_code text, it_code text, itc_batchno text, rates numeric(12,3), qty numeric(12,3), free numeric(12,3));
create table po_cancel_log (poc_slno int, log_time timestamp, file_name text, user_name text, client_ip text);

create view po_view as
  select h.poc_slno, h.ho_code, h.st_code, h.su_code, h.poc_status, h.pod_date as po_day, h.po_no, to_char(h.pod_date, 'DD/MM/YYYY') as pod_date,
    s.psc_desc, su.suc_name, u.usc_name, h.typedesc, h.poc_remark, h.pon_amount
  from po_head h join store s on s.st_code = h.st_code join supplier su on su.su_code = h.su_code join users u on u.usc_code = h.usc_code;

insert into hospital values ('H1', 'CITY HOSPITAL', 2, 3);
insert into store values ('S1', 'H1', 'MAIN STORE'), ('S2', 'H1', 'OT STORE');
insert into supplier values ('SU1', 'H1', 'MEDICO DISTRIBUTORS'), ('SU2', 'H1', 'CITY PHARMA AGENCIES');
insert into users values ('U1', 'ANITA'), ('U2', 'RAVI');
insert into user_menu values ('H1', 'U1', 'PS', 'ALLOW_STORE_SELECTION_POAPPROVAL');
insert into tax values ('T1', 'GST 5%'), ('T2', 'GST 12%');
insert into item values ('I1', 'PCM500', 'PARACETAMOL 500MG TABLET', 'STRIP', 'STRIP'), ('I2', 'AMX250', 'AMOXICILLIN 250MG CAPSULE 10''S', 'STRIP', 'STRIP'),
  ('I3', 'NS500', 'SODIUM CHLORIDE 0.9% INFUSION 500ML BOTTLE', 'BOTTLE', 'BOTTLE');

insert into po_head values
  (1, 'H1', 'PO/1001', current_date - 2, 'S1', 'SU1', 'U1', 'REGULAR', 'Monthly stock', 387.45, 'A', 'U1', 'ok'),
  (2, 'H1', 'PO/1002', current_date - 5, 'S1', 'SU2', 'U2', 'URGENT', null, 120.00, 'A', 'U1', 'ok'),
  (3, 'H1', 'PO/1003', current_date - 7, 'S2', 'SU1', 'U1', 'REGULAR', null, 84.00, 'A', 'U1', 'ok'),
  (4, 'H1', 'PO/1004', current_date - 10, 'S2', 'SU2', 'U2', 'REGULAR', null, 60.00, 'A', 'U1', 'ok'),
  (5, 'H1', 'PO/1005', current_date - 40, 'S1', 'SU1', 'U1', 'REGULAR', null, 45.00, 'A', 'U1', 'ok'),
  (6, 'H1', 'PO/1006', current_date - 1, 'S1', 'SU2', 'U2', 'REGULAR', null, 30.00, 'N', null, null),
  (7, 'H1', 'PO/1007', current_date - 3, 'S1', 'SU1', 'U1', 'URGENT', null, 84.00, 'A', 'U1', 'ok');
insert into po_detail values
  (1, 1, 'I1', 100, 10, 1.5, 2, 5.00, 7.25, 'T1', 152.25), (1, 2, 'I2', 50, 0, 4.2, 6, 0, 25.20, 'T2', 235.20),
  (2, 1, 'I3', 40, 0, 3, 4, 0, 0, null, 120.00), (3, 1, 'I3', 28, 0, 3, 4, 0, 0, null, 84.00), (4, 1, 'I1', 40, 0, 1.5, 2, 0, 0, null, 60.00),
  (5, 1, 'I1', 30, 0, 1.5, 2, 0, 0, null, 45.00), (6, 1, 'I3', 10, 0, 3, 4, 0, 0, null, 30.00), (7, 1, 'I3', 28, 0, 3, 4, 0, 0, null, 84.00);
insert into purchase_receipt values
  ('GRN/1', 'B-11', current_date - 60, 'SU1', 'I1', 'BT01', 1.40, 200, 0), ('GRN/2', 'B-24', current_date - 45, 'SU2', 'I1', 'BT02', 1.45, 150, 10),
  ('GRN/3', 'B-37', current_date - 30, 'SU1', 'I1', 'BT03', 1.48, 100, 0), ('GRN/4', 'B-52', current_date - 15, 'SU2', 'I1', 'BT04', 1.50, 120, 12),
  ('GRN/5', 'B-53', current_date - 15, 'SU2', 'I2', 'BT05', 4.10, 60, 0);
