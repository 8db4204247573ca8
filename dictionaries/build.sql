-- Keeps the fields of the form named in the temporary table F (see dictionaries.targets) and
-- makes its position table HHA: export_order and field_start_position follow the record order, and
-- field_len adds up from position 1, so validation and printing read the same positions.
CREATE TABLE HHA(fieldname TEXT, export_order INTEGER, sort_id INTEGER, field_len INTEGER, field_start_position INTEGER, checklistcnt INTEGER,
  form_location TEXT, description TEXT, field_range TEXT, field_info_type TEXT, enforce_blank TEXT, optional TEXT,
  RFA01 TEXT, RFA02 TEXT, RFA03 TEXT, RFA04 TEXT, RFA05 TEXT, RFA06 TEXT, RFA07 TEXT, RFA08 TEXT, RFA09 TEXT, RFA10 TEXT);
INSERT INTO HHA SELECT fieldname, row_number() OVER w, 100 * row_number() OVER w, len, sum(len) OVER w - len + 1, cnt,
  coalesce(loc, fieldname), (SELECT upper(fieldtitle) FROM MASTER m WHERE m.fieldname = l.fieldname),
  CASE WHEN opt > 0 THEN 'sp' ELSE '' END, coalesce(type, 'C'), CASE WHEN opt = 2 THEN '1' ELSE '0' END, CASE WHEN opt > 0 THEN '1' ELSE '0' END,
  substr(r, 1, 1), substr(r, 2, 1), substr(r, 3, 1), substr(r, 4, 1), substr(r, 5, 1), substr(r, 6, 1), substr(r, 7, 1), substr(r, 8, 1), substr(r, 9, 1), substr(r, 10, 1)
  FROM (SELECT *, coalesce(rfa, '1111111111') AS r FROM LAYOUT) l
  WHERE forms IS NULL OR instr(forms, (SELECT form FROM F)) > 0 WINDOW w AS (ORDER BY seq);
DELETE FROM MASTER WHERE fieldname NOT IN (SELECT fieldname FROM HHA);
DELETE FROM VIEWS WHERE fieldname NOT IN (SELECT fieldname FROM MASTER);
DROP TABLE LAYOUT;
