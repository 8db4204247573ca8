-- The dictionaries of every layout version, in one script: forms B1-1098 (layout 1.04, form
-- code 4), B1-0800 (1.10 and 1.20, code 1), B1-1202 (1.30, 1.40 and 1.50, code 3), B1-0108 (1.60,
-- code 6) and C-072009 (2.00, code C). LAYOUT lists the record fields of all forms in record
-- order: forms names the forms that have the field (NULL: all), loc the record field of a
-- checklist box (NULL: the MASTER field itself), opt 1 an optional field and 2 a filler that must
-- stay blank, rfa the assessment reasons 01..10 it is asked on (NULL: all), cnt the checklist
-- order (1 marks the last box). build.sql keeps one form's fields and makes its position table.
-- hha200_header and hha200_trailer are the layouts of the header (A1) and trailer (Z1) records.
CREATE TABLE MASTER(fieldname TEXT PRIMARY KEY, fieldtitle TEXT, memotitle TEXT, tag TEXT, edittype INTEGER, fielddata TEXT, fieldvalue TEXT, pcfile TEXT DEFAULT 'HHA');
CREATE TABLE LAYOUT(seq INTEGER PRIMARY KEY, forms TEXT, fieldname TEXT, loc TEXT, len INTEGER, type TEXT, opt INTEGER, rfa TEXT, cnt INTEGER);
CREATE TABLE SCREENSETS(screensetname TEXT, [order] INTEGER);
CREATE TABLE SCREENLEVEL_XWALKTEST(screensetname TEXT, screenname TEXT, fieldtitle TEXT, [order] INTEGER, skipme BOOLEAN);
CREATE TABLE VIEWS(screenname TEXT, fieldname TEXT, [order] INTEGER);
INSERT INTO MASTER(fieldname,fieldtitle,memotitle,tag,edittype,fielddata,fieldvalue) VALUES
('REC_ID','Record ID',NULL,NULL,0,NULL,'B1;X1;'),
('CORRECTION_NUM','Correction Number',NULL,NULL,0,NULL,NULL),
('STATE_CD','State Code',NULL,NULL,0,NULL,NULL),
('HHA_AGENCY_ID','Agency ID',NULL,NULL,0,NULL,NULL),
('VERSION_CD1','Version Code 1',NULL,NULL,0,NULL,NULL),
('VERSION_CD2','Version Code 2',NULL,NULL,0,NULL,NULL),
('SFTW_ID','Software Vendor ID',NULL,NULL,0,NULL,NULL),
('LOCK_DATE','Lock Date',NULL,NULL,10,NULL,NULL),
('M0010_MEDICARE_ID','(M0010) Agency Medicare Provider Number',NULL,NULL,0,NULL,NULL),
('M0012_MEDICAID_ID','(M0012) Agency Medicaid Provider Number',NULL,NULL,0,NULL,NULL),
('M0014_BRANCH_STATE','(M0014) Branch State',NULL,NULL,0,NULL,NULL),
('M0016_BRANCH_ID','(M0016) Branch ID Number',NULL,NULL,0,NULL,NULL),
('MASK_VERSION_CD','Masking Version Code',NULL,NULL,0,NULL,NULL),
('FILLER_106','Filler',NULL,NULL,0,NULL,NULL),
('M0020_PAT_ID','(M0020) Patient ID Number',NULL,NULL,0,NULL,NULL),
('M0030_START_CARE_DT','(M0030) Start of Care Date',NULL,NULL,10,NULL,NULL),
('M0032_ROC_DT','(M0032) Resumption of Care Date',NULL,NULL,10,NULL,NULL),
('M0032_ROC_DT_NA','(M0032) Resumption of Care Date Not Applicable',NULL,NULL,0,NULL,'1;'),
('M0040_PAT_FNAME','(M0040) Patient First Name',NULL,NULL,0,NULL,NULL),
('M0040_PAT_MI','(M0040) Patient Middle Initial',NULL,NULL,0,NULL,NULL),
('M0040_PAT_LNAME','(M0040) Patient Last Name',NULL,NULL,0,NULL,NULL),
('M0040_PAT_SUFFIX','(M0040) Patient Suffix',NULL,NULL,0,NULL,NULL),
('M0050_PAT_ST','(M0050) Patient State of Residence',NULL,NULL,0,NULL,NULL),
('M0060_PAT_ZIP','(M0060) Patient Zip Code',NULL,NULL,0,NULL,NULL),
('M0063_MEDICARE_NUM','(M0063) Medicare Number',NULL,NULL,0,NULL,NULL),
('M0063_MEDICARE_NA','(M0063) No Medicare',NULL,NULL,0,NULL,'1;'),
('M0064_SSN','(M0064) Social Security Number',NULL,NULL,0,NULL,NULL),
('M0064_SSN_UK','(M0064) SSN Unknown',NULL,NULL,0,NULL,'1;'),
('M0065_MEDICAID_NUM','(M0065) Medicaid Number',NULL,NULL,0,NULL,NULL),
('M0065_MEDICAID_NA','(M0065) No Medicaid',NULL,NULL,0,NULL,'1;'),
('M0066_PAT_BIRTH_DT','(M0066) Birth Date',NULL,NULL,10,NULL,NULL),
('M0069_PAT_GENDER','(M0069) Gender',NULL,NULL,1,'Male;Female;','1;2;'),
('M0072_PHYSICIAN_ID','(M0072) Primary Referring Physician ID',NULL,'ALPHANUM',0,NULL,NULL),
('M0072_PHYSICIAN_UK','(M0072) Physician ID Unknown',NULL,NULL,0,NULL,'1;'),
('M0080_ASSESSOR_DISCIPLINE','(M0080) Discipline of Person Completing Assessment',NULL,NULL,1,'RN;PT;SLP/ST;OT;','01;02;03;04;'),
('FILLER_301','Filler',NULL,NULL,0,NULL,NULL),
('M0090_INFO_COMPLETED_DT','(M0090) Date Assessment Completed',NULL,NULL,10,NULL,NULL),
('M0100_ASSMT_REASON','(M0100) Reason for Assessment',NULL,NULL,1,'Start of care, further visits planned;Start of care, no further visits planned;Resumption of care;Recertification;Other follow-up;Transferred, not discharged;Transferred, discharged;Death at home;Discharge from agency;Discharge, no visits after start;','01;02;03;04;05;06;07;08;09;10;'),
('M0140_ETHNIC','(M0140) Race/Ethnicity',NULL,NULL,2,'American Indian or Alaska Native;Asian;Black or African-American;Hispanic or Latino;Native Hawaiian or Pacific Islander;White;Unknown;','1;'),
('M0150_CPAY','(M0150) Current Payment Sources',NULL,'CHECKCLEAR:1000000000001;',2,'None, no charge;Medicare fee-for-service;Medicare HMO;Medicaid fee-for-service;Medicaid HMO;Workers'' compensation;Title programs;Other government;Private insurance;Private HMO;Self-pay;Other;Unknown;','1;'),
('M0110_EPISODE_TIMING','(M0110) Episode Timing',NULL,NULL,1,'Early;Later;Unknown;Not applicable;','01;02;UK;NA;'),
('M0170','(M0170) Inpatient Facility Discharge, Past 14 Days',NULL,NULL,2,'Hospital;Rehabilitation facility;Skilled nursing facility;Nursing home;Other;None of the above;','1;'),
('M0175','(M0175) Inpatient Facility Discharge, Past 14 Days',NULL,NULL,2,'Hospital;Rehabilitation facility;Skilled nursing facility;Nursing home;Other;None of the above;','1;'),
('M0180_INP_DISCHARGE_DT','(M0180) Inpatient Discharge Date',NULL,NULL,10,NULL,NULL),
('M0180_INP_DSCHG_UNKNOWN','(M0180) Discharge Date Unknown',NULL,NULL,0,NULL,'1;'),
('M0190_14_DAY_INP1_ICD','(M0190) Inpatient Diagnosis 1',NULL,NULL,6,NULL,NULL),
('M0190_14_DAY_INP2_ICD','(M0190) Inpatient Diagnosis 2',NULL,NULL,6,NULL,NULL),
('M0200_REG_CHG_14_DAYS','(M0200) Medical or Treatment Regimen Change',NULL,NULL,1,'No;Yes;','0;1;'),
('M0210_CHGREG_ICD1','(M0210) Changed Regimen Diagnosis 1',NULL,NULL,6,NULL,NULL),
('M0210_CHGREG_ICD2','(M0210) Changed Regimen Diagnosis 2',NULL,NULL,6,NULL,NULL),
('M0210_CHGREG_ICD3','(M0210) Changed Regimen Diagnosis 3',NULL,NULL,6,NULL,NULL),
('M0210_CHGREG_ICD4','(M0210) Changed Regimen Diagnosis 4',NULL,NULL,6,NULL,NULL),
('M0220_PRIOR','(M0220) Conditions Prior to Regimen Change',NULL,'CHECKCLEAR:000000111;',2,'Urinary incontinence;Indwelling catheter;Intractable pain;Impaired decision-making;Disruptive behavior;Memory loss;None of the above;No inpatient discharge and no change;Unknown;','1;'),
('M0230_PRIMARY_DIAG_ICD','(M0230) Primary Diagnosis',NULL,NULL,6,NULL,NULL),
('M0230_PRIMARY_DIAG_SEVERITY','(M0230) Primary Diagnosis Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M0240_OTH_DIAG1_ICD','(M0240) Other Diagnosis 1',NULL,NULL,6,NULL,NULL),
('M0240_OTH_DIAG1_SEVERITY','(M0240) Other Diagnosis 1 Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M0240_OTH_DIAG2_ICD','(M0240) Other Diagnosis 2',NULL,NULL,6,NULL,NULL),
('M0240_OTH_DIAG2_SEVERITY','(M0240) Other Diagnosis 2 Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M0240_OTH_DIAG3_ICD','(M0240) Other Diagnosis 3',NULL,NULL,6,NULL,NULL),
('M0240_OTH_DIAG3_SEVERITY','(M0240) Other Diagnosis 3 Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M0240_OTH_DIAG4_ICD','(M0240) Other Diagnosis 4',NULL,NULL,6,NULL,NULL),
('M0240_OTH_DIAG4_SEVERITY','(M0240) Other Diagnosis 4 Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M0240_OTH_DIAG5_ICD','(M0240) Other Diagnosis 5',NULL,NULL,6,NULL,NULL),
('M0240_OTH_DIAG5_SEVERITY','(M0240) Other Diagnosis 5 Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M0245_PMT_DIAG_ICD_A3','(M0245) Payment Diagnosis A3',NULL,NULL,6,NULL,NULL),
('M0245_PMT_DIAG_ICD_A4','(M0245) Payment Diagnosis A4',NULL,NULL,6,NULL,NULL),
('M0250_THH','(M0250) Therapies at Home',NULL,NULL,2,'IV or infusion;Parenteral nutrition;Enteral nutrition;None of the above;','1;'),
('M0260_OVERALL_PROGNOSIS','(M0260) Overall Prognosis',NULL,NULL,1,'Poor;Good;Unknown;','00;01;UK;'),
('M0270_REHAB_PROGNOSIS','(M0270) Rehabilitative Prognosis',NULL,NULL,1,'Guarded;Good;Unknown;','00;01;UK;'),
('M0280_LIFE_EXPECTANCY','(M0280) Life Expectancy',NULL,NULL,1,'Over 6 months;6 months or fewer;','0;1;'),
('M0290_RSK','(M0290) High Risk Factors',NULL,'CHECKCLEAR:000011;',2,'Heavy smoking;Obesity;Alcohol dependency;Drug dependency;None of the above;Unknown;','1;'),
('M0300_CURR_RESIDENCE','(M0300) Current Residence',NULL,NULL,1,'Own home;Family home;Boarding home;Board and care;Assisted living;Other;','01;02;03;04;05;06;'),
('M0350_AP','(M0350) Assisting Persons',NULL,'CHECKCLEAR:00011;',2,'Relatives or friends living at home;Persons not living at home;Paid help;None of the above;Unknown;','1;'),
('M0360_PRIMARY_CAREGIVER','(M0360) Primary Caregiver',NULL,NULL,1,'No one;Spouse;Daughter or son;Other family member;Friend or neighbor;Paid help;Other;Unknown;','00;01;02;03;04;05;06;UK;'),
('M0370_FREQ_PRM_ASSTANCE','(M0370) Frequency of Primary Caregiver Assistance',NULL,NULL,1,'Several times daily;Several times at night;Once daily;Three or more times a week;One to two times a week;Less than weekly;Other;Unknown;','01;02;03;04;05;06;07;UK;'),
('M0380_CA','(M0380) Type of Primary Caregiver Assistance',NULL,'CHECKCLEAR:0000011;',2,'ADL and IADL assistance;Psychosocial support;Medical procedures;Financial agent;Health care advocate;None of the above;Unknown;','1;'),
('M0390_VISION','(M0390) Vision',NULL,NULL,1,'Normal;Partially impaired;Severely impaired;','00;01;02;'),
('M0420_FREQ_PAIN','(M0420) Frequency of Pain',NULL,NULL,1,'No pain;Less often than daily;Daily, not constant;All of the time;','00;01;02;03;'),
('M0440_LESION_OPEN_WND','(M0440) Skin Lesion or Open Wound',NULL,NULL,1,'No;Yes;','0;1;'),
('M0445_PRESS_ULCER','(M0445) Pressure Ulcer',NULL,NULL,1,'No;Yes;','0;1;'),
('M0450_NBR_PRSULC_STG1','(M0450) Pressure Ulcers at Stage 1',NULL,NULL,1,'None;One;Two;Three;Four or more;','0;1;2;3;4;'),
('M0450_NBR_PRSULC_STG2','(M0450) Pressure Ulcers at Stage 2',NULL,NULL,1,'None;One;Two;Three;Four or more;','0;1;2;3;4;'),
('M0450_NBR_PRSULC_STG3','(M0450) Pressure Ulcers at Stage 3',NULL,NULL,1,'None;One;Two;Three;Four or more;','0;1;2;3;4;'),
('M0450_NBR_PRSULC_STG4','(M0450) Pressure Ulcers at Stage 4',NULL,NULL,1,'None;One;Two;Three;Four or more;','0;1;2;3;4;'),
('M0460_STG_PRBLM_ULCER','(M0460) Stage of Most Problematic Ulcer',NULL,NULL,1,'Stage 1;Stage 2;Stage 3;Stage 4;No observable ulcer;','01;02;03;04;NA;'),
('M0464_STAT_PRBLM_PRSULC','(M0464) Status of Most Problematic Pressure Ulcer',NULL,NULL,1,'Fully granulating;Early granulation;Not healing;No observable ulcer;','01;02;03;NA;'),
('M0468_STASIS_ULCER','(M0468) Stasis Ulcer',NULL,NULL,1,'No;Yes;','0;1;'),
('M0470_NBR_STASULC','(M0470) Number of Observable Stasis Ulcers',NULL,NULL,1,'Zero;One;Two;Three;Four or more;','00;01;02;03;04;'),
('M0474_UNOBS_STASULC','(M0474) Unobservable Stasis Ulcer',NULL,NULL,1,'No;Yes;','0;1;'),
('M0476_STAT_PRB_STASULC','(M0476) Status of Most Problematic Stasis Ulcer',NULL,NULL,1,'Fully granulating;Early granulation;Not healing;No observable ulcer;','01;02;03;NA;'),
('M0482_SURG_WOUND','(M0482) Surgical Wound',NULL,NULL,1,'No;Yes;','0;1;'),
('M0484_NBR_SURGWND','(M0484) Number of Observable Surgical Wounds',NULL,NULL,1,'Zero;One;Two;Three;Four or more;','00;01;02;03;04;'),
('M0486_UNOBS_SURGWND','(M0486) Unobservable Surgical Wound',NULL,NULL,1,'No;Yes;','0;1;'),
('M0488_STAT_PRB_SURGWND','(M0488) Status of Most Problematic Surgical Wound',NULL,NULL,1,'Fully granulating;Early granulation;Not healing;No observable ulcer;','01;02;03;NA;'),
('M0490_WHEN_DYSPNEIC','(M0490) When Short of Breath',NULL,NULL,1,'Never;Walking 20 feet or more;Moderate exertion;Minimal exertion;At rest;','00;01;02;03;04;'),
('M0510_UTI_14_DAYS','(M0510) Urinary Tract Infection, Past 14 Days',NULL,NULL,1,'No;Yes;Not applicable;Unknown;','00;01;NA;UK;'),
('M0520_UR_INCONT','(M0520) Urinary Incontinence or Catheter',NULL,NULL,1,'None;Incontinent;Catheter;','00;01;02;'),
('M0530_UR_INCONT_OCCURS','(M0530) When Urinary Incontinence Occurs',NULL,NULL,1,'Timed voiding;During the night only;During the day and night;','00;01;02;'),
('M0540_BWL_INCONT','(M0540) Bowel Incontinence Frequency',NULL,NULL,1,'Very rarely or never;Less than once weekly;One to three times weekly;Four to six times weekly;Daily;More often than daily;Ostomy;Unknown;','00;01;02;03;04;05;NA;UK;'),
('M0550_OSTOMY','(M0550) Ostomy for Bowel Elimination',NULL,NULL,1,'No ostomy;Ostomy, no regimen change;Ostomy, regimen change;','00;01;02;'),
('M0640_CRNT_GROOMING','(M0640) Grooming',NULL,NULL,1,'Independent;Utensils placed within reach;Needs assistance;Dependent;','00;01;02;03;'),
('M0700_CRNT_AMBLTN','(M0700) Ambulation',NULL,NULL,1,'Independent;Needs device;Needs supervision;Walks with help only;Chairfast;Bedfast;','00;01;02;03;04;05;'),
('M0810_PAT_MGMT_EQUIP','(M0810) Patient Management of Equipment',NULL,NULL,1,'Independent;Needs set-up;Needs some help;Needs total help;Unable;No equipment;','00;01;02;03;04;NA;'),
('M0820_CG_MGMT_EQUIP','(M0820) Caregiver Management of Equipment',NULL,NULL,1,'Independent;Needs set-up;Needs some help;Needs total help;Unable;No equipment;','00;01;02;03;04;NA;'),
('M0825_THERAPY_NEED','(M0825) Therapy Need',NULL,NULL,1,'No;Yes;Not applicable;','00;01;NA;'),
('M0830_EC','(M0830) Emergent Care',NULL,'CHECKCLEAR:10001;',2,'No emergent care;Hospital emergency room;Doctor office emergency visit;Outpatient department;Unknown;','1;'),
('M0840_ECR','(M0840) Emergent Care Reason',NULL,NULL,2,'Medication;Injury from fall;Other;Unknown;','1;'),
('M0855_INPAT_FACILITY','(M0855) Inpatient Facility Admitted To',NULL,NULL,1,'Hospital;Rehabilitation facility;Nursing home;Hospice;Not admitted;','01;02;03;04;NA;'),
('M0870_DSCHG_DISP','(M0870) Discharge Disposition',NULL,NULL,1,'Remained at home;Other facility;Hospice;Moved out of area;Other;Unknown;','01;02;03;04;05;UK;'),
('M0880_AFDC','(M0880) Assistance After Discharge',NULL,'CHECKCLEAR:100;',2,'No assistance;Personal care;Other assistance;','1;'),
('M0890_HOSP_RSN','(M0890) Reason for Hospitalization',NULL,NULL,1,'Emergent care;Urgent care;Elective care;Unknown;','01;02;03;UK;'),
('M0895_HOSP','(M0895) Reasons for Hospitalization',NULL,'CHECKCLEAR:0000;',2,'Medication problems;Injury;Respiratory problems;Other;','1;'),
('M0900_NH','(M0900) Reasons for Nursing Home Admission',NULL,NULL,2,'Therapy services;Respite care;Permanent placement;Other;Unknown;','1;'),
('M0903_LAST_HOME_VISIT','(M0903) Date of Last Home Visit',NULL,NULL,10,NULL,NULL),
('M0906_DC_TRAN_DTH_DT','(M0906) Discharge, Transfer or Death Date',NULL,NULL,10,NULL,NULL),
('FILLER_HIPPS','Filler',NULL,NULL,0,NULL,NULL),
('HIPPS_CODE','HIPPS Code',NULL,'ALPHANUM',0,NULL,NULL),
('FILLER_1086','Filler',NULL,NULL,0,NULL,NULL),
('HIPPS_VERSION','HIPPS Version',NULL,NULL,0,NULL,NULL),
('CNT_FILLER','Content Filler',NULL,NULL,0,NULL,NULL),
('DATA_END','Data End',NULL,NULL,0,NULL,NULL),
('CRG_RTN','Carriage Return',NULL,NULL,0,NULL,NULL),
('LN_FD','Line Feed',NULL,NULL,0,NULL,NULL),
('M0010_CCN','(M0010) CMS Certification Number',NULL,NULL,0,NULL,NULL),
('M0018_PHYSICIAN_ID','(M0018) Attending Physician NPI',NULL,'ALPHANUM',0,NULL,NULL),
('M0018_PHYSICIAN_UK','(M0018) Physician NPI Unknown',NULL,NULL,0,NULL,'1;'),
('FILLER_86','Filler',NULL,NULL,0,NULL,NULL),
('M0102_PHYSN_ORDRD_SOCROC_DT','(M0102) Date of Physician-ordered Start of Care',NULL,NULL,10,NULL,NULL),
('M0102_PHYSN_ORDRD_SOCROC_DT_NA','(M0102) No Specific Date Ordered',NULL,NULL,0,NULL,'1;'),
('FILLER_299','Filler',NULL,NULL,0,NULL,NULL),
('M1000_DC','(M1000) Inpatient Facility Discharge, Past 14 Days',NULL,NULL,2,'Long-term nursing facility;Skilled nursing facility;Short-stay acute hospital;Long-term care hospital;Inpatient rehabilitation;Psychiatric hospital;Other;Not discharged from an inpatient facility;','1;'),
('M1005_INP_DISCHARGE_DT','(M1005) Inpatient Discharge Date',NULL,NULL,10,NULL,NULL),
('M1005_INP_DSCHG_UNKNOWN','(M1005) Discharge Date Unknown',NULL,NULL,0,NULL,'1;'),
('M1010_14_DAY_INP1_ICD','(M1010) Inpatient Diagnosis 1',NULL,NULL,6,NULL,NULL),
('M1016_CHGREG_ICD1','(M1016) Changed Regimen Diagnosis 1',NULL,NULL,6,NULL,NULL),
('M1016_CHGREG_NA','(M1016) No Changed Regimen',NULL,NULL,0,NULL,'1;'),
('M1020_PRIMARY_DIAG_ICD','(M1020) Primary Diagnosis',NULL,NULL,6,NULL,NULL),
('M1020_PRIMARY_DIAG_SEVERITY','(M1020) Primary Diagnosis Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M1022_OTH_DIAG1_ICD','(M1022) Other Diagnosis 1',NULL,NULL,6,NULL,NULL),
('M1022_OTH_DIAG1_SEVERITY','(M1022) Other Diagnosis 1 Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M1022_OTH_DIAG2_ICD','(M1022) Other Diagnosis 2',NULL,NULL,6,NULL,NULL),
('M1022_OTH_DIAG2_SEVERITY','(M1022) Other Diagnosis 2 Severity',NULL,NULL,1,'Asymptomatic;Symptoms controlled;Symptoms need adjustment;Poor symptom control;Severe symptoms;','00;01;02;03;04;'),
('M1030_THH','(M1030) Therapies at Home',NULL,NULL,2,'IV or infusion;Parenteral nutrition;Enteral nutrition;None of the above;','1;'),
('M1100_PTNT_LVG_STUTN','(M1100) Patient Living Situation',NULL,NULL,1,'Alone;With others;In congregate situation;Alone, no assistance;With others, no assistance;','01;02;03;04;05;'),
('M1200_VISION','(M1200) Vision',NULL,NULL,1,'Normal;Partially impaired;Severely impaired;','00;01;02;'),
('M1242_PAIN_FREQ_INTRFRNC','(M1242) Frequency of Pain Interfering',NULL,NULL,1,'No pain;Less often than daily;Daily, not constant;All of the time;Unknown;','00;01;02;03;04;'),
('M1306_UNHLD_STG2_PRSR_ULCR','(M1306) Unhealed Pressure Ulcer at Stage 2 or Higher',NULL,NULL,1,'No;Yes;','0;1;'),
('M1400_WHEN_DYSPNEIC','(M1400) When Short of Breath',NULL,NULL,1,'Never;Walking 20 feet or more;Moderate exertion;Minimal exertion;At rest;','00;01;02;03;04;'),
('M1610_UR_INCONT','(M1610) Urinary Incontinence or Catheter',NULL,NULL,1,'None;Incontinent;Catheter;','00;01;02;'),
('M1800_CRNT_GROOMING','(M1800) Grooming',NULL,NULL,1,'Independent;Utensils placed within reach;Needs assistance;Dependent;','00;01;02;03;'),
('M1860_CRNT_AMBLTN','(M1860) Ambulation',NULL,NULL,1,'Independent;One-handed device;Two-handed device;Needs supervision;Walks with help only;Chairfast;Bedfast;','00;01;02;03;04;05;06;'),
('M2000_DRUG_RGMN_RVW','(M2000) Drug Regimen Review',NULL,NULL,1,'No problems;Problems found;Problems found and resolved;Not applicable;','00;01;02;NA;'),
('M2200_THER_NEED_NUM','(M2200) Number of Therapy Visits',NULL,NULL,0,NULL,NULL),
('M2200_THER_NEED_NA','(M2200) Therapy Need Not Applicable',NULL,NULL,0,NULL,'1;'),
('M2410_INPAT_FACILITY','(M2410) Inpatient Facility Admitted To',NULL,NULL,1,'Hospital;Rehabilitation facility;Nursing home;Hospice;Not admitted;','01;02;03;04;NA;'),
('M2420_DSCHRG_DISP','(M2420) Discharge Disposition',NULL,NULL,1,'Home, no services;Home with services;Hospice;Other;Unknown;','01;02;03;04;UK;');
INSERT INTO LAYOUT(fieldname,len) VALUES
('REC_ID',2),
('CORRECTION_NUM',2),
('STATE_CD',2),
('HHA_AGENCY_ID',16),
('VERSION_CD1',12),
('VERSION_CD2',5),
('SFTW_ID',9);
INSERT INTO LAYOUT(fieldname,len,type) VALUES
('LOCK_DATE',8,'DATE');
INSERT INTO LAYOUT(forms,fieldname,len,opt) VALUES
('4136','M0010_MEDICARE_ID',6,1),
('4136','M0012_MEDICAID_ID',15,1),
('4136','M0014_BRANCH_STATE',2,1),
('4136','M0016_BRANCH_ID',10,1),
('4136','MASK_VERSION_CD',16,1),
('4136','FILLER_106',51,2);
INSERT INTO LAYOUT(forms,fieldname,len) VALUES
('C','M0010_CCN',6);
INSERT INTO LAYOUT(forms,fieldname,len,opt) VALUES
('C','M0014_BRANCH_STATE',2,1),
('C','M0016_BRANCH_ID',10,1);
INSERT INTO LAYOUT(forms,fieldname,len) VALUES
('C','M0018_PHYSICIAN_ID',10),
('C','M0018_PHYSICIAN_UK',1);
INSERT INTO LAYOUT(forms,fieldname,len,opt) VALUES
('C','FILLER_86',71,2);
INSERT INTO LAYOUT(fieldname,len) VALUES
('M0020_PAT_ID',20);
INSERT INTO LAYOUT(fieldname,len,type) VALUES
('M0030_START_CARE_DT',8,'DATE'),
('M0032_ROC_DT',8,'DATE');
INSERT INTO LAYOUT(fieldname,len) VALUES
('M0032_ROC_DT_NA',1),
('M0040_PAT_FNAME',12);
INSERT INTO LAYOUT(fieldname,len,opt) VALUES
('M0040_PAT_MI',1,1);
INSERT INTO LAYOUT(fieldname,len) VALUES
('M0040_PAT_LNAME',18);
INSERT INTO LAYOUT(fieldname,len,opt) VALUES
('M0040_PAT_SUFFIX',3,1);
INSERT INTO LAYOUT(fieldname,len) VALUES
('M0050_PAT_ST',2),
('M0060_PAT_ZIP',11),
('M0063_MEDICARE_NUM',12),
('M0063_MEDICARE_NA',1),
('M0064_SSN',9),
('M0064_SSN_UK',1),
('M0065_MEDICAID_NUM',14),
('M0065_MEDICAID_NA',1);
INSERT INTO LAYOUT(fieldname,len,type) VALUES
('M0066_PAT_BIRTH_DT',8,'DATE');
INSERT INTO LAYOUT(fieldname,len) VALUES
('M0069_PAT_GENDER',1);
INSERT INTO LAYOUT(forms,fieldname,len) VALUES
('4136','M0072_PHYSICIAN_ID',10),
('4136','M0072_PHYSICIAN_UK',1);
INSERT INTO LAYOUT(fieldname,len) VALUES
('M0080_ASSESSOR_DISCIPLINE',2);
INSERT INTO LAYOUT(forms,fieldname,len,opt) VALUES
('4136','FILLER_301',1,2);
INSERT INTO LAYOUT(forms,fieldname,len,type,opt,rfa) VALUES
('C','M0102_PHYSN_ORDRD_SOCROC_DT',8,'DATE',1,'1110000000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('C','M0102_PHYSN_ORDRD_SOCROC_DT_NA',1,'1110000000');
INSERT INTO LAYOUT(forms,fieldname,len,opt) VALUES
('C','FILLER_299',3,2);
INSERT INTO LAYOUT(fieldname,len,type) VALUES
('M0090_INFO_COMPLETED_DT',8,'DATE');
INSERT INTO LAYOUT(fieldname,len) VALUES
('M0100_ASSMT_REASON',2);
INSERT INTO LAYOUT(fieldname,loc,len,cnt) VALUES
('M0140_ETHNIC','M0140_ETHNIC_AI_AN',1,2),
('M0140_ETHNIC','M0140_ETHNIC_ASIAN',1,3),
('M0140_ETHNIC','M0140_ETHNIC_BLACK',1,4),
('M0140_ETHNIC','M0140_ETHNIC_HISP',1,5),
('M0140_ETHNIC','M0140_ETHNIC_NH_PI',1,6),
('M0140_ETHNIC','M0140_ETHNIC_WHITE',1,7),
('M0140_ETHNIC','M0140_ETHNIC_UK',1,1),
('M0150_CPAY','M0150_CPAY_NONE',1,2),
('M0150_CPAY','M0150_CPAY_MCARE_FFS',1,3),
('M0150_CPAY','M0150_CPAY_MCARE_HMO',1,4),
('M0150_CPAY','M0150_CPAY_MCAID_FFS',1,5),
('M0150_CPAY','M0150_CPAY_MCAID_HMO',1,6),
('M0150_CPAY','M0150_CPAY_WRKCOMP',1,7),
('M0150_CPAY','M0150_CPAY_TITLEPGMS',1,8),
('M0150_CPAY','M0150_CPAY_OTH_GOVT',1,9),
('M0150_CPAY','M0150_CPAY_PRIV_INS',1,10),
('M0150_CPAY','M0150_CPAY_PRIV_HMO',1,11),
('M0150_CPAY','M0150_CPAY_SELFPAY',1,12),
('M0150_CPAY','M0150_CPAY_OTHER',1,13),
('M0150_CPAY','M0150_CPAY_UK',1,1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('6C','M0110_EPISODE_TIMING',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4','M0170','M0170_DC_HOSP',1,'1111100000',2),
('4','M0170','M0170_DC_REHAB',1,'1111100000',3),
('4','M0170','M0170_DC_SNF',1,'1111100000',4),
('4','M0170','M0170_DC_NH',1,'1111100000',5),
('4','M0170','M0170_DC_OTHER',1,'1111100000',6),
('4','M0170','M0170_NONE_14_DAYS',1,'1111100000',1),
('136','M0175','M0175_DC_HOSP',1,'1111100000',2),
('136','M0175','M0175_DC_REHAB',1,'1111100000',3),
('136','M0175','M0175_DC_SNF',1,'1111100000',4),
('136','M0175','M0175_DC_NH',1,'1111100000',5),
('136','M0175','M0175_DC_OTHER',1,'1111100000',6),
('136','M0175','M0175_NONE_14_DAYS',1,'1111100000',1);
INSERT INTO LAYOUT(forms,fieldname,len,type,rfa) VALUES
('4136','M0180_INP_DISCHARGE_DT',8,'DATE','1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0180_INP_DSCHG_UNKNOWN',1,'1111100000'),
('4136','M0190_14_DAY_INP1_ICD',7,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('4136','M0190_14_DAY_INP2_ICD',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0200_REG_CHG_14_DAYS',1,'1111100000'),
('4136','M0210_CHGREG_ICD1',7,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('4136','M0210_CHGREG_ICD2',7,1,'1111100000'),
('4136','M0210_CHGREG_ICD3',7,1,'1111100000'),
('4136','M0210_CHGREG_ICD4',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0220_PRIOR','M0220_PRIOR_UR_INCON',1,'1111100000',2),
('4136','M0220_PRIOR','M0220_PRIOR_CATH',1,'1111100000',3),
('4136','M0220_PRIOR','M0220_PRIOR_INTRACT_PAIN',1,'1111100000',4),
('4136','M0220_PRIOR','M0220_PRIOR_IMPR_DECSN',1,'1111100000',5),
('4136','M0220_PRIOR','M0220_PRIOR_DISRUPTIVE',1,'1111100000',6),
('4136','M0220_PRIOR','M0220_PRIOR_MEM_LOSS',1,'1111100000',7),
('4136','M0220_PRIOR','M0220_PRIOR_NONE',1,'1111100000',8),
('4136','M0220_PRIOR','M0220_PRIOR_NOCHG_14D',1,'1111100000',9),
('4136','M0220_PRIOR','M0220_PRIOR_UNKNOWN',1,'1111100000',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0230_PRIMARY_DIAG_ICD',7,'1111100000'),
('4136','M0230_PRIMARY_DIAG_SEVERITY',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('4136','M0240_OTH_DIAG1_ICD',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0240_OTH_DIAG1_SEVERITY',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('4136','M0240_OTH_DIAG2_ICD',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0240_OTH_DIAG2_SEVERITY',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('4136','M0240_OTH_DIAG3_ICD',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0240_OTH_DIAG3_SEVERITY',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('4136','M0240_OTH_DIAG4_ICD',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0240_OTH_DIAG4_SEVERITY',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('4136','M0240_OTH_DIAG5_ICD',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0240_OTH_DIAG5_SEVERITY',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('6','M0245_PMT_DIAG_ICD_A3',7,1,'1111100000'),
('6','M0245_PMT_DIAG_ICD_A4',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0250_THH','M0250_THH_IV_INFUSION',1,'1110000000',2),
('4136','M0250_THH','M0250_THH_PAR_NUTRITION',1,'1110000000',3),
('4136','M0250_THH','M0250_THH_ENT_NUTRITION',1,'1110000000',4),
('4136','M0250_THH','M0250_THH_NONE_ABOVE',1,'1110000000',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0260_OVERALL_PROGNOSIS',2,'1110000000'),
('4136','M0270_REHAB_PROGNOSIS',2,'1110000000'),
('4136','M0280_LIFE_EXPECTANCY',1,'1110000000');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0290_RSK','M0290_RSK_HEAVY_SMOKING',1,'1110000000',2),
('4136','M0290_RSK','M0290_RSK_OBESITY',1,'1110000000',3),
('4136','M0290_RSK','M0290_RSK_ALCOHOLISM',1,'1110000000',4),
('4136','M0290_RSK','M0290_RSK_DRUGS',1,'1110000000',5),
('4136','M0290_RSK','M0290_RSK_NONE',1,'1110000000',6),
('4136','M0290_RSK','M0290_RSK_UNKNOWN',1,'1110000000',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0300_CURR_RESIDENCE',2,'1110000000');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0350_AP','M0350_AP_HM_RESIDENT',1,'1111100010',2),
('4136','M0350_AP','M0350_AP_NONRES',1,'1111100010',3),
('4136','M0350_AP','M0350_AP_PAID_HELP',1,'1111100010',4),
('4136','M0350_AP','M0350_AP_NONE',1,'1111100010',5),
('4136','M0350_AP','M0350_AP_UNKNOWN',1,'1111100010',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0360_PRIMARY_CAREGIVER',2,'1111100010'),
('4136','M0370_FREQ_PRM_ASSTANCE',2,'1111100010');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0380_CA','M0380_CA_ADL_IADL',1,'1111100010',2),
('4136','M0380_CA','M0380_CA_PSYCHOSOCIAL',1,'1111100010',3),
('4136','M0380_CA','M0380_CA_MEDICAL',1,'1111100010',4),
('4136','M0380_CA','M0380_CA_FINANCIAL',1,'1111100010',5),
('4136','M0380_CA','M0380_CA_ADVOCACY',1,'1111100010',6),
('4136','M0380_CA','M0380_CA_NONE',1,'1111100010',7),
('4136','M0380_CA','M0380_CA_UNKNOWN',1,'1111100010',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0390_VISION',2,'1111100010'),
('4136','M0420_FREQ_PAIN',2,'1111100010'),
('4136','M0440_LESION_OPEN_WND',1,'1111100010'),
('4136','M0445_PRESS_ULCER',1,'1111100010'),
('4136','M0450_NBR_PRSULC_STG1',1,'1111100010'),
('4136','M0450_NBR_PRSULC_STG2',1,'1111100010'),
('4136','M0450_NBR_PRSULC_STG3',1,'1111100010'),
('4136','M0450_NBR_PRSULC_STG4',1,'1111100010'),
('4136','M0460_STG_PRBLM_ULCER',2,'1111100010'),
('4136','M0464_STAT_PRBLM_PRSULC',2,'1111100010'),
('4136','M0468_STASIS_ULCER',1,'1111100010'),
('4136','M0470_NBR_STASULC',2,'1111100010'),
('4136','M0474_UNOBS_STASULC',1,'1111100010'),
('4136','M0476_STAT_PRB_STASULC',2,'1111100010'),
('4136','M0482_SURG_WOUND',1,'1111100010'),
('4136','M0484_NBR_SURGWND',2,'1111100010'),
('4136','M0486_UNOBS_SURGWND',1,'1111100010'),
('4136','M0488_STAT_PRB_SURGWND',2,'1111100010'),
('4136','M0490_WHEN_DYSPNEIC',2,'1111100010'),
('4136','M0510_UTI_14_DAYS',2,'1111100010'),
('4136','M0520_UR_INCONT',2,'1111100010'),
('4136','M0530_UR_INCONT_OCCURS',2,'1111100010'),
('4136','M0540_BWL_INCONT',2,'1111100010'),
('4136','M0550_OSTOMY',2,'1111100010'),
('4136','M0640_CRNT_GROOMING',2,'1111100010'),
('4136','M0700_CRNT_AMBLTN',2,'1111100010'),
('4136','M0810_PAT_MGMT_EQUIP',2,'1111100010'),
('4136','M0820_CG_MGMT_EQUIP',2,'1111100010'),
('136','M0825_THERAPY_NEED',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0830_EC','M0830_EC_NONE',1,'0000011010',2),
('4136','M0830_EC','M0830_EC_HOSP_ER',1,'0000011010',3),
('4136','M0830_EC','M0830_EC_DR_OFFICE',1,'0000011010',4),
('4136','M0830_EC','M0830_EC_OUTPT',1,'0000011010',5),
('4136','M0830_EC','M0830_EC_UNKNOWN',1,'0000011010',1),
('4136','M0840_ECR','M0840_ECR_MEDICATION',1,'0000011010',2),
('4136','M0840_ECR','M0840_ECR_FALL',1,'0000011010',3),
('4136','M0840_ECR','M0840_ECR_OTHER',1,'0000011010',4),
('4136','M0840_ECR','M0840_ECR_UNKNOWN',1,'0000011010',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0855_INPAT_FACILITY',2,'0000011010'),
('4136','M0870_DSCHG_DISP',2,'0000000010');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0880_AFDC','M0880_AFDC_NO_ASSIST',1,'0000000010',2),
('4136','M0880_AFDC','M0880_AFDC_PERS_CARE',1,'0000000010',3),
('4136','M0880_AFDC','M0880_AFDC_OTH_ASSIST',1,'0000000010',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('4136','M0890_HOSP_RSN',2,'0000011010');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('4136','M0895_HOSP','M0895_HOSP_MED',1,'0000011010',2),
('4136','M0895_HOSP','M0895_HOSP_INJRY',1,'0000011010',3),
('4136','M0895_HOSP','M0895_HOSP_RESP',1,'0000011010',4),
('4136','M0895_HOSP','M0895_HOSP_OTHER',1,'0000011010',1),
('4136','M0900_NH','M0900_NH_THERAPY',1,'0000011010',2),
('4136','M0900_NH','M0900_NH_RESPITE',1,'0000011010',3),
('4136','M0900_NH','M0900_NH_PERMANENT',1,'0000011010',4),
('4136','M0900_NH','M0900_NH_OTHER',1,'0000011010',5),
('4136','M0900_NH','M0900_NH_UNKNOWN',1,'0000011010',1),
('C','M1000_DC','M1000_DC_LTC_14_DA',1,'1111100000',2),
('C','M1000_DC','M1000_DC_SNF_14_DA',1,'1111100000',3),
('C','M1000_DC','M1000_DC_IPPS_14_DA',1,'1111100000',4),
('C','M1000_DC','M1000_DC_LTCH_14_DA',1,'1111100000',5),
('C','M1000_DC','M1000_DC_IRF_14_DA',1,'1111100000',6),
('C','M1000_DC','M1000_DC_PSYCH_14_DA',1,'1111100000',7),
('C','M1000_DC','M1000_DC_OTH_14_DA',1,'1111100000',8),
('C','M1000_DC','M1000_DC_NONE_14_DA',1,'1111100000',1);
INSERT INTO LAYOUT(forms,fieldname,len,type,opt,rfa) VALUES
('C','M1005_INP_DISCHARGE_DT',8,'DATE',1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('C','M1005_INP_DSCHG_UNKNOWN',1,1,'1111100000'),
('C','M1010_14_DAY_INP1_ICD',7,1,'1111100000'),
('C','M1016_CHGREG_ICD1',7,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('C','M1016_CHGREG_NA',1,'1111100000'),
('C','M1020_PRIMARY_DIAG_ICD',7,'1111100000'),
('C','M1020_PRIMARY_DIAG_SEVERITY',2,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('C','M1022_OTH_DIAG1_ICD',7,1,'1111100000'),
('C','M1022_OTH_DIAG1_SEVERITY',2,1,'1111100000'),
('C','M1022_OTH_DIAG2_ICD',7,1,'1111100000'),
('C','M1022_OTH_DIAG2_SEVERITY',2,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,loc,len,rfa,cnt) VALUES
('C','M1030_THH','M1030_THH_IV_INFUSION',1,'1110000000',2),
('C','M1030_THH','M1030_THH_PAR_NUTRITION',1,'1110000000',3),
('C','M1030_THH','M1030_THH_ENT_NUTRITION',1,'1110000000',4),
('C','M1030_THH','M1030_THH_NONE_ABOVE',1,'1110000000',1);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('C','M1100_PTNT_LVG_STUTN',2,'1110000000'),
('C','M1200_VISION',2,'1111100010'),
('C','M1242_PAIN_FREQ_INTRFRNC',2,'1111100010'),
('C','M1306_UNHLD_STG2_PRSR_ULCR',1,'1111100010'),
('C','M1400_WHEN_DYSPNEIC',2,'1111100010'),
('C','M1610_UR_INCONT',2,'1111100010'),
('C','M1800_CRNT_GROOMING',2,'1111100010'),
('C','M1860_CRNT_AMBLTN',2,'1111100010'),
('C','M2000_DRUG_RGMN_RVW',2,'1110000000');
INSERT INTO LAYOUT(forms,fieldname,len,opt,rfa) VALUES
('C','M2200_THER_NEED_NUM',3,1,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('C','M2200_THER_NEED_NA',1,'1111100000'),
('C','M2410_INPAT_FACILITY',2,'0000011010'),
('C','M2420_DSCHRG_DISP',2,'0000000010');
INSERT INTO LAYOUT(fieldname,len,type,rfa) VALUES
('M0903_LAST_HOME_VISIT',8,'DATE','0000011111'),
('M0906_DC_TRAN_DTH_DT',8,'DATE','0000011111');
INSERT INTO LAYOUT(forms,fieldname,len,opt) VALUES
('4','FILLER_HIPPS',521,2),
('13','FILLER_HIPPS',504,2),
('6','FILLER_HIPPS',488,2),
('C','FILLER_HIPPS',643,2);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('136C','HIPPS_CODE',5,'1111100000');
INSERT INTO LAYOUT(forms,fieldname,len,opt) VALUES
('136C','FILLER_1086',5,2);
INSERT INTO LAYOUT(forms,fieldname,len,rfa) VALUES
('136C','HIPPS_VERSION',5,'1111100000');
INSERT INTO LAYOUT(fieldname,len,opt) VALUES
('CNT_FILLER',350,1);
INSERT INTO LAYOUT(fieldname,len) VALUES
('DATA_END',1),
('CRG_RTN',1),
('LN_FD',1);
INSERT INTO SCREENSETS(screensetname,[order]) VALUES ('HHASS00A',1),('HHASS00B',2),('HHASS00C',3),('HHASS00D',4),('HHASS00E',5),('HHASS00F',6),('HHASS00K',7),('HHASS00L',8),('HHASS00M',9),('HHASS00N',10),('HHASS00O',11),('HHASS00P',12),('HHASS00Q',13);
INSERT INTO SCREENLEVEL_XWALKTEST(screensetname,screenname,fieldtitle,[order],skipme) VALUES
('HHASS00A','CLINREC','Clinical Record Items',1,0),
('HHASS00A','HISTORY','Patient History and Diagnoses',2,0),
('HHASS00A','LIVING','Living Arrangements and Supportive Assistance',3,0),
('HHASS00A','CLINICAL','Sensory, Integumentary, Respiratory and Elimination Status',4,0),
('HHASS00A','ADL','ADLs, Medications, Equipment and Therapy Need',5,0),
('HHASS00B','CLINREC','Clinical Record Items',1,0),
('HHASS00B','HISTORY','Patient History and Diagnoses',2,0),
('HHASS00B','CLINICAL','Sensory, Integumentary, Respiratory and Elimination Status',3,0),
('HHASS00B','ADL','ADLs, Medications, Equipment and Therapy Need',4,0),
('HHASS00C','CLINREC','Clinical Record Items',1,0),
('HHASS00C','LIVING','Living Arrangements and Supportive Assistance',2,0),
('HHASS00C','CLINICAL','Sensory, Integumentary, Respiratory and Elimination Status',3,0),
('HHASS00C','ADL','ADLs, Medications, Equipment and Therapy Need',4,0),
('HHASS00C','EVENTS','Emergent Care, Transfer and Discharge',5,0),
('HHASS00D','CLINREC','Clinical Record Items',1,0),
('HHASS00D','EVENTS','Emergent Care, Transfer and Discharge',2,0),
('HHASS00E','CLINREC','Clinical Record Items',1,0),
('HHASS00E','EVENTS','Emergent Care, Transfer and Discharge',2,0),
('HHASS00F','CLINREC','Clinical Record Items',1,0),
('HHASS00F','EVENTS','Emergent Care, Transfer and Discharge',2,0),
('HHASS00K','CORRINFO','Correction Information',1,0),
('HHASS00K','CLINREC','Clinical Record Items',2,0),
('HHASS00K','HISTORY','Patient History and Diagnoses',3,0),
('HHASS00K','LIVING','Living Arrangements and Supportive Assistance',4,0),
('HHASS00K','CLINICAL','Sensory, Integumentary, Respiratory and Elimination Status',5,0),
('HHASS00K','ADL','ADLs, Medications, Equipment and Therapy Need',6,0),
('HHASS00L','CORRINFO','Correction Information',1,0),
('HHASS00L','CLINREC','Clinical Record Items',2,0),
('HHASS00L','HISTORY','Patient History and Diagnoses',3,0),
('HHASS00L','LIVING','Living Arrangements and Supportive Assistance',4,0),
('HHASS00L','CLINICAL','Sensory, Integumentary, Respiratory and Elimination Status',5,0),
('HHASS00L','ADL','ADLs, Medications, Equipment and Therapy Need',6,0),
('HHASS00M','CORRINFO','Correction Information',1,0),
('HHASS00M','CLINREC','Clinical Record Items',2,0),
('HHASS00M','HISTORY','Patient History and Diagnoses',3,0),
('HHASS00M','CLINICAL','Sensory, Integumentary, Respiratory and Elimination Status',4,0),
('HHASS00M','ADL','ADLs, Medications, Equipment and Therapy Need',5,0),
('HHASS00N','CORRINFO','Correction Information',1,0),
('HHASS00N','CLINREC','Clinical Record Items',2,0),
('HHASS00N','LIVING','Living Arrangements and Supportive Assistance',3,0),
('HHASS00N','CLINICAL','Sensory, Integumentary, Respiratory and Elimination Status',4,0),
('HHASS00N','ADL','ADLs, Medications, Equipment and Therapy Need',5,0),
('HHASS00N','EVENTS','Emergent Care, Transfer and Discharge',6,0),
('HHASS00O','CORRINFO','Correction Information',1,0),
('HHASS00O','CLINREC','Clinical Record Items',2,0),
('HHASS00O','EVENTS','Emergent Care, Transfer and Discharge',3,0),
('HHASS00P','CORRINFO','Correction Information',1,0),
('HHASS00P','CLINREC','Clinical Record Items',2,0),
('HHASS00P','EVENTS','Emergent Care, Transfer and Discharge',3,0),
('HHASS00Q','CORRINFO','Correction Information',1,0),
('HHASS00Q','CLINREC','Clinical Record Items',2,0),
('HHASS00Q','EVENTS','Emergent Care, Transfer and Discharge',3,0);
INSERT INTO VIEWS(screenname,fieldname,[order]) VALUES
('CORRINFO','CORRECTION_NUM',1),
('CORRINFO','LOCK_DATE',2),
('CLINREC','M0010_MEDICARE_ID',1),
('CLINREC','M0012_MEDICAID_ID',2),
('CLINREC','M0014_BRANCH_STATE',3),
('CLINREC','M0016_BRANCH_ID',4),
('CLINREC','M0010_CCN',5),
('CLINREC','M0018_PHYSICIAN_ID',6),
('CLINREC','M0018_PHYSICIAN_UK',7),
('CLINREC','M0020_PAT_ID',8),
('CLINREC','M0030_START_CARE_DT',9),
('CLINREC','M0032_ROC_DT',10),
('CLINREC','M0032_ROC_DT_NA',11),
('CLINREC','M0040_PAT_FNAME',12),
('CLINREC','M0040_PAT_MI',13),
('CLINREC','M0040_PAT_LNAME',14),
('CLINREC','M0040_PAT_SUFFIX',15),
('CLINREC','M0050_PAT_ST',16),
('CLINREC','M0060_PAT_ZIP',17),
('CLINREC','M0063_MEDICARE_NUM',18),
('CLINREC','M0063_MEDICARE_NA',19),
('CLINREC','M0064_SSN',20),
('CLINREC','M0064_SSN_UK',21),
('CLINREC','M0065_MEDICAID_NUM',22),
('CLINREC','M0065_MEDICAID_NA',23),
('CLINREC','M0066_PAT_BIRTH_DT',24),
('CLINREC','M0069_PAT_GENDER',25),
('CLINREC','M0072_PHYSICIAN_ID',26),
('CLINREC','M0072_PHYSICIAN_UK',27),
('CLINREC','M0080_ASSESSOR_DISCIPLINE',28),
('CLINREC','M0102_PHYSN_ORDRD_SOCROC_DT',29),
('CLINREC','M0102_PHYSN_ORDRD_SOCROC_DT_NA',30),
('CLINREC','M0090_INFO_COMPLETED_DT',31),
('CLINREC','M0100_ASSMT_REASON',32),
('CLINREC','M0140_ETHNIC',33),
('CLINREC','M0150_CPAY',34),
('HISTORY','M0140_ETHNIC',1),
('HISTORY','M0150_CPAY',2),
('HISTORY','M0110_EPISODE_TIMING',3),
('HISTORY','M0170',4),
('HISTORY','M0175',5),
('HISTORY','M0180_INP_DISCHARGE_DT',6),
('HISTORY','M0180_INP_DSCHG_UNKNOWN',7),
('HISTORY','M0190_14_DAY_INP1_ICD',8),
('HISTORY','M0190_14_DAY_INP2_ICD',9),
('HISTORY','M0200_REG_CHG_14_DAYS',10),
('HISTORY','M0210_CHGREG_ICD1',11),
('HISTORY','M0210_CHGREG_ICD2',12),
('HISTORY','M0210_CHGREG_ICD3',13),
('HISTORY','M0210_CHGREG_ICD4',14),
('HISTORY','M0220_PRIOR',15),
('HISTORY','M0230_PRIMARY_DIAG_ICD',16),
('HISTORY','M0230_PRIMARY_DIAG_SEVERITY',17),
('HISTORY','M0240_OTH_DIAG1_ICD',18),
('HISTORY','M0240_OTH_DIAG1_SEVERITY',19),
('HISTORY','M0240_OTH_DIAG2_ICD',20),
('HISTORY','M0240_OTH_DIAG2_SEVERITY',21),
('HISTORY','M0240_OTH_DIAG3_ICD',22),
('HISTORY','M0240_OTH_DIAG3_SEVERITY',23),
('HISTORY','M0240_OTH_DIAG4_ICD',24),
('HISTORY','M0240_OTH_DIAG4_SEVERITY',25),
('HISTORY','M0240_OTH_DIAG5_ICD',26),
('HISTORY','M0240_OTH_DIAG5_SEVERITY',27),
('HISTORY','M0245_PMT_DIAG_ICD_A3',28),
('HISTORY','M0245_PMT_DIAG_ICD_A4',29),
('HISTORY','M0250_THH',30),
('HISTORY','M0260_OVERALL_PROGNOSIS',31),
('HISTORY','M0270_REHAB_PROGNOSIS',32),
('HISTORY','M0280_LIFE_EXPECTANCY',33),
('HISTORY','M0290_RSK',34),
('HISTORY','M1000_DC',35),
('HISTORY','M1005_INP_DISCHARGE_DT',36),
('HISTORY','M1005_INP_DSCHG_UNKNOWN',37),
('HISTORY','M1010_14_DAY_INP1_ICD',38),
('HISTORY','M1016_CHGREG_ICD1',39),
('HISTORY','M1016_CHGREG_NA',40),
('HISTORY','M1020_PRIMARY_DIAG_ICD',41),
('HISTORY','M1020_PRIMARY_DIAG_SEVERITY',42),
('HISTORY','M1022_OTH_DIAG1_ICD',43),
('HISTORY','M1022_OTH_DIAG1_SEVERITY',44),
('HISTORY','M1022_OTH_DIAG2_ICD',45),
('HISTORY','M1022_OTH_DIAG2_SEVERITY',46),
('HISTORY','M1030_THH',47),
('LIVING','M0300_CURR_RESIDENCE',1),
('LIVING','M0350_AP',2),
('LIVING','M0360_PRIMARY_CAREGIVER',3),
('LIVING','M0370_FREQ_PRM_ASSTANCE',4),
('LIVING','M0380_CA',5),
('LIVING','M1100_PTNT_LVG_STUTN',6),
('CLINICAL','M0390_VISION',1),
('CLINICAL','M0420_FREQ_PAIN',2),
('CLINICAL','M0440_LESION_OPEN_WND',3),
('CLINICAL','M0445_PRESS_ULCER',4),
('CLINICAL','M0450_NBR_PRSULC_STG1',5),
('CLINICAL','M0450_NBR_PRSULC_STG2',6),
('CLINICAL','M0450_NBR_PRSULC_STG3',7),
('CLINICAL','M0450_NBR_PRSULC_STG4',8),
('CLINICAL','M0460_STG_PRBLM_ULCER',9),
('CLINICAL','M0464_STAT_PRBLM_PRSULC',10),
('CLINICAL','M0468_STASIS_ULCER',11),
('CLINICAL','M0470_NBR_STASULC',12),
('CLINICAL','M0474_UNOBS_STASULC',13),
('CLINICAL','M0476_STAT_PRB_STASULC',14),
('CLINICAL','M0482_SURG_WOUND',15),
('CLINICAL','M0484_NBR_SURGWND',16),
('CLINICAL','M0486_UNOBS_SURGWND',17),
('CLINICAL','M0488_STAT_PRB_SURGWND',18),
('CLINICAL','M0490_WHEN_DYSPNEIC',19),
('CLINICAL','M0510_UTI_14_DAYS',20),
('CLINICAL','M0520_UR_INCONT',21),
('CLINICAL','M0530_UR_INCONT_OCCURS',22),
('CLINICAL','M0540_BWL_INCONT',23),
('CLINICAL','M0550_OSTOMY',24),
('CLINICAL','M1200_VISION',25),
('CLINICAL','M1242_PAIN_FREQ_INTRFRNC',26),
('CLINICAL','M1306_UNHLD_STG2_PRSR_ULCR',27),
('CLINICAL','M1400_WHEN_DYSPNEIC',28),
('CLINICAL','M1610_UR_INCONT',29),
('ADL','M0640_CRNT_GROOMING',1),
('ADL','M0700_CRNT_AMBLTN',2),
('ADL','M0810_PAT_MGMT_EQUIP',3),
('ADL','M0820_CG_MGMT_EQUIP',4),
('ADL','M0825_THERAPY_NEED',5),
('ADL','M1800_CRNT_GROOMING',6),
('ADL','M1860_CRNT_AMBLTN',7),
('ADL','M2000_DRUG_RGMN_RVW',8),
('ADL','M2200_THER_NEED_NUM',9),
('ADL','M2200_THER_NEED_NA',10),
('EVENTS','M0830_EC',1),
('EVENTS','M0840_ECR',2),
('EVENTS','M0855_INPAT_FACILITY',3),
('EVENTS','M0870_DSCHG_DISP',4),
('EVENTS','M0880_AFDC',5),
('EVENTS','M0890_HOSP_RSN',6),
('EVENTS','M0895_HOSP',7),
('EVENTS','M0900_NH',8),
('EVENTS','M2410_INPAT_FACILITY',9),
('EVENTS','M2420_DSCHRG_DISP',10),
('EVENTS','M0903_LAST_HOME_VISIT',11),
('EVENTS','M0906_DC_TRAN_DTH_DT',12);
CREATE TABLE hha200_header(item TEXT, Length INTEGER, Start INTEGER, "End" INTEGER);
INSERT INTO hha200_header VALUES ('REC_ID',2,1,2),('HDR_FED_ID',6,3,8),('HDR_ST_ID',15,9,23),('HDR_HHA_NAME',30,24,53),('HDR_CONTACT_NAME',30,54,83),('HDR_PHONE_NUM',10,84,93),('HDR_FILE_DT',8,94,101),('FILLER',1344,102,1445),('DATA_END',1,1446,1446),('CRG_RTN',1,1447,1447),('LN_FD',1,1448,1448);
CREATE TABLE hha200_trailer(item TEXT, Length INTEGER, Start INTEGER, "End" INTEGER);
INSERT INTO hha200_trailer VALUES ('REC_ID',2,1,2),('TOT_REC',6,3,8),('FILLER',1437,9,1445),('DATA_END',1,1446,1446),('CRG_RTN',1,1447,1447),('LN_FD',1,1448,1448);
