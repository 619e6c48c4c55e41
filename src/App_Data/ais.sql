-- Tables that the page reads. Columns that the page joins with + are text; mslink is a number.

CREATE TABLE IF NOT EXISTS fir_index (mslink integer, fir_id text);
CREATE TABLE IF NOT EXISTS fir (fir_id text, name text, fir_code text);
CREATE TABLE IF NOT EXISTS query_fir_segment (fir_id text, point1_name text, point1_latitude text, point1_longitude text,
    point2_name text, point2_latitude text, point2_longitude text);

CREATE TABLE IF NOT EXISTS mslink_airport (mslink integer, mapid text, airport_id text, mgvar integer);
CREATE TABLE IF NOT EXISTS airport_basic_data (airport_id text, name text, type text, is_international text, identifier text,
    e_or_w text, latitude text, code3 text, elevation integer, longitude text);
CREATE TABLE IF NOT EXISTS physical_runway (airport_id text, length integer);
CREATE TABLE IF NOT EXISTS airport_overview (airport_id text, brg text);
CREATE TABLE IF NOT EXISTS mscatalog (entitynum integer, tablename text);
CREATE TABLE IF NOT EXISTS airway_point (airway_point_id text, is_forced_report text);
CREATE TABLE IF NOT EXISTS mslink_pure_ndb (mslink integer, mapid text, airway_point_id text, name text, latitude text,
    identifier text, frequence text, longitude text);
CREATE TABLE IF NOT EXISTS mslink_vor_dme (mslink integer, mapid text, airway_point_id text, name text, latitude text,
    identifier text, frequence text, longitude text, chnel integer, chcode text);
CREATE TABLE IF NOT EXISTS mslink_pure_report_point (mslink integer, mapid text, airway_point_id text, name text,
    latitude text, longitude text);

CREATE TABLE IF NOT EXISTS acc_index (mslink integer, acc_id text);
CREATE TABLE IF NOT EXISTS acc (acc_id text, name text);
CREATE TABLE IF NOT EXISTS query_acc_segment (acc_id text, point1_name text, point1_latitude text, point1_longitude text,
    point2_name text, point2_latitude text, point2_longitude text);
CREATE TABLE IF NOT EXISTS acc_vhf (acc_id text, main_fm1 text, backup_fm1 text, open_time1 text, main_fm2 text,
    backup_fm2 text, open_time2 text, remark text);
-- acc reads the joined rows of these two by position: 1 to 7 are the VHF columns, 10 the sector's name.
CREATE TABLE IF NOT EXISTS area_control_sector_vhf (area_control_sector_id text, main_fm1 text, backup_fm1 text,
    open_time1 text, main_fm2 text, backup_fm2 text, open_time2 text, remark text);
CREATE TABLE IF NOT EXISTS area_control_sector (area_control_sector_id text, acc_id text, name text);
CREATE TABLE IF NOT EXISTS acc_hf (acc_id text, day_fm text, night_fm text, day_open_time text, night_open_time text,
    backup_fm text, remark text);
CREATE TABLE IF NOT EXISTS wait_line_note (mslink integer, mapid text, airway_special_remark_id text);
CREATE TABLE IF NOT EXISTS airway_special_remark (airway_special_remark_id text, special_remark text);
CREATE TABLE IF NOT EXISTS mslink_boundair (mslink integer, mapid text, boundair_code text, fir_name text,
    range_of_height text, boundair_type text, scope_desc text, boundair_reason text, restrict_time text, shape text,
    boundair_shape_desc_pk text);
CREATE TABLE IF NOT EXISTS boundair_polygon (boundair_shape_desc_pk text, latitude text, longitude text);
