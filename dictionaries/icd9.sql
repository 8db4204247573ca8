-- ICD9.MDB: a small subset of real ICD-9-CM codes, stored without the decimal point, with short
-- descriptions of our own.
CREATE TABLE icd9diag(code TEXT PRIMARY KEY, abbrev TEXT);
CREATE TABLE icd9proc(code TEXT PRIMARY KEY, abbrev TEXT);
INSERT INTO icd9diag VALUES ('25000','Diabetes type II, without complication'),('4019','Essential hypertension'),('4280','Congestive heart failure'),
  ('42731','Atrial fibrillation'),('486','Pneumonia, organism unspecified'),('496','Chronic airway obstruction'),('71536','Osteoarthrosis, lower leg'),
  ('V5789','Other rehabilitation care'),('73300','Osteoporosis'),('78079','Malaise and fatigue');
INSERT INTO icd9proc VALUES ('8151','Total hip replacement'),('8154','Total knee replacement'),('3995','Hemodialysis');
