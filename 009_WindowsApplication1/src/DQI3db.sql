-- Schema and seed data of the device database. DeviceDatabase.CreateDatabaseIfNonexistent runs
-- this script into an SQLite file where the program looks for it (LocalApplicationData
-- \Prinozo\DQI3\DQI3db.mdb). DeviceDatabase reads the columns by position, so their order matters.

CREATE TABLE DeviceType (FirmwarePrefix TEXT NOT NULL PRIMARY KEY, DeviceType TEXT);
-- DeviceType is "<type>_<firmware version>", or GENERIC for devices the database does not know.
CREATE TABLE Commands (DeviceType TEXT, Command TEXT, Description TEXT, "Range" TEXT, MenuItems TEXT);
-- CommandGroupCommands lists command names separated by commas; group 1 holds every command the
-- configuration tab and the reports show.
CREATE TABLE CommandGroups (DeviceType TEXT, "Order" INTEGER, CommandGroupName TEXT, CommandGroupCommands TEXT);
CREATE TABLE IFSupported (DeviceType TEXT NOT NULL PRIMARY KEY, IFSupported BOOLEAN);
-- Scratch table: the values read from the connected device.
CREATE TABLE CommandValues (Command TEXT NOT NULL PRIMARY KEY, Description TEXT, Value TEXT);
CREATE TABLE "Paste Errors" (Field0 TEXT);

-- The first character of the firmware version decides the device type.
INSERT INTO DeviceType VALUES ('1', '745');
INSERT INTO DeviceType VALUES ('2', 'SMT');
INSERT INTO DeviceType VALUES ('3', '765');
INSERT INTO DeviceType VALUES ('4', 'MET4');
INSERT INTO DeviceType VALUES ('5', 'MET4A');

-- Range decides how a written value is checked: "Floating-point", "Various" or "... characters"
-- (compared as text), a numeric range (compared as integers), "Read-only" (not editable).
-- MenuItems, separated by "|", fill the value's drop-down list; the text before ":" is written.
INSERT INTO Commands VALUES ('SMT_2.10', 'BL', 'Baud rate broadcast lock', '0 - 1', '0: Unlocked|1: Locked');
INSERT INTO Commands VALUES ('SMT_2.10', 'BR', 'Baud rate', '300 - 115200', '300|600|1200|2400|4800|9600|19200|38400|57600|115200');
INSERT INTO Commands VALUES ('SMT_2.10', 'C1', 'Pressure coefficient C1', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'C2', 'Pressure coefficient C2', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'C3', 'Pressure coefficient C3', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'D1', 'Pressure coefficient D1', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'D2', 'Pressure coefficient D2', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'DO', 'Display output', '0 - 1', '0: Text|1: Display data');
INSERT INTO Commands VALUES ('SMT_2.10', 'FM', 'Fast measurement mode', '0 - 1', '0: Off|1: On');
INSERT INTO Commands VALUES ('SMT_2.10', 'ID', 'Device ID', '1 - 98', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'MD', 'Measurement output mode', '0 - 3', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'MN', 'Model number', 'Read-only', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'OI', 'Overlapped integration', '0 - 1', '0: Overlapped|1: One after the other');
INSERT INTO Commands VALUES ('SMT_2.10', 'PA', 'Pressure adder', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'PI', 'Pressure integration time (ms)', '1 - 10000', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'PM', 'Pressure multiplier', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'PO', 'Pressure reference for psi', '0 - 2', '0: psia|1: psig|2: psid');
INSERT INTO Commands VALUES ('SMT_2.10', 'PR', 'Pressure resolution (decimals)', '0 - 8', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'SN', 'Serial number', 'Read-only', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'SU', 'Unit label after readings', '0 - 1', '0: Off|1: On');
INSERT INTO Commands VALUES ('SMT_2.10', 'T1', 'Pressure coefficient T1', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'T2', 'Pressure coefficient T2', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'T3', 'Pressure coefficient T3', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'T4', 'Pressure coefficient T4', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'T5', 'Pressure coefficient T5', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'TC', 'Timebase correction', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'TI', 'Temperature integration time (ms)', '1 - 10000', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'TR', 'Temperature resolution (decimals)', '0 - 8', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'TS', 'Table sampler', '0 - 1', '0: Disabled|1: Enabled');
INSERT INTO Commands VALUES ('SMT_2.10', 'TU', 'Temperature unit', '0 - 1', '0: °C|1: °F');
INSERT INTO Commands VALUES ('SMT_2.10', 'U0', 'Temperature coefficient U0', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'UM', 'User pressure unit label', '1 - 8 characters', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'UN', 'Pressure unit', '0 - 8', '0: User unit (UM, US)|1: psi|2: hPa|3: bar|4: kPa|5: MPa|6: in Hg|7: mm Hg|8: m H2O');
INSERT INTO Commands VALUES ('SMT_2.10', 'US', 'User unit per psi', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'VR', 'Firmware version', 'Read-only', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'XM', 'Fast sampling', '0 - 1', '0: Off|1: On');
INSERT INTO Commands VALUES ('SMT_2.10', 'Y1', 'Temperature coefficient Y1', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'Y2', 'Temperature coefficient Y2', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'Y3', 'Temperature coefficient Y3', 'Floating-point', NULL);
INSERT INTO Commands VALUES ('SMT_2.10', 'ZI', 'Zero offset (pressure unit)', 'Floating-point', NULL);
-- Devices the database does not know get the same commands under GENERIC.
INSERT INTO Commands SELECT 'GENERIC', Command, Description, "Range", MenuItems FROM Commands WHERE DeviceType = 'SMT_2.10';

INSERT INTO CommandGroups VALUES ('SMT_2.10', 1, 'All parameters', 'BL,BR,DO,FM,ID,MD,MN,OI,PI,PO,PR,SN,SU,TI,TR,TS,TU,UM,UN,US,VR,XM,ZI,C1,C2,C3,D1,D2,T1,T2,T3,T4,T5,U0,Y1,Y2,Y3,PA,PM,TC');
INSERT INTO CommandGroups VALUES ('SMT_2.10', 2, 'Communication', 'BR,BL,ID,MD,DO');
INSERT INTO CommandGroups VALUES ('SMT_2.10', 3, 'Measurement', 'PI,TI,OI,FM,XM,TS');
INSERT INTO CommandGroups VALUES ('SMT_2.10', 4, 'Units and resolution', 'UN,UM,US,PO,TU,PR,TR,SU,ZI');
INSERT INTO CommandGroups VALUES ('SMT_2.10', 5, 'Calibration coefficients', 'C1,C2,C3,D1,D2,T1,T2,T3,T4,T5,U0,Y1,Y2,Y3,PA,PM,TC');
INSERT INTO CommandGroups VALUES ('SMT_2.10', 6, 'Device information', 'MN,SN,VR');
INSERT INTO CommandGroups SELECT 'GENERIC', "Order", CommandGroupName, CommandGroupCommands FROM CommandGroups WHERE DeviceType = 'SMT_2.10' AND "Order" IN (1, 2, 6);
UPDATE CommandGroups SET "Order" = 3 WHERE DeviceType = 'GENERIC' AND "Order" = 6;

INSERT INTO IFSupported VALUES ('SMT_2.10', 1);
INSERT INTO IFSupported VALUES ('GENERIC', 0);
