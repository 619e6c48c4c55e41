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
