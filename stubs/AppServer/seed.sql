-- Part of the application server stand-in: the schema of the tables that the client reads and a
-- small made-up data set (names, companies, places and counties are all invented). Dates are
-- ISO text relative to the day the stand-in starts.

CREATE TABLE Users (account TEXT PRIMARY KEY COLLATE NOCASE, password TEXT NOT NULL, channel TEXT NOT NULL COLLATE NOCASE,
    ingroup TEXT NOT NULL COLLATE NOCASE, phone TEXT NOT NULL, company TEXT NOT NULL COLLATE NOCASE);
INSERT INTO Users VALUES ('admin', 'admin', '000', 'Administrator', '5550100100', 'Example One-Call Center');
INSERT INTO Users VALUES ('oper1', 'oper1', '001', 'Operator', '5550100101', 'Example One-Call Center');
INSERT INTO Users VALUES ('CMS', 'cms', '002', 'Operator', '5550100103', 'Example One-Call Center');
INSERT INTO Users VALUES ('mbruser', 'mbruser', 'WEB', 'Member', '5550100102', 'Riverbend Water Co');

CREATE TABLE User_Members (account TEXT NOT NULL COLLATE NOCASE, member_id INT NOT NULL);
INSERT INTO User_Members VALUES ('admin', -1);
INSERT INTO User_Members VALUES ('mbruser', 1);

CREATE TABLE Members (member_id INT PRIMARY KEY, code TEXT NOT NULL COLLATE NOCASE, name TEXT NOT NULL COLLATE NOCASE,
    description TEXT NOT NULL DEFAULT '', group_code TEXT NOT NULL DEFAULT '', tier2 BIT NOT NULL DEFAULT 0, active BIT NOT NULL DEFAULT 1);
INSERT INTO Members (member_id, code, name, description) VALUES (1, 'RBW01', 'Riverbend Water Co', 'Water mains');
INSERT INTO Members (member_id, code, name, description) VALUES (2, 'NGE02', 'Northgate Electric', 'Electric distribution');
INSERT INTO Members (member_id, code, name, description) VALUES (3, 'TLC03', 'Tallgrass Telecom', 'Fiber and copper');

CREATE TABLE Member_Contacts (member_id INT NOT NULL, contact_type TEXT NOT NULL COLLATE NOCASE, phone TEXT NOT NULL);
INSERT INTO Member_Contacts VALUES (1, 'RCVR', '5550200001');
INSERT INTO Member_Contacts VALUES (2, 'RCVR', '5550200002');

CREATE TABLE States (id INT NOT NULL, state TEXT NOT NULL COLLATE NOCASE, name TEXT NOT NULL, st TEXT NOT NULL);
INSERT INTO States VALUES (1, 'OH', 'OHIO', '39');

CREATE TABLE Counties (st TEXT NOT NULL, co TEXT NOT NULL, county TEXT NOT NULL COLLATE NOCASE);
INSERT INTO Counties VALUES ('39', '001', 'ALDER');
INSERT INTO Counties VALUES ('39', '003', 'BIRCH');
INSERT INTO Counties VALUES ('39', '005', 'CEDAR');

CREATE TABLE Ticket_Types (id INT NOT NULL, abbrev TEXT NOT NULL COLLATE NOCASE, description TEXT NOT NULL,
    selective_send BIT NOT NULL DEFAULT 0, renotify_type BIT NOT NULL DEFAULT 0, new_type BIT NOT NULL DEFAULT 0);
INSERT INTO Ticket_Types VALUES (1, 'NORM', 'Normal', 0, 0, 1);
INSERT INTO Ticket_Types VALUES (2, 'EMER', 'Emergency', 0, 0, 1);
INSERT INTO Ticket_Types VALUES (3, 'UPDT', 'Update', 0, 1, 0);

CREATE TABLE Ticket_Categories (id INT NOT NULL, abbrev TEXT NOT NULL COLLATE NOCASE, description TEXT NOT NULL);
INSERT INTO Ticket_Categories VALUES (1, 'LREQ', 'Locate request');
INSERT INTO Ticket_Categories VALUES (2, 'DSGN', 'Design');

CREATE TABLE Ticket_Priorities (id INT NOT NULL, abbrev TEXT NOT NULL COLLATE NOCASE, description TEXT NOT NULL,
    hours_start INT NOT NULL, hours_end INT NOT NULL);
INSERT INTO Ticket_Priorities VALUES (1, 'NORM', 'Normal', 48, 72);
INSERT INTO Ticket_Priorities VALUES (2, 'EMER', 'Emergency', 0, 2);

CREATE TABLE Caller_Types (abbrev TEXT NOT NULL COLLATE NOCASE, description TEXT NOT NULL);
INSERT INTO Caller_Types VALUES ('CONT', 'Contractor');
INSERT INTO Caller_Types VALUES ('HOME', 'Homeowner');

CREATE TABLE Ticket_Lookups (abbrev TEXT NOT NULL COLLATE NOCASE);
INSERT INTO Ticket_Lookups VALUES ('GRID');
INSERT INTO Ticket_Lookups VALUES ('STREET');

CREATE TABLE Response_Types (id INT NOT NULL, abbrev TEXT NOT NULL UNIQUE COLLATE NOCASE, description TEXT NOT NULL, allowed BIT NOT NULL DEFAULT 1);
INSERT INTO Response_Types VALUES (1, '000', 'No response', 0);
INSERT INTO Response_Types VALUES (2, '001', 'Marked', 1);
INSERT INTO Response_Types VALUES (3, '002', 'Clear - no facilities', 1);

CREATE TABLE Tickets (
    id INTEGER PRIMARY KEY,
    original_ticket TEXT COLLATE NOCASE,
    client_time DATETIME,
    client_secs INT NOT NULL DEFAULT 0,
    ticket TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    revision TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    type TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    priority TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    category TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    lookup TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    header TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    account TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    original_account TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    original_channel TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    channel TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    done_for TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    work_type TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    name TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    phone TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    phone_ext TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    caller TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    caller_phone TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    caller_phone_ext TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    caller_type TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    contact TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    contact_phone TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    contact_phone_ext TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    address1 TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    address2 TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    city TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    cstate TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    zip TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    fax TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    fax_ext TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    email TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    pager TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    pager_ext TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    cell TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    cell_ext TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    best_time TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    state TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    county TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    st TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    co TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    place TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    subdivision TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    st_from_address TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    st_to_address TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    street TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    cross1 TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    cross2 TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    c1_direction TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    c2_direction TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    lot_numbers TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    lot_number TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    lot TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    side_of_st TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    side_of_lot TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    svc_side_of_st TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    inside_outside TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    duration TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    latitude TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    longitude TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    location TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    remarks TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    comments TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    extent TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    reference TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    map_reference TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    license_no TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    permit_number TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    permit_no TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    depth_7ft TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    uob TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    taken_source TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    taken_version TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    hours_notice_clock TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    hours_notice_business TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    instructions TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    explosives TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    vacuum TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    remarks_requested TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    means_of_excavation TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    rr_or_highway TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    mile_marker_from_to TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    done_by TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    from_rr_marker TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    to_rr_marker TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    rr_subdivision TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    legal TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    extended_job_duration TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    client_name TEXT NOT NULL DEFAULT '' COLLATE NOCASE,
    completed DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    started DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    work_date DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    expires DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    replace_by_date DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    response_due DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    meet_date DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    legal_date DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    original_date DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    locate_by DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    update_by DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    start_by DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    project_end_date DATETIME NOT NULL DEFAULT '2000-01-01 00:00:00',
    meet BIT NOT NULL DEFAULT 0,
    boring BIT NOT NULL DEFAULT 0,
    blasting BIT NOT NULL DEFAULT 0,
    emergency BIT NOT NULL DEFAULT 0,
    rr BIT NOT NULL DEFAULT 0,
    on_going_job BIT NOT NULL DEFAULT 0,
    dig_in_road BIT NOT NULL DEFAULT 0,
    white_paint BIT NOT NULL DEFAULT 0,
    permit BIT NOT NULL DEFAULT 0,
    first_time_caller BIT NOT NULL DEFAULT 0,
    premarked BIT NOT NULL DEFAULT 0,
    intersection BIT NOT NULL DEFAULT 0,
    between_str BIT NOT NULL DEFAULT 0,
    call_requested BIT NOT NULL DEFAULT 0,
    plans_requested BIT NOT NULL DEFAULT 0,
    response_required BIT NOT NULL DEFAULT 0,
    extended_job BIT NOT NULL DEFAULT 0,
    plan_design BIT NOT NULL DEFAULT 0,
    digin_blowing BIT NOT NULL DEFAULT 0,
    digin_catv BIT NOT NULL DEFAULT 0,
    digin_elec BIT NOT NULL DEFAULT 0,
    digin_fiber BIT NOT NULL DEFAULT 0,
    digin_gas BIT NOT NULL DEFAULT 0,
    digin_other BIT NOT NULL DEFAULT 0,
    digin_phone BIT NOT NULL DEFAULT 0,
    digin_sewer BIT NOT NULL DEFAULT 0,
    digin_spill BIT NOT NULL DEFAULT 0,
    digin_unknown BIT NOT NULL DEFAULT 0,
    digin_water BIT NOT NULL DEFAULT 0,
    bestfit_x1 FLOAT NOT NULL DEFAULT 0,
    bestfit_x2 FLOAT NOT NULL DEFAULT 0,
    bestfit_x3 FLOAT NOT NULL DEFAULT 0,
    bestfit_x4 FLOAT NOT NULL DEFAULT 0,
    bestfit_y1 FLOAT NOT NULL DEFAULT 0,
    bestfit_y2 FLOAT NOT NULL DEFAULT 0,
    bestfit_y3 FLOAT NOT NULL DEFAULT 0,
    bestfit_y4 FLOAT NOT NULL DEFAULT 0,
    extent_top FLOAT NOT NULL DEFAULT 0,
    extent_bottom FLOAT NOT NULL DEFAULT 0,
    extent_left FLOAT NOT NULL DEFAULT 0,
    extent_right FLOAT NOT NULL DEFAULT 0
);
CREATE INDEX work_date ON Tickets (work_date);
CREATE INDEX completed ON Tickets (completed);
CREATE INDEX ticket ON Tickets (ticket, revision);

INSERT INTO Tickets (id, ticket, revision, original_ticket, type, priority, category, lookup, header, account, original_account, original_channel,
    channel, done_for, work_type, name, phone, caller, caller_phone, caller_type, contact, contact_phone, address1, city, cstate, zip, email, best_time,
    state, county, st, co, place, subdivision, st_from_address, st_to_address, street, cross1, cross2, lot, latitude, longitude, location, remarks,
    comments, extent, reference, map_reference, uob, taken_source, taken_version, instructions, explosives, client_name,
    completed, started, work_date, expires, replace_by_date, response_due, meet_date, legal_date, original_date, client_time, client_secs,
    meet, boring, emergency, white_paint)
VALUES
 (1, 'A000000101', '00', '', 'NORM', 'NORM', 'LREQ', 'STREET', 'ROUTINE', 'oper1', 'oper1', '001', '001', 'Riverbend Water Co', 'WATER MAIN REPAIR',
  'Example Paving LLC', '5550300001', 'Pat Sample', '5550300002', 'CONT', 'Lee Example', '5550300003', '12 Quarry Ln', 'Northwood', 'OH', '43001',
  'pat@paving.example', 'MORNINGS', 'OH', 'ALDER', '39', '001', 'NORTHWOOD', 'MAPLE RIDGE', '100', '180', 'MAPLE RIDGE RD', 'OAK ST', 'ELM ST', '7',
  '40.1010', '-82.5010', 'MARK BOTH SIDES OF MAPLE RIDGE RD FROM OAK ST TO ELM ST', 'CALL BEFORE ARRIVAL', 'GATE CODE 1234', '200 FT', 'WO-5521', 'MAP 12',
  'U', 'PHONE', '1.0', 'WHITE FLAGS', 'NO', 'OPER01',
  datetime('now', 'localtime', '-1 day', 'start of day', '+9 hours'), datetime('now', 'localtime', '-1 day', 'start of day', '+8 hours', '+50 minutes'),
  datetime('now', 'localtime', '+2 days', 'start of day', '+7 hours'), datetime('now', 'localtime', '+20 days', 'start of day'),
  datetime('now', 'localtime', '+15 days', 'start of day'), datetime('now', 'localtime', '+2 days', 'start of day', '+7 hours'),
  datetime('now', 'localtime', '+1 day', 'start of day', '+10 hours'), datetime('now', 'localtime', '+2 days', 'start of day'),
  datetime('now', 'localtime', '-1 day', 'start of day', '+9 hours'), datetime('now', 'localtime', '-1 day', 'start of day', '+8 hours', '+50 minutes'), 95,
  1, 0, 0, 1),
 (2, 'A000000102', '00', '', 'EMER', 'EMER', 'LREQ', 'GRID', 'EMERGENCY', 'oper1', 'oper1', '001', '001', 'Northgate Electric', 'POLE REPLACEMENT',
  'Brightline Electric Inc', '5550300011', 'Sam Placeholder', '5550300012', 'CONT', 'Sam Placeholder', '5550300012', '9 Spark Ave', 'Fernvale', 'OH', '43003',
  'sam@brightline.example', 'ANYTIME', 'OH', 'BIRCH', '39', '003', 'FERNVALE', '', '2200', '2200', 'HOLLOW CREEK RD', 'MILL RD', '', '',
  '40.2020', '-82.6020', 'AROUND POLE 2200 HOLLOW CREEK RD', 'CREW ON SITE', '', '50 FT', 'WO-5522', 'MAP 14',
  'O', 'WEB', '2.1', '', 'NO', 'OPER01',
  datetime('now', 'localtime', '-2 days', 'start of day', '+14 hours'), datetime('now', 'localtime', '-2 days', 'start of day', '+13 hours', '+55 minutes'),
  datetime('now', 'localtime', '-2 days', 'start of day', '+15 hours'), datetime('now', 'localtime', '+18 days', 'start of day'),
  datetime('now', 'localtime', '+13 days', 'start of day'), datetime('now', 'localtime', '-2 days', 'start of day', '+16 hours'),
  datetime('now', 'localtime', '-2 days', 'start of day', '+15 hours'), datetime('now', 'localtime', '-2 days', 'start of day'),
  datetime('now', 'localtime', '-2 days', 'start of day', '+14 hours'), NULL, 0,
  0, 0, 1, 0),
 (3, 'A000000103', '01', 'A000000099', 'UPDT', 'NORM', 'LREQ', 'STREET', 'UPDATE', 'oper1', 'admin', '000', '001', 'Riverbend Water Co', 'SERVICE LINE',
  'Cobblestone Builders', '5550300021', 'Jo Fictional', '5550300022', 'HOME', 'Jo Fictional', '5550300022', '4 Pebble Ct', 'Lakeport', 'OH', '43005',
  'jo@cobble.example', 'AFTERNOONS', 'OH', 'CEDAR', '39', '005', 'LAKEPORT', 'STONEGATE', '14', '14', 'PEBBLE CT', 'RIVER DR', '', '22',
  '40.3030', '-82.7030', 'FRONT YARD OF 14 PEBBLE CT', '', '', '30 FT', '', 'MAP 20',
  'B', 'PHONE', '1.0', '', 'NO', 'OPER01',
  datetime('now', 'localtime', 'start of day', '+8 hours'), datetime('now', 'localtime', 'start of day', '+7 hours', '+45 minutes'),
  datetime('now', 'localtime', '+3 days', 'start of day', '+7 hours'), datetime('now', 'localtime', '+21 days', 'start of day'),
  datetime('now', 'localtime', '+16 days', 'start of day'), datetime('now', 'localtime', '+3 days', 'start of day', '+7 hours'),
  datetime('now', 'localtime', '+3 days', 'start of day'), datetime('now', 'localtime', '+3 days', 'start of day'),
  datetime('now', 'localtime', '-6 days', 'start of day', '+10 hours'), datetime('now', 'localtime', 'start of day', '+7 hours', '+45 minutes'), 0,
  0, 1, 0, 0),
 (4, 'A000000104', '00', '', 'NORM', 'NORM', 'DSGN', 'GRID', 'DESIGN', 'admin', 'admin', '000', '000', 'Tallgrass Telecom', 'FIBER DESIGN',
  'Summit Surveyors', '5550300031', 'Alex Invented', '5550300032', 'CONT', 'Alex Invented', '5550300032', '77 Ridge Way', 'Northwood', 'OH', '43001',
  'alex@summit.example', 'MORNINGS', 'OH', 'ALDER', '39', '001', 'NORTHWOOD', 'PINE HILL', '300', '420', 'PINE HILL DR', 'OAK ST', '', '',
  '40.1110', '-82.5110', 'ALONG PINE HILL DR FOR PLANNED FIBER ROUTE', '', '', '500 FT', 'WO-5524', 'MAP 12',
  'U', 'WEB', '2.1', '', 'NO', '',
  datetime('now', 'localtime', '-3 days', 'start of day', '+11 hours'), datetime('now', 'localtime', '-3 days', 'start of day', '+10 hours', '+40 minutes'),
  datetime('now', 'localtime', '+1 day', 'start of day', '+7 hours'), datetime('now', 'localtime', '+17 days', 'start of day'),
  datetime('now', 'localtime', '+12 days', 'start of day'), datetime('now', 'localtime', '+1 day', 'start of day', '+7 hours'),
  datetime('now', 'localtime', '+1 day', 'start of day'), datetime('now', 'localtime', '+1 day', 'start of day'),
  datetime('now', 'localtime', '-3 days', 'start of day', '+11 hours'), NULL, 0,
  0, 1, 0, 1);

CREATE TABLE Ticket_Members (ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, member_id INT NOT NULL,
    show BIT NOT NULL DEFAULT 1, deliver BIT NOT NULL DEFAULT 1, add_county BIT NOT NULL DEFAULT 0, rem_county BIT NOT NULL DEFAULT 0,
    add_place BIT NOT NULL DEFAULT 0, rem_place BIT NOT NULL DEFAULT 0, add_polygon BIT NOT NULL DEFAULT 0, rem_polygon BIT NOT NULL DEFAULT 0,
    add_street BIT NOT NULL DEFAULT 0, rem_street BIT NOT NULL DEFAULT 0, add_operator BIT NOT NULL DEFAULT 0, rem_operator BIT NOT NULL DEFAULT 0,
    add_strategy BIT NOT NULL DEFAULT 0, rem_strategy BIT NOT NULL DEFAULT 0, rem_contractor BIT NOT NULL DEFAULT 0, rem_inactive BIT NOT NULL DEFAULT 0);
INSERT INTO Ticket_Members (ticket, revision, member_id, add_polygon) VALUES ('A000000101', '00', 1, 1), ('A000000101', '00', 2, 1),
    ('A000000102', '00', 2, 1), ('A000000102', '00', 3, 1), ('A000000103', '01', 1, 1), ('A000000104', '00', 3, 1);
INSERT INTO Ticket_Members (ticket, revision, member_id, deliver, add_street) VALUES ('A000000101', '00', 3, 0, 1);

CREATE TABLE Ticket_Deliveries (ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, member_id INT NOT NULL,
    delivered DATETIME NOT NULL, sequence INT NOT NULL, destination_type TEXT NOT NULL, sys_id TEXT NOT NULL, attempts INT NOT NULL DEFAULT 1,
    type TEXT NOT NULL DEFAULT '', category TEXT NOT NULL DEFAULT '', priority TEXT NOT NULL DEFAULT '');
INSERT INTO Ticket_Deliveries (ticket, revision, member_id, delivered, sequence, destination_type, sys_id)
SELECT TM.ticket, TM.revision, TM.member_id, datetime(T.completed, '+2 minutes'), TM.member_id, 'EMAIL', 'SYS' || T.id || TM.member_id
FROM Ticket_Members TM, Tickets T WHERE T.ticket = TM.ticket AND T.revision = TM.revision AND TM.deliver = 1;

CREATE TABLE Ticket_Polygons (ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, name TEXT NOT NULL COLLATE NOCASE,
    polygon INT NOT NULL, st TEXT NOT NULL, co TEXT NOT NULL, map TEXT NOT NULL DEFAULT '', show BIT NOT NULL DEFAULT 1,
    add_operator BIT NOT NULL DEFAULT 0, gridlet INT NOT NULL DEFAULT 0);
INSERT INTO Ticket_Polygons (ticket, revision, name, polygon, st, co, map) VALUES
    ('A000000101', '00', 'N40W82A1', 101, '39', '001', 'MAP 12'), ('A000000101', '00', 'N40W82A2', 102, '39', '001', 'MAP 12'),
    ('A000000102', '00', 'N40W82B1', 201, '39', '003', 'MAP 14'), ('A000000103', '01', 'N40W82C1', 301, '39', '005', 'MAP 20'),
    ('A000000104', '00', 'N40W82A3', 103, '39', '001', 'MAP 12');

CREATE TABLE Ticket_Updates (old_ticket TEXT NOT NULL COLLATE NOCASE, new_ticket TEXT NOT NULL, updated DATETIME NOT NULL);
INSERT INTO Ticket_Updates VALUES ('A000000099', 'A000000103', datetime('now', 'localtime', 'start of day', '+8 hours'));

CREATE TABLE Ticket_Shape_Vertices (id INT NOT NULL, ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, sequence INT NOT NULL,
    lat1 FLOAT, long1 FLOAT, lat2 FLOAT, long2 FLOAT, lat3 FLOAT, long3 FLOAT, lat4 FLOAT, long4 FLOAT, lat5 FLOAT, long5 FLOAT,
    lat6 FLOAT, long6 FLOAT, lat7 FLOAT, long7 FLOAT, lat8 FLOAT, long8 FLOAT, lat9 FLOAT, long9 FLOAT);
INSERT INTO Ticket_Shape_Vertices (id, ticket, revision, sequence, lat1, long1, lat2, long2, lat3, long3, lat4, long4) VALUES
    (1, 'A000000101', '00', 1, 40.1000, -82.5020, 40.1020, -82.5020, 40.1020, -82.5000, 40.1000, -82.5000);

CREATE TABLE Ticket_Verifies (id INT NOT NULL, ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, verified DATETIME NOT NULL,
    account TEXT NOT NULL, type BIT NOT NULL DEFAULT 0, completed DATETIME NOT NULL, taken_source TEXT NOT NULL DEFAULT 'PHONE',
    taken_version TEXT NOT NULL DEFAULT '1.0', verified_by TEXT NOT NULL DEFAULT '', verified_type TEXT NOT NULL DEFAULT '',
    verified_comments TEXT NOT NULL DEFAULT '');
INSERT INTO Ticket_Verifies (id, ticket, revision, verified, account, completed, verified_by, verified_type, verified_comments) VALUES
    (1, 'A000000101', '00', datetime('now', 'localtime', '-1 day', 'start of day', '+9 hours', '+30 minutes'), 'oper1',
     datetime('now', 'localtime', '-1 day', 'start of day', '+9 hours'), 'Pat Sample', 'PHONE', 'READ BACK OK');

CREATE TABLE Ticket_Appointments (ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, member_id INT NOT NULL,
    appointment_date DATETIME NOT NULL);
INSERT INTO Ticket_Appointments VALUES ('A000000101', '00', 2, datetime('now', 'localtime', '+1 day', 'start of day', '+10 hours'));

CREATE TABLE Ticket_Responses (ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, member_id INT NOT NULL,
    response TEXT NOT NULL COLLATE NOCASE, responded DATETIME NOT NULL, response_by TEXT NOT NULL, scheduled DATETIME, sys_id TEXT NOT NULL);
INSERT INTO Ticket_Responses VALUES ('A000000101', '00', 1, '001', datetime('now', 'localtime', 'start of day', '+7 hours'), 'RBW LOCATOR', NULL, 'R1001');
INSERT INTO Ticket_Responses VALUES ('A000000102', '00', 3, '002', datetime('now', 'localtime', '-1 day', 'start of day', '+7 hours'), 'TLC LOCATOR', NULL, 'R1002');

CREATE TABLE Ticket_Places (ticket TEXT NOT NULL COLLATE NOCASE, revision TEXT NOT NULL COLLATE NOCASE, place TEXT NOT NULL COLLATE NOCASE,
    state TEXT NOT NULL, county TEXT NOT NULL);
INSERT INTO Ticket_Places VALUES ('A000000101', '00', 'NORTHWOOD', 'OH', 'ALDER'), ('A000000102', '00', 'FERNVALE', 'OH', 'BIRCH'),
    ('A000000103', '01', 'LAKEPORT', 'OH', 'CEDAR'), ('A000000104', '00', 'NORTHWOOD', 'OH', 'ALDER');

CREATE TABLE program_log (created DATETIME, account TEXT, host TEXT, ip TEXT, program TEXT, revision TEXT);
CREATE TABLE error_reports (received DATETIME, message TEXT);
CREATE TABLE ticketsearch_log (logged DATETIME, procedure_name TEXT, account TEXT, arguments TEXT);

-- Map layers (QMBulk, Map.vb): the layer's attributes and its geometry "x,y,x,y[:x,y,...]" in
-- longitude,latitude; made-up features around the seed tickets.
CREATE TABLE map_roads (id INTEGER PRIMARY KEY, fullname TEXT COLLATE NOCASE, fename TEXT COLLATE NOCASE, fraddl INT, toaddl INT,
    fraddr INT, toaddr INT, strnum TEXT, cfcc2 TEXT, isalt TEXT, shape TEXT);
INSERT INTO map_roads (fullname, fename, fraddl, toaddl, fraddr, toaddr, strnum, cfcc2, isalt, shape) VALUES
    ('MAPLE RIDGE RD', 'MAPLE RIDGE', 100, 198, 101, 199, '100', 'A4', 'False', '-82.5100,40.1010,-82.5050,40.1010,-82.5000,40.1010'),
    ('MAPLE RIDGE RD', 'MAPLE RIDGE', 200, 298, 201, 299, '200', 'A4', 'False', '-82.5000,40.1010,-82.4950,40.1010,-82.4900,40.1010'),
    ('OAK ST', 'OAK', 1000, 1098, 1001, 1099, '1000', 'A4', 'False', '-82.5050,40.0950,-82.5050,40.1010,-82.5050,40.1150'),
    ('ELM ST', 'ELM', 500, 598, 501, 599, '500', 'A4', 'False', '-82.4950,40.0950,-82.4950,40.1010,-82.4950,40.1100'),
    ('PINE HILL DR', 'PINE HILL', 300, 498, 301, 499, '300', 'A4', 'False', '-82.5200,40.1110,-82.5050,40.1110'),
    ('STATE RTE 7', 'STATE RTE 7', 0, 0, 0, 0, '0', 'A2', 'False', '-82.5200,40.1060,-82.4800,40.1060'),
    ('I 99', 'I 99', 0, 0, 0, 0, '0', 'A1', 'False', '-82.5150,40.0900,-82.5150,40.1200'),
    ('HOLLOW CREEK RD', 'HOLLOW CREEK', 2100, 2298, 2101, 2299, '2100', 'A4', 'False', '-82.6100,40.2020,-82.5950,40.2020'),
    ('MILL RD', 'MILL', 10, 98, 11, 99, '10', 'A4', 'False', '-82.6020,40.1950,-82.6020,40.2100'),
    ('PEBBLE CT', 'PEBBLE', 2, 98, 1, 99, '2', 'A4', 'False', '-82.7060,40.3030,-82.7000,40.3030'),
    ('RIVER DR', 'RIVER', 100, 198, 101, 199, '100', 'A4', 'False', '-82.7030,40.2950,-82.7030,40.3100');
CREATE TABLE map_grids (id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE, shape TEXT);
INSERT INTO map_grids (name, shape) VALUES
    ('N40W82A1', '-82.5025,40.1000,-82.5000,40.1000,-82.5000,40.1025,-82.5025,40.1025,-82.5025,40.1000'),
    ('N40W82A2', '-82.5000,40.1000,-82.4975,40.1000,-82.4975,40.1025,-82.5000,40.1025,-82.5000,40.1000'),
    ('N40W82A3', '-82.5125,40.1100,-82.5100,40.1100,-82.5100,40.1125,-82.5125,40.1125,-82.5125,40.1100'),
    ('N40W82B1', '-82.6025,40.2000,-82.6000,40.2000,-82.6000,40.2025,-82.6025,40.2025,-82.6025,40.2000'),
    ('N40W82C1', '-82.7050,40.3025,-82.7025,40.3025,-82.7025,40.3050,-82.7050,40.3050,-82.7050,40.3025');
CREATE TABLE map_places (id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE, shape TEXT);
INSERT INTO map_places (name, shape) VALUES
    ('NORTHWOOD', '-82.5300,40.0900,-82.4700,40.0900,-82.4700,40.1300,-82.5300,40.1300,-82.5300,40.0900'),
    ('FERNVALE', '-82.6200,40.1900,-82.5800,40.1900,-82.5800,40.2200,-82.6200,40.2200,-82.6200,40.1900'),
    ('LAKEPORT', '-82.7200,40.2900,-82.6800,40.2900,-82.6800,40.3200,-82.7200,40.3200,-82.7200,40.2900');
CREATE TABLE map_mcds (id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE, shape TEXT);
INSERT INTO map_mcds (name, shape) VALUES
    ('ALDER TWP', '-82.5500,40.0500,-82.4500,40.0500,-82.4500,40.1500,-82.5500,40.1500,-82.5500,40.0500');
CREATE TABLE map_deci (id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE, shape TEXT);
INSERT INTO map_deci (name, shape) VALUES ('NORTHWOOD', '-82.5000,40.1100'), ('FERNVALE', '-82.6000,40.2000'), ('LAKEPORT', '-82.7000,40.3000');
CREATE TABLE map_parcel39001 (id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE, owner TEXT COLLATE NOCASE, class TEXT, shape TEXT);
INSERT INTO map_parcel39001 (name, owner, class, shape) VALUES
    ('P-1001', 'SAMPLE PAT', 'RES', '-82.5030,40.1012,-82.5020,40.1012,-82.5020,40.1020,-82.5030,40.1020,-82.5030,40.1012'),
    ('P-1002', 'EXAMPLE PAVING LLC', 'COM', '-82.5020,40.1012,-82.5010,40.1012,-82.5010,40.1020,-82.5020,40.1020,-82.5020,40.1012');
CREATE TABLE map_rrmp39001 (id INTEGER PRIMARY KEY, full_name TEXT COLLATE NOCASE, shape TEXT);
INSERT INTO map_rrmp39001 (full_name, shape) VALUES ('MP 12.0', '-82.5080,40.0980'), ('MP 12.5', '-82.5040,40.0980');
CREATE TABLE map_counties (state TEXT COLLATE NOCASE, county TEXT COLLATE NOCASE, top FLOAT, bottom FLOAT, left FLOAT, right FLOAT);
INSERT INTO map_counties VALUES ('OH', 'ALDER', 40.15, 40.05, -82.55, -82.45), ('OH', 'BIRCH', 40.25, 40.15, -82.65, -82.55),
    ('OH', 'CEDAR', 40.35, 40.25, -82.75, -82.65);

-- Member notification areas (the map's member view): grids with their members, and drawn shapes.
CREATE TABLE polygons (polygon INT, name TEXT COLLATE NOCASE, st TEXT, co TEXT, always_notify BIT, birth DATETIME, death DATETIME);
INSERT INTO polygons VALUES (101, 'N40W82A1', '39', '001', 1, '2000-01-01 00:00:00', '2099-12-31 00:00:00'),
    (102, 'N40W82A2', '39', '001', 1, '2000-01-01 00:00:00', '2099-12-31 00:00:00');
CREATE TABLE polygon_members (polygon INT, gridlet INT, member_id INT);
INSERT INTO polygon_members VALUES (101, 0, 1), (101, 0, 2), (102, 0, 2);
CREATE TABLE shapes (polygon_id INT, name TEXT, member_id INT, long_min FLOAT, long_max FLOAT, lat_min FLOAT, lat_max FLOAT,
    birth DATETIME, death DATETIME);
INSERT INTO shapes VALUES (501, 'TLC FIBER, ROUTE 1', 3, -82.5040, -82.4990, 40.1005, 40.1015, '2000-01-01 00:00:00', '2099-12-31 00:00:00');
CREATE TABLE shape_vertices (polygon_id INT, sequence INT,
    lat1 FLOAT NOT NULL DEFAULT 0, long1 FLOAT NOT NULL DEFAULT 0, lat2 FLOAT NOT NULL DEFAULT 0, long2 FLOAT NOT NULL DEFAULT 0,
    lat3 FLOAT NOT NULL DEFAULT 0, long3 FLOAT NOT NULL DEFAULT 0, lat4 FLOAT NOT NULL DEFAULT 0, long4 FLOAT NOT NULL DEFAULT 0,
    lat5 FLOAT NOT NULL DEFAULT 0, long5 FLOAT NOT NULL DEFAULT 0, lat6 FLOAT NOT NULL DEFAULT 0, long6 FLOAT NOT NULL DEFAULT 0,
    lat7 FLOAT NOT NULL DEFAULT 0, long7 FLOAT NOT NULL DEFAULT 0, lat8 FLOAT NOT NULL DEFAULT 0, long8 FLOAT NOT NULL DEFAULT 0,
    lat9 FLOAT NOT NULL DEFAULT 0, long9 FLOAT NOT NULL DEFAULT 0);
INSERT INTO shape_vertices (polygon_id, sequence, lat1, long1, lat2, long2, lat3, long3, lat4, long4) VALUES
    (501, 1, 40.1005, -82.5040, 40.1005, -82.4990, 40.1015, -82.4990, 40.1015, -82.5040);

-- Calls that the voice-recording stand-in (Voice.vb) has a recording of, by the client's key
-- "client_name:yyMMddHHmmss:client_secs": the call of A000000101 only.
CREATE TABLE voice_recordings (recording_key TEXT, ticket TEXT);
INSERT INTO voice_recordings SELECT client_name || ':' || substr(strftime('%Y%m%d%H%M%S', client_time), 3) || ':' || client_secs, ticket FROM Tickets WHERE id = 1;

-- The long-term storage server's settings (retention in years) and its e-mail delivery queue.
CREATE TABLE System_Variables (name TEXT COLLATE NOCASE, value TEXT);
INSERT INTO System_Variables VALUES ('LONGTERM_RETENTION', '3');
CREATE TABLE email_deliveries (queued DATETIME, account TEXT, db TEXT, email TEXT, company TEXT, contact TEXT, ticket TEXT, revision TEXT);
