-- Tables that the page reads. Columns that the page joins with + are text; mslink is a number.

CREATE TABLE IF NOT EXISTS fir_index (mslink integer, fir_id text);
CREATE TABLE IF NOT EXISTS fir (fir_id text, name text, fir_code text);
CREATE TABLE IF NOT EXISTS query_fir_segment (fir_id text, point1_name text, point1_latitude text, point1_longitude text,
    point2_name text, point2_latitude text, point2_longitude text);
