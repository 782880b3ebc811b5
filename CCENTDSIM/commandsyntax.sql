-- Command syntax of the engine (CCENTDSIM, module modcon): the tables it matches a typed line
-- against, with one row for each word of each command it carries out. Loaded after
-- commandsbackup.sql into commandsbackup.mdb by the build.
--
-- tblsublabcmds holds the first word of a command for one prompt (commandprompt) and one device
-- kind (ref: 1 router, 2 switch, 3 PC); tblsublabcmds1 .. tblsublabcmds9 hold the second to tenth
-- words, each row under its parent through ref = the parent's tbl_index. The engine reads these
-- columns by position (modcon.vb commandcheck1, the pieces that match each level's word and argument, modcon.SwitchRipListAndHelpLevels.vb), so their
-- order is fixed:
--   tblsublabcmds: 3 command, 4 prompt after the command, 5 valid, 6 stores values, 9 how many,
--     10-12 and 7 (17 on the "do" path) the names they are stored under, 13 more words needed,
--     14 reply.
--   tblsublabcmds1..9: 1 word, a <PLACEHOLDER> checked by syntaxtblecheck, or end_cmd (where the
--     command may stop), 2 stores values, 3 how many, 4-6 and 11 the names, 7 more words follow,
--     8 reply, 9 help text.
-- A name is a Config_Variable row of routervariables (ConfigureDevice), prefixed with the port,
-- line or PC interface in use, or, on a router interface, a column of int_det (frame_map on a
-- subinterface) (add_int_details). col8, col10, col15 and col16 hold positions the engine skips.
-- tblevalsyntax lists the placeholders syntaxtblecheck knows; prevmodecmds the words "do" takes.
-- The rows are grouped by family of commands, then by first word, prompt and device.

CREATE TABLE tblsublabcmds (
    tbl_index LONG PRIMARY KEY,
    commandprompt TEXT COLLATE NOCASE,
    ref LONG,
    command TEXT COLLATE NOCASE,
    next_prompt TEXT COLLATE NOCASE,
    valid YESNO NOT NULL DEFAULT 0,
    has_params YESNO NOT NULL DEFAULT 0,
    param4 TEXT COLLATE NOCASE,
    col8 TEXT COLLATE NOCASE,
    param_count LONG NOT NULL DEFAULT 0,
    param1 TEXT COLLATE NOCASE,
    param2 TEXT COLLATE NOCASE,
    param3 TEXT COLLATE NOCASE,
    incomplete YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    col15 TEXT COLLATE NOCASE,
    col16 TEXT COLLATE NOCASE,
    param4_alt TEXT COLLATE NOCASE
);

CREATE TABLE tblsublabcmds1 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds2 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds3 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds4 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds5 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds6 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds7 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds8 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblsublabcmds9 (
    tbl_index LONG PRIMARY KEY,
    command TEXT COLLATE NOCASE,
    has_values YESNO NOT NULL DEFAULT 0,
    value_count LONG NOT NULL DEFAULT 0,
    value1 TEXT COLLATE NOCASE,
    value2 TEXT COLLATE NOCASE,
    value3 TEXT COLLATE NOCASE,
    more_words YESNO NOT NULL DEFAULT 0,
    response TEXT COLLATE NOCASE NOT NULL DEFAULT '',
    help_text TEXT COLLATE NOCASE,
    col10 TEXT COLLATE NOCASE,
    value4 TEXT COLLATE NOCASE,
    ref LONG
);

CREATE TABLE tblevalsyntax (
    syntax_id LONG PRIMARY KEY,
    syntax_name TEXT COLLATE NOCASE
);

CREATE TABLE prevmodecmds (
    command TEXT COLLATE NOCASE,
    devindex LONG
);


-- ======================================================================
-- mode changes: enable, disable, configure terminal, exit, end, vlan database

-- enable at > (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (1, '>', 1, 'enable', '#', 1);

-- enable at > (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (2, '>', 2, 'enable', '#', 1);

-- disable at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (3, '#', 1, 'disable', '>', 1);

-- disable at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (4, '#', 2, 'disable', '>', 1);

-- configure at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (5, '#', 1, 'configure', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, response) VALUES (1, 5, 'terminal', 'Enter configuration commands, one per line.  End with CNTL/Z.');

-- configure at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (6, '#', 2, 'configure', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, response) VALUES (2, 6, 'terminal', 'Enter configuration commands, one per line.  End with CNTL/Z.');

-- exit at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (7, '(config)#', 1, 'exit', '#', 1);

-- exit at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (8, '(config)#', 2, 'exit', '#', 1);

-- exit at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (9, '(config-if)#', 1, 'exit', '(config)#', 1);

-- exit at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (10, '(config-subif)#', 1, 'exit', '(config)#', 1);

-- exit at (config-line)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (11, '(config-line)#', 1, 'exit', '(config)#', 1);

-- exit at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (12, '(config-router)#', 1, 'exit', '(config)#', 1);

-- exit at (config-dhcp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (13, '(config-dhcp)#', 1, 'exit', '(config)#', 1);

-- exit at (config-std-nacl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (14, '(config-std-nacl)#', 1, 'exit', '(config)#', 1);

-- exit at (config-ext-acl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (15, '(config-ext-acl)#', 1, 'exit', '(config)#', 1);

-- exit at (config-isakmp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (16, '(config-isakmp)#', 1, 'exit', '(config)#', 1);

-- exit at (cfg-crypto-trans)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (17, '(cfg-crypto-trans)#', 1, 'exit', '(config)#', 1);

-- exit at (config-crypto-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (18, '(config-crypto-map)#', 1, 'exit', '(config)#', 1);

-- exit at (config-route-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (19, '(config-route-map)#', 1, 'exit', '(config)#', 1);

-- end at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (20, '(config)#', 1, 'end', '#', 1);

-- end at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (21, '(config-if)#', 1, 'end', '#', 1);

-- end at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (22, '(config-subif)#', 1, 'end', '#', 1);

-- end at (config-line)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (23, '(config-line)#', 1, 'end', '#', 1);

-- end at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (24, '(config-router)#', 1, 'end', '#', 1);

-- end at (config-dhcp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (25, '(config-dhcp)#', 1, 'end', '#', 1);

-- end at (config-std-nacl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (26, '(config-std-nacl)#', 1, 'end', '#', 1);

-- end at (config-ext-acl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (27, '(config-ext-acl)#', 1, 'end', '#', 1);

-- end at (config-isakmp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (28, '(config-isakmp)#', 1, 'end', '#', 1);

-- end at (cfg-crypto-trans)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (29, '(cfg-crypto-trans)#', 1, 'end', '#', 1);

-- end at (config-crypto-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (30, '(config-crypto-map)#', 1, 'end', '#', 1);

-- end at (config-route-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (31, '(config-route-map)#', 1, 'end', '#', 1);

-- exit at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (32, '(config-if)#', 2, 'exit', '(config)#', 1);

-- exit at (config-if-range)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (33, '(config-if-range)#', 2, 'exit', '(config)#', 1);

-- exit at (config-line)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (34, '(config-line)#', 2, 'exit', '(config)#', 1);

-- exit at (config-vlan)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (35, '(config-vlan)#', 2, 'exit', '(config)#', 1);

-- end at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (36, '(config)#', 2, 'end', '#', 1);

-- end at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (37, '(config-if)#', 2, 'end', '#', 1);

-- end at (config-if-range)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (38, '(config-if-range)#', 2, 'end', '#', 1);

-- end at (config-line)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (39, '(config-line)#', 2, 'end', '#', 1);

-- end at (config-vlan)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (40, '(config-vlan)#', 2, 'end', '#', 1);

-- vlan at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (41, '#', 2, 'vlan', '(vlan)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (3, 41, 'database');

-- exit at (vlan)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (42, '(vlan)#', 2, 'exit', '#', 1);

-- ======================================================================
-- hostname

-- hostname at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (43, '(config)#', 1, 'hostname', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (4, 43, '<WORD>', 1, 1, 'hostname');

-- hostname at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (44, '(config)#', 2, 'hostname', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (5, 44, '<WORD>', 1, 1, 'hostname');

-- ======================================================================
-- global settings: banner, enable secret/password, line passwords, ip routing, domain, cdp

-- banner at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (45, '(config)#', 1, 'banner', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (6, 45, 'motd', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (1, 6, '<BANNER>', 1, 1, 'banner');

-- banner at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (46, '(config)#', 2, 'banner', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (7, 46, 'motd', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (2, 7, '<BANNER>', 1, 1, 'banner');

-- enable at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (47, '(config)#', 1, 'enable', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (8, 47, 'secret', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (3, 8, '<WORD>', 1, 1, 'secret_password');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (9, 47, 'password', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (4, 9, '<WORD>', 1, 1, 'enable_password');

-- enable at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (48, '(config)#', 2, 'enable', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (10, 48, 'secret', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (5, 10, '<WORD>', 1, 1, 'secret_password');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (11, 48, 'password', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (6, 11, '<WORD>', 1, 1, 'enable_password');

-- line at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (49, '(config)#', 1, 'line', '(config-line)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (12, 49, 'console', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (7, 12, '0');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (13, 49, 'aux', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (8, 13, '0');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (14, 49, 'vty', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (9, 14, '0', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (1, 9, '4');

-- line at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (50, '(config)#', 2, 'line', '(config-line)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (15, 50, 'console', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (10, 15, '0');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (16, 50, 'aux', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (11, 16, '0');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (17, 50, 'vty', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (12, 17, '0', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (2, 12, '15');

-- password at (config-line)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (51, '(config-line)#', 1, 'password', '(config-line)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (18, 51, '<WORD>', 1, 1, 'pass');

-- password at (config-line)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (52, '(config-line)#', 2, 'password', '(config-line)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (19, 52, '<WORD>', 1, 1, 'pass');

-- login at (config-line)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (53, '(config-line)#', 1, 'login', '(config-line)#', 1);

-- login at (config-line)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid) VALUES (54, '(config-line)#', 2, 'login', '(config-line)#', 1);

-- cdp at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (55, '(config)#', 1, 'cdp', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (20, 55, 'run', 1, 1, 'cdp_enabled');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (21, 55, 'timer', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (13, 21, '<SECONDS>', 1, 1, 'cdp_send');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (22, 55, 'holdtime', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (14, 22, '<SECONDS>', 1, 1, 'cdp_holdtime');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (23, 55, 'advertise-v2', 1, 1, 'cdp_advertise');

-- cdp at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (56, '(config)#', 2, 'cdp', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (24, 56, 'run', 1, 1, 'cdp_enabled');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (25, 56, 'timer', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (15, 25, '<SECONDS>', 1, 1, 'cdp_send');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (26, 56, 'holdtime', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (16, 26, '<SECONDS>', 1, 1, 'cdp_holdtime');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (27, 56, 'advertise-v2', 1, 1, 'cdp_advertise');

-- no at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (57, '(config)#', 1, 'no', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (28, 57, 'banner', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (17, 28, 'motd', 1, 1, 'banner');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (29, 57, 'cdp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (18, 29, 'run', 1, 1, 'cdp_enabled');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (30, 57, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (19, 30, 'routing');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (20, 30, 'domain-lookup');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (21, 30, 'route', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (3, 21, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (1, 3, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, has_values, value_count, value1) VALUES (1, 1, '<A.B.C.D>', 1, 1, 'default_gateway');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (22, 30, 'nat', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (4, 22, 'inside', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (2, 4, 'source', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (2, 2, 'static', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (1, 2, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (1, 1, '<A.B.C.D>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (3, 2, 'list', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (2, 3, '<ANUM>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (2, 2, 'pool', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (1, 2, '<Pool_Name>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (5, 22, 'outside', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (3, 5, 'source', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (4, 3, 'static', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (3, 4, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (3, 3, '<A.B.C.D>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (6, 22, 'pool', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (4, 6, '<Pool_Name>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (5, 4, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (4, 5, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (4, 4, 'netmask', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (2, 4, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (31, 57, 'router', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (23, 31, 'rip');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (24, 31, 'ospf', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (7, 24, '<PROC_ID1>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (25, 31, 'eigrp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (8, 25, '<AS_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (26, 31, 'bgp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (9, 26, '<AUT_SYSNUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (32, 57, 'access-list', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (27, 32, '<ANUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (28, 32, '<ANUM1>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (33, 57, '<ipv6>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (29, 33, 'route', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (10, 29, '<ipv6-prefix/prefixlength>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (5, 10, '<ipv6-nexthopadd>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (6, 10, 'serial', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (6, 6, '<PORT1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (7, 10, 'fastethernet', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (7, 7, '<PORT1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (8, 10, 'ethernet', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (8, 8, '<PORT1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (11, 29, '::/0', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (9, 11, '<ipv6-nexthopadd>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (10, 11, 'serial', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (9, 10, '<PORT1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (11, 11, 'fastethernet', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (10, 11, '<PORT1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (12, 11, 'ethernet', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (11, 12, '<PORT1>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (34, 57, 'service', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (30, 34, 'password-encryption');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (35, 57, 'security', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (31, 35, 'passwords', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (12, 31, 'min-length');

-- no at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (58, '(config)#', 2, 'no', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (36, 58, 'banner', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (32, 36, 'motd', 1, 1, 'banner');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (37, 58, 'cdp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (33, 37, 'run', 1, 1, 'cdp_enabled');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (38, 58, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (34, 38, 'routing');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (35, 38, 'domain-lookup');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (39, 58, 'vlan', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (36, 39, '<VLAN_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (40, 58, 'spanning-tree', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (37, 40, 'vlan', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (13, 37, '<VLAN_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (41, 58, 'service', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (38, 41, 'password-encryption');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (42, 58, 'security', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (39, 42, 'passwords', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (14, 39, 'min-length');

-- ip at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (59, '(config)#', 1, 'ip', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (43, 59, 'routing');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (44, 59, 'domain-name', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (40, 44, '<Domain_Name>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (45, 59, 'default-gateway', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (41, 45, '<A.B.C.D>', 1, 1, 'default_gateway');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (46, 59, 'route', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (42, 46, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (15, 42, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (13, 15, '<A.B.C.D>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (331, 46, '0.0.0.0', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (254, 331, '0.0.0.0', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, has_values, value_count, value1) VALUES (122, 254, '<A.B.C.D>', 1, 1, 'default_gateway');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (47, 59, 'access-list', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (43, 47, 'standard', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (16, 43, '<list_name>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (44, 47, 'extended', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (17, 44, '<list_name>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (48, 59, 'nat', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (45, 48, 'inside', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (18, 45, 'source', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (14, 18, 'static', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (12, 14, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (5, 12, '<A.B.C.D>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (15, 18, 'list', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (13, 15, '<ANUM>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (6, 13, 'pool', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (5, 6, '<Pool_Name>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (7, 13, 'interface', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (6, 7, 'serial', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command, more_words) VALUES (3, 6, '<PORT1>', 1);
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (1, 3, 'overload');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (7, 7, 'fastethernet', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command, more_words) VALUES (4, 7, '<PORT1>', 1);
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (2, 4, 'overload');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (8, 7, 'ethernet', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command, more_words) VALUES (5, 8, '<PORT1>', 1);
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (3, 5, 'overload');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (46, 48, 'outside', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (19, 46, 'source', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (16, 19, 'static', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (14, 16, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (8, 14, '<A.B.C.D>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (47, 48, 'pool', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (20, 47, '<Pool_Name>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (17, 20, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (15, 17, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (9, 15, 'netmask', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (9, 9, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (49, 59, 'dhcp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (48, 49, 'pool', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (21, 48, '<Pool_Name>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (50, 59, 'cef', 1, 1, 'ip_cef');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (51, 59, 'host', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (49, 51, '<WORD>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (22, 49, '<A.B.C.D>');

-- ip at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (60, '(config)#', 2, 'ip', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (52, 60, 'routing');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (53, 60, 'domain-name', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (50, 53, '<Domain_Name>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (54, 60, 'default-gateway', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (51, 54, '<A.B.C.D>', 1, 1, 'default_gateway');

-- ======================================================================
-- interface

-- interface at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (61, '(config)#', 1, 'interface', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (55, 61, 'fastethernet', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (52, 55, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (53, 55, '<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (23, 53, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (24, 53, 'point-to-point');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (56, 61, 'ethernet', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (54, 56, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (55, 56, '<PORT_NUMBER>.<SUBINT_NUM>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (25, 55, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (26, 55, 'point-to-point');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (56, 56, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (57, 61, 'serial', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (57, 57, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (58, 57, '<PORT_NUMBER>.<SUBINT_NUM>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (27, 58, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (28, 58, 'point-to-point');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (59, 57, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (60, 57, '<SLOT_NUMBER>/<PORT_NUMBER>.<SUBINT_NUM>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (29, 60, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (30, 60, 'point-to-point');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (58, 61, 'loopback', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (61, 58, '<LOOPBACK_NUM>', 1, 1, 'loopback_int');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (59, 61, 'bri', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (62, 59, '<PORT_NUMBER>');

-- interface at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (62, '(config)#', 2, 'interface', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (60, 62, 'FastEthernet', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (63, 60, '<PNUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (61, 62, 'vlan', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (64, 61, '<VLAN_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (62, 62, 'range', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (65, 62, 'FastEthernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (31, 65, '<PNUM>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (18, 31, '-', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (16, 18, '<PNUM1>');

-- ======================================================================
-- interface settings

-- ip at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (63, '(config-if)#', 1, 'ip', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (63, 63, 'address', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (66, 63, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (32, 66, '<A.B.C.D>', 1, 2, 'ip_address', 'mask_address');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (67, 63, 'dhcp');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (64, 63, 'access-group', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (68, 64, '<ANUM>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (33, 68, 'in');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (34, 68, 'out');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (69, 64, '<ANUM1>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (35, 69, 'in');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (36, 69, 'out');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (70, 64, '<list_name>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (37, 70, 'in');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (38, 70, 'out');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (65, 63, 'nat', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (71, 65, 'inside');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (72, 65, 'outside');

-- ip at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (64, '(config-subif)#', 1, 'ip', '(config-subif)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (66, 64, 'address', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (73, 66, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (39, 73, '<A.B.C.D>');

-- shutdown at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, has_params, param_count, param1, param2, param3) VALUES (65, '(config-if)#', 1, 'shutdown', '(config-if)#', 1, 1, 3, 'shutdown', 'line', 'prot');

-- shutdown at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, has_params, param_count, param1, param2, param3) VALUES (66, '(config-subif)#', 1, 'shutdown', '(config-subif)#', 1, 1, 3, 'shutdown', 'line', 'prot');

-- no at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (67, '(config-if)#', 1, 'no', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1, value2, value3) VALUES (67, 67, 'shutdown', 1, 3, 'shutdown', 'line', 'prot');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (68, 67, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (74, 68, 'address', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (40, 74, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (41, 74, 'dhcp');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (75, 68, 'access-group', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (42, 75, '<ANUM>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (19, 42, 'in');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (20, 42, 'out');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (43, 75, '<ANUM1>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (21, 43, 'in');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (22, 43, 'out');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (44, 75, '<list_name>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (23, 44, 'in');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (24, 44, 'out');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (69, 67, 'clock', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (76, 69, 'rate', 1, 1, 'clock_rate');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (70, 67, 'bandwidth', 1, 1, 'bandwidth');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (71, 67, 'cdp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (77, 71, 'enable', 1, 1, 'cdp_status');

-- no at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (68, '(config-subif)#', 1, 'no', '(config-subif)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1, value2, value3) VALUES (72, 68, 'shutdown', 1, 3, 'shutdown', 'line', 'prot');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (73, 68, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (78, 73, 'address');

-- description at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (69, '(config-if)#', 1, 'description', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (74, 69, '<LINE>', 1, 1, 'description');

-- description at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (70, '(config-subif)#', 1, 'description', '(config-subif)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (75, 70, '<LINE>', 1, 1, 'description');

-- clock at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (71, '(config-if)#', 1, 'clock', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (76, 71, 'rate', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (79, 76, '<CLOCK_RATE>', 1, 1, 'clock_rate');

-- bandwidth at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (72, '(config-if)#', 1, 'bandwidth', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (77, 72, '<BANDWIDTH>', 1, 1, 'bandwidth');

-- keepalive at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (73, '(config-if)#', 1, 'keepalive', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (78, 73, '<SECONDS>', 1, 1, 'keepalive');

-- cdp at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (74, '(config-if)#', 1, 'cdp', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (79, 74, 'enable', 1, 1, 'cdp_status');

-- encapsulation at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (75, '(config-if)#', 1, 'encapsulation', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (80, 75, '<PPP/HDLC>', 1, 1, 'encap_short');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (81, 75, 'frame-relay', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (80, 81, 'end_cmd', 1, 2, 'encap_short', 'frame_type');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (81, 81, 'ietf', 1, 2, 'encap_short', 'frame_type');

-- ip at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (76, '(config-if)#', 2, 'ip', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (82, 76, 'address', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (82, 82, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (45, 82, '<A.B.C.D>', 1, 2, 'FastEthernet1_ip_address', 'FastEthernet1_dec_mask');

-- shutdown at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, has_params, param_count, param1, param2, param3) VALUES (77, '(config-if)#', 2, 'shutdown', '(config-if)#', 1, 1, 3, 'shutdown', 'line', 'prot');

-- no at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (78, '(config-if)#', 2, 'no', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1, value2, value3) VALUES (83, 78, 'shutdown', 1, 3, 'shutdown', 'line', 'prot');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (84, 78, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (83, 84, 'address', 1, 2, 'FastEthernet1_ip_address', 'FastEthernet1_dec_mask');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (85, 78, 'switchport', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (84, 85, 'mode', 1, 2, 'trunk_opmode', 'trunk_admode');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2, value3) VALUES (85, 85, 'port-security', 1, 3, 'security', 'sec_max', 'sec_violat_mode');

-- duplex at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (79, '(config-if)#', 2, 'duplex', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (86, 79, '<DUPLEX_TYPE>', 1, 1, 'dtype');

-- speed at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (80, '(config-if)#', 2, 'speed', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (87, 80, '<SPEED>', 1, 1, 'speed');

-- ip at : (PC)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (81, ':', 3, 'ip', ':', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (88, 81, 'address', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (86, 88, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (46, 86, '<A.B.C.D>', 1, 2, 'ip_address', 'dec_mask');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (89, 81, 'default-gateway', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (87, 89, '<A.B.C.D>', 1, 1, 'default_gateway');

-- ======================================================================
-- switchport, port security, mac-address-table

-- switchport at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (82, '(config-if)#', 2, 'switchport', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (90, 82, 'mode', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (88, 90, 'access', 1, 2, 'trunk_opmode', 'trunk_admode');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (89, 90, 'trunk', 1, 2, 'trunk_opmode', 'trunk_admode');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (91, 82, 'access', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (90, 91, 'vlan', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1) VALUES (47, 90, '<VLAN_NUM>', 1, 1, 'vlan');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (92, 82, 'trunk', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (91, 92, 'encapsulation', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (48, 91, '<dotlq>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (93, 82, 'port-security', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (92, 93, 'end_cmd', 1, 1, 'security');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (93, 93, 'maximum', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1) VALUES (49, 93, '<MAX_MACADD>', 1, 1, 'sec_max');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (94, 93, 'violation', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1) VALUES (50, 94, '<VIOLAT_MODE>', 1, 1, 'sec_violat_mode');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (95, 93, 'mac-address', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (51, 95, '<MAC_ADDR>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (52, 95, 'sticky', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (25, 52, '<MAC_ADDR>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (96, 93, 'aging', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (53, 96, 'time', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (26, 53, '<MINUTES>');

-- switchport at (config-if-range)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (83, '(config-if-range)#', 2, 'switchport', '(config-if-range)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (94, 83, 'mode', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (97, 94, 'access', 1, 2, 'trunk_opmode', 'trunk_admode');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (98, 94, 'trunk', 1, 2, 'trunk_opmode', 'trunk_admode');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (95, 83, 'access', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (99, 95, 'vlan', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1) VALUES (54, 99, '<VLAN_NUM>', 1, 1, 'vlan');

-- shutdown at (config-if-range)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, has_params, param_count, param1, param2, param3) VALUES (84, '(config-if-range)#', 2, 'shutdown', '(config-if-range)#', 1, 1, 3, 'shutdown', 'line', 'prot');

-- no at (config-if-range)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (85, '(config-if-range)#', 2, 'no', '(config-if-range)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1, value2, value3) VALUES (96, 85, 'shutdown', 1, 3, 'shutdown', 'line', 'prot');

-- mac-address-table at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (86, '(config)#', 2, 'mac-address-table', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (97, 86, 'static', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (100, 97, '<MAC_ADDR>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (55, 100, 'vlan', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (27, 55, '<VLAN_NUM>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (17, 27, 'interface', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (10, 17, 'FastEthernet', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (10, 10, '<PNUM>');

-- ======================================================================
-- VLAN and VTP

-- vlan at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (87, '(config)#', 2, 'vlan', '(config-vlan)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (98, 87, '<VLAN_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (99, 87, '<vlan-range>');

-- name at (config-vlan)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (88, '(config-vlan)#', 2, 'name', '(config-vlan)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (100, 88, '<WORD>');

-- vlan at (vlan)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (89, '(vlan)#', 2, 'vlan', '(vlan)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (101, 89, '<VLAN_NUM>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (101, 101, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (102, 101, 'name', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (56, 102, '<WORD>');

-- no at (vlan)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (90, '(vlan)#', 2, 'no', '(vlan)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (102, 90, 'vlan', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (103, 102, '<VLAN_NUM>');

-- vtp at (vlan)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (91, '(vlan)#', 2, 'vtp', '(vlan)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (103, 91, 'client');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (104, 91, 'server');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (105, 91, 'transparent');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (106, 91, 'domain', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (104, 106, '<WORD>', 1, 1, 'vtp_domain');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (107, 91, 'password', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (105, 107, '<WORD>', 1, 1, 'vtp_pass');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (108, 91, 'pruning', 1, 1, 'vtp_prun');

-- vtp at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (92, '(config)#', 2, 'vtp', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (109, 92, 'mode', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (106, 109, 'client');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (107, 109, 'server');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (108, 109, 'transparent');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (110, 92, 'domain', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (109, 110, '<WORD>', 1, 1, 'vtp_domain');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (111, 92, 'password', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (110, 111, '<WORD>', 1, 1, 'vtp_pass');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (112, 92, 'pruning', 1, 1, 'vtp_prun');

-- ======================================================================
-- spanning tree

-- spanning-tree at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (93, '(config)#', 2, 'spanning-tree', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (113, 93, 'vlan', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (111, 113, '<VLAN_NUM>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (57, 111, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (58, 111, 'root', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (28, 58, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (29, 58, 'primary', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (18, 29, 'diameter', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (11, 18, '<Diameter>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (59, 111, 'priority', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (30, 59, '<Switch_Priority>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (60, 111, 'hello-time', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (31, 60, '<HELLO_TIME>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (61, 111, 'forward-time', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (32, 61, '<Forward_Time>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (62, 111, 'max-age', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (33, 62, '<Max_Age>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (63, 111, 'cost', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (34, 63, '<Cost>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (64, 111, 'port-priority', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (35, 64, '<Port_Priority>');

-- spanning-tree at (config-if)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (94, '(config-if)#', 2, 'spanning-tree', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (114, 94, 'cost', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (112, 114, '<Cost>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (115, 94, 'port-priority', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (113, 115, '<Port_Priority>');

-- ======================================================================
-- dynamic routing: rip, ospf, eigrp, bgp

-- router at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (95, '(config)#', 1, 'router', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (116, 95, 'rip');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (117, 95, 'ospf', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (114, 117, '<PROC_ID1>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (118, 95, 'eigrp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (115, 118, '<AUT_SYS>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (119, 95, 'bgp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (116, 119, '<AUT_SYSNUM>');

-- network at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (96, '(config-router)#', 1, 'network', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (120, 96, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (117, 120, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (118, 120, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (65, 118, 'area', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (36, 65, '<AREA_ID>');

-- no at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (97, '(config-router)#', 1, 'no', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (121, 97, 'network', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (119, 121, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (66, 119, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (67, 119, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (37, 67, 'area', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (19, 37, '<AREA_ID>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (122, 97, 'shutdown');

-- version at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (98, '(config-router)#', 1, 'version', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (123, 98, '2');

-- redistribute at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (99, '(config-router)#', 1, 'redistribute', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (124, 99, 'static', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (120, 124, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (121, 124, 'metric', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (68, 121, '<Metric>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (38, 68, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (39, 68, '<Delay>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (20, 39, '<Reliability>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (12, 20, '<Load>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (11, 12, '<MTU>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (40, 68, 'subnets');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (125, 99, 'rip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (122, 125, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (123, 125, 'metric', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (69, 123, '<Metric>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (41, 69, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (42, 69, '<Delay>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (21, 42, '<Reliability>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (13, 21, '<Load>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (12, 13, '<MTU>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (43, 69, 'subnets');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (126, 99, 'eigrp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (124, 126, '<AS_NUMBER>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (70, 124, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (71, 124, 'metric', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (44, 71, '<Metric>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (22, 44, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (23, 44, '<Delay>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (14, 23, '<Reliability>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (13, 14, '<Load>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (6, 13, '<MTU>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (24, 44, 'subnets');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (127, 99, 'ospf', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (125, 127, '<PROC_ID1>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (72, 125, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (73, 125, 'metric', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (45, 73, '<Metric>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (25, 45, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (26, 45, '<Delay>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (15, 26, '<Reliability>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (14, 15, '<Load>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (7, 14, '<MTU>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (27, 45, 'subnets');

-- default-metric at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (100, '(config-router)#', 1, 'default-metric', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (128, 100, '<Metric>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (126, 128, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (127, 128, '<Delay>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (74, 127, '<Reliability>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (46, 74, '<Load>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (28, 46, '<MTU>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (128, 128, 'subnets');

-- area at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (101, '(config-router)#', 1, 'area', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (129, 101, '<AREA_ID>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (129, 129, 'stub', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (75, 129, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (76, 129, 'no-summary');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (130, 129, 'virtual-link', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (77, 130, '<A.B.C.D>');

-- neighbor at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (102, '(config-router)#', 1, 'neighbor', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (130, 102, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (131, 130, 'remote-as', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (78, 131, '<AS_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (132, 130, 'password', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (79, 132, '<WORD>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (133, 130, 'peer-group', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (80, 133, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (81, 133, '<peer-group-name>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (134, 130, 'weight', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (82, 134, '<weight>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (135, 130, 'shutdown');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (131, 102, '<peer-group-name>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (136, 131, 'remote-as', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (83, 136, '<AS_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (137, 131, 'password', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (84, 137, '<WORD>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (138, 131, 'peer-group', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (85, 138, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (86, 138, '<peer-group-name>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (139, 131, 'weight', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (87, 139, '<weight>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (140, 131, 'shutdown');

-- bgp at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (103, '(config-router)#', 1, 'bgp', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (132, 103, 'default', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (141, 132, 'local-preference', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (88, 141, '<local_preference>');

-- clear at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (104, '#', 1, 'clear', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (133, 104, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (142, 133, 'bgp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (89, 142, '*');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (90, 142, '<A.B.C.D>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (143, 133, 'dhcp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (91, 143, 'binding', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (47, 91, '*');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (48, 91, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (134, 104, 'arp-cache');

-- ======================================================================
-- ping, traceroute

-- ping at > (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (105, '>', 1, 'ping', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (135, 105, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (136, 105, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (137, 105, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (144, 137, '<ipv6-address>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (138, 105, 'mpls', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (145, 138, 'ipv4', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (92, 145, '<A.B.C.D>');

-- ping at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (106, '#', 1, 'ping', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (139, 106, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (140, 106, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (141, 106, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (146, 141, '<ipv6-address>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (142, 106, 'mpls', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (147, 142, 'ipv4', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (93, 147, '<A.B.C.D>');

-- traceroute at > (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (107, '>', 1, 'traceroute', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (143, 107, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (144, 107, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (145, 107, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (148, 145, '<ipv6-address>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (146, 107, 'mpls', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (149, 146, 'ipv4', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (94, 149, '<A.B.C.D>');

-- traceroute at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (108, '#', 1, 'traceroute', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (147, 108, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (148, 108, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (149, 108, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (150, 149, '<ipv6-address>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (150, 108, 'mpls', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (151, 150, 'ipv4', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (95, 151, '<A.B.C.D>');

-- ping at > (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (109, '>', 2, 'ping', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (151, 109, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (152, 109, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (153, 109, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (152, 153, '<ipv6-address>');

-- ping at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (110, '#', 2, 'ping', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (154, 110, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (155, 110, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (156, 110, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (153, 156, '<ipv6-address>');

-- traceroute at > (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (111, '>', 2, 'traceroute', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (157, 111, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (158, 111, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (159, 111, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (154, 159, '<ipv6-address>');

-- traceroute at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (112, '#', 2, 'traceroute', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (160, 112, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (161, 112, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (162, 112, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (155, 162, '<ipv6-address>');

-- ping at : (PC)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (113, ':', 3, 'ping', ':', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (163, 113, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (164, 113, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (165, 113, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (156, 165, '<ipv6-address>');

-- traceroute at : (PC)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (114, ':', 3, 'traceroute', ':', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (166, 114, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (167, 114, '<WORD>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (168, 114, 'ipv6', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (157, 168, '<ipv6-address>');

-- ======================================================================
-- telnet, resume, disconnect

-- telnet at > (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (115, '>', 1, 'telnet', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (169, 115, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (170, 115, '<WORD>');

-- telnet at > (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (116, '>', 2, 'telnet', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (171, 116, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (172, 116, '<WORD>');

-- telnet at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (117, '#', 1, 'telnet', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (173, 117, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (174, 117, '<WORD>');

-- telnet at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (118, '#', 2, 'telnet', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (175, 118, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (176, 118, '<WORD>');

-- telnet at : (PC)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (119, ':', 3, 'telnet', ':', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (177, 119, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (178, 119, '<WORD>');

-- resume at > (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (120, '>', 1, 'resume', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (179, 120, '<TELNET_ID>');

-- resume at > (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (121, '>', 2, 'resume', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (180, 121, '<TELNET_ID>');

-- resume at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (122, '#', 1, 'resume', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (181, 122, '<TELNET_ID>');

-- resume at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (123, '#', 2, 'resume', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (182, 123, '<TELNET_ID>');

-- disconnect at > (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (124, '>', 1, 'disconnect', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (183, 124, '<TELNET_ID>', 1, 1, 'telnetsession_id');

-- disconnect at > (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (125, '>', 2, 'disconnect', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (184, 125, '<TELNET_ID>', 1, 1, 'telnetsession_id');

-- disconnect at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (126, '#', 1, 'disconnect', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (185, 126, '<TELNET_ID>', 1, 1, 'telnetsession_id');

-- disconnect at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (127, '#', 2, 'disconnect', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (186, 127, '<TELNET_ID>', 1, 1, 'telnetsession_id');

-- ======================================================================
-- copy, write, erase

-- copy at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (128, '#', 1, 'copy', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (187, 128, 'running-config', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (158, 187, 'startup-config');

-- copy at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (129, '#', 2, 'copy', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (188, 129, 'running-config', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (159, 188, 'startup-config');

-- write at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (130, '#', 1, 'write', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (189, 130, 'memory');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (190, 130, 'erase');

-- write at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (131, '#', 2, 'write', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (191, 131, 'memory');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (192, 131, 'erase');

-- erase at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (132, '#', 1, 'erase', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (193, 132, 'startup-config');

-- erase at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (133, '#', 2, 'erase', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (194, 133, 'startup-config');

-- ======================================================================
-- show

-- show at > (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (134, '>', 1, 'show', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (195, 134, 'version');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (196, 134, 'flash');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (197, 134, 'history');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (198, 134, 'clock');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (199, 134, 'banner');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (200, 134, 'compress');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (201, 134, 'hosts');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (202, 134, 'protocols');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (203, 134, 'users');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (204, 134, 'sessions');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (205, 134, 'arp');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (206, 134, 'route-map');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (207, 134, 'tacacs');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (208, 134, 'privilege');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (209, 134, 'logging');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (210, 134, 'access-list');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (211, 134, 'controller', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (160, 211, 'serial', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (96, 160, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (97, 160, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (161, 211, 'fastethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (98, 161, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (99, 161, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (162, 211, 'ethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (100, 162, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (101, 162, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (212, 134, 'interfaces', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (163, 212, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (164, 212, 'serial', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (102, 164, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (103, 164, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (165, 212, 'fastethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (104, 165, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (105, 165, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (166, 212, 'ethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (106, 166, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (107, 166, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (213, 134, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (167, 213, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (108, 167, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (109, 167, 'brief');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (168, 213, 'route');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (169, 213, 'protocols');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (170, 213, 'arp');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (171, 213, 'bgp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (110, 171, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (111, 171, 'neighbors');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (112, 171, 'summary');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (172, 213, 'eigrp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (113, 172, 'neighbors');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (114, 172, 'topology');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (173, 213, 'ospf', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (115, 173, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (116, 173, 'database');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (117, 173, 'neighbor');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (118, 173, 'interface');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (174, 213, 'nat', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (119, 174, 'translations');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (175, 213, 'dhcp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (120, 175, 'binding');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (176, 213, 'cef', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (121, 176, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (122, 176, 'summary');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (214, 134, '<ipv6>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (177, 214, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (123, 177, 'brief');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (124, 177, 'serial', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (49, 124, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (50, 124, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (125, 177, 'fastethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (51, 125, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (52, 125, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (126, 177, 'ethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (53, 126, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (54, 126, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (127, 177, 'loopback', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (55, 127, '<LOOPBACK_NUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (178, 214, 'rip');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (179, 214, 'protocols');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (180, 214, 'ospf');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (181, 214, 'route', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (128, 181, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (129, 181, 'static');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (215, 134, 'cdp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (182, 215, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (183, 215, 'interface');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (184, 215, 'traffic');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (185, 215, 'neighbors');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (216, 134, 'frame-relay', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (186, 216, 'lmi');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (187, 216, 'map');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (188, 216, 'pvc', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (130, 188, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (131, 188, '<DLCI_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (217, 134, 'mpls', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (189, 217, 'interfaces');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (190, 217, 'ldp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (132, 190, 'neighbor');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (191, 217, 'forwarding-table', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (133, 191, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (134, 191, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (218, 134, 'standby', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (192, 218, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (193, 218, 'brief');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (219, 134, 'crypto', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (194, 219, 'isakmp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (135, 194, 'policy');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (136, 194, 'key');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (137, 194, 'sa');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (195, 219, 'ipsec', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (138, 195, 'transform-set');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (139, 195, 'sa');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (196, 219, 'map');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (220, 134, 'ntp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (197, 220, 'associations');

-- show at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (135, '#', 1, 'show', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (221, 135, 'version');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (222, 135, 'flash');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (223, 135, 'history');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (224, 135, 'clock');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (225, 135, 'banner');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (226, 135, 'compress');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (227, 135, 'hosts');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (228, 135, 'protocols');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (229, 135, 'users');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (230, 135, 'sessions');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (231, 135, 'arp');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (232, 135, 'route-map');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (233, 135, 'tacacs');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (234, 135, 'privilege');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (235, 135, 'logging');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (236, 135, 'access-list');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (237, 135, 'controller', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (198, 237, 'serial', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (140, 198, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (141, 198, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (199, 237, 'fastethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (142, 199, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (143, 199, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (200, 237, 'ethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (144, 200, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (145, 200, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (238, 135, 'interfaces', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (201, 238, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (202, 238, 'serial', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (146, 202, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (147, 202, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (203, 238, 'fastethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (148, 203, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (149, 203, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (204, 238, 'ethernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (150, 204, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (151, 204, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (239, 135, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (205, 239, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (152, 205, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (153, 205, 'brief');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (206, 239, 'route');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (207, 239, 'protocols');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (208, 239, 'arp');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (209, 239, 'bgp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (154, 209, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (155, 209, 'neighbors');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (156, 209, 'summary');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (210, 239, 'eigrp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (157, 210, 'neighbors');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (158, 210, 'topology');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (211, 239, 'ospf', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (159, 211, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (160, 211, 'database');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (161, 211, 'neighbor');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (162, 211, 'interface');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (212, 239, 'nat', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (163, 212, 'translations');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (213, 239, 'dhcp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (164, 213, 'binding');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (214, 239, 'cef', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (165, 214, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (166, 214, 'summary');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (240, 135, '<ipv6>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (215, 240, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (167, 215, 'brief');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (168, 215, 'serial', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (56, 168, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (57, 168, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (169, 215, 'fastethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (58, 169, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (59, 169, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (170, 215, 'ethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (60, 170, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (61, 170, '<PORT_NUMBER>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (171, 215, 'loopback', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (62, 171, '<LOOPBACK_NUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (216, 240, 'rip');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (217, 240, 'protocols');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (218, 240, 'ospf');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (219, 240, 'route', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (172, 219, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (173, 219, 'static');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (241, 135, 'cdp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (220, 241, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (221, 241, 'interface');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (222, 241, 'traffic');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (223, 241, 'neighbors');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (242, 135, 'frame-relay', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (224, 242, 'lmi');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (225, 242, 'map');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (226, 242, 'pvc', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (174, 226, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (175, 226, '<DLCI_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (243, 135, 'mpls', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (227, 243, 'interfaces');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (228, 243, 'ldp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (176, 228, 'neighbor');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (229, 243, 'forwarding-table', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (177, 229, 'end_cmd');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (178, 229, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (244, 135, 'standby', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (230, 244, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (231, 244, 'brief');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (245, 135, 'crypto', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (232, 245, 'isakmp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (179, 232, 'policy');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (180, 232, 'key');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (181, 232, 'sa');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (233, 245, 'ipsec', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (182, 233, 'transform-set');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (183, 233, 'sa');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (234, 245, 'map');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (246, 135, 'ntp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (235, 246, 'associations');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (247, 135, 'running-config');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (248, 135, 'startup-config');

-- show at > (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (136, '>', 2, 'show', '>', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (249, 136, 'version');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (250, 136, 'flash');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (251, 136, 'history');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (252, 136, 'clock');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (253, 136, 'banner');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (254, 136, 'mac-address-table');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (255, 136, 'interfaces', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (236, 255, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (237, 255, 'trunk');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (238, 255, 'FastEthernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (184, 238, '<PNUM>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (63, 184, 'switchport');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (256, 136, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (239, 256, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (185, 239, 'brief');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (257, 136, 'vlan', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (240, 257, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (241, 257, 'id', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (186, 241, '<VLAN_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (258, 136, '<vlan-membership>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (259, 136, 'vtp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (242, 259, 'status');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (260, 136, 'spanning-tree', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (243, 260, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (244, 260, 'vlan', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (187, 244, '<VLAN_NUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (245, 260, 'summary');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (261, 136, 'port-security', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (246, 261, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (247, 261, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (188, 247, 'FastEthernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (64, 188, '<PNUM>');

-- show at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (137, '#', 2, 'show', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (262, 137, 'version');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (263, 137, 'flash');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (264, 137, 'history');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (265, 137, 'clock');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (266, 137, 'banner');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (267, 137, 'mac-address-table');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (268, 137, 'interfaces', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (248, 268, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (249, 268, 'trunk');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (250, 268, 'FastEthernet', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (189, 250, '<PNUM>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (65, 189, 'switchport');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (269, 137, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (251, 269, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (190, 251, 'brief');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (270, 137, 'vlan', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (252, 270, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (253, 270, 'id', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (191, 253, '<VLAN_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (271, 137, '<vlan-membership>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (272, 137, 'vtp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (254, 272, 'status');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (273, 137, 'spanning-tree', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (255, 273, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (256, 273, 'vlan', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (192, 256, '<VLAN_NUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (257, 273, 'summary');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (274, 137, 'port-security', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (258, 274, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (259, 274, 'interface', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (193, 259, 'FastEthernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (66, 193, '<PNUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (275, 137, 'running-config');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (276, 137, 'startup-config');

-- show at : (PC)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (138, ':', 3, 'show', ':', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (277, 138, 'history');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (278, 138, 'clock');

-- ======================================================================
-- clear, debug

-- clear at # (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (139, '#', 2, 'clear', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (279, 139, 'arp-cache');

-- debug at # (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (140, '#', 1, 'debug', '#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (280, 140, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (260, 280, 'rip');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (261, 280, 'eigrp');

-- ======================================================================
-- access lists

-- access-list at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (141, '(config)#', 1, 'access-list', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (281, 141, '<ANUM>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (262, 281, '<PERMIT/DENY>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (194, 262, 'any');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (195, 262, 'host', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (67, 195, '<A.B.C.D>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (196, 262, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (68, 196, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (69, 196, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (282, 141, '<ANUM1>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (263, 282, '<PERMIT/DENY>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (197, 263, '<PROT_TYPE>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (70, 197, 'any', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (29, 70, 'any', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (16, 29, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (17, 29, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (15, 17, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (16, 17, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (30, 70, 'host', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (18, 30, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (17, 18, 'end_cmd');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (18, 18, '<OPRTR>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (8, 18, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (9, 18, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (31, 70, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (19, 31, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (20, 31, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (19, 20, 'end_cmd');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (20, 20, '<OPRTR>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (10, 20, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (11, 20, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (21, 31, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (21, 21, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (22, 21, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (71, 197, 'host', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (32, 71, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (22, 32, 'any', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (23, 22, 'end_cmd');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (24, 22, '<OPRTR>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (12, 24, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (13, 24, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (23, 32, 'host', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (25, 23, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (14, 25, 'end_cmd');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command, more_words) VALUES (15, 25, '<OPRTR>', 1);
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (4, 15, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (5, 15, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (24, 32, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (26, 24, 'end_cmd');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (27, 24, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (16, 27, 'end_cmd');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command, more_words) VALUES (17, 27, '<OPRTR>', 1);
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (6, 17, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (7, 17, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (28, 24, '<OPRTR>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (18, 28, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (19, 28, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (72, 197, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (33, 72, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (25, 33, 'any', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (29, 25, 'end_cmd');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (30, 25, '<OPRTR>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (20, 30, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (21, 30, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (26, 33, 'host', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (31, 26, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (22, 31, 'end_cmd');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command, more_words) VALUES (23, 31, '<OPRTR>', 1);
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (8, 23, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (9, 23, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (27, 33, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (32, 27, 'end_cmd');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (33, 27, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (24, 33, 'end_cmd');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command, more_words) VALUES (25, 33, '<OPRTR>', 1);
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (10, 25, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds9 (tbl_index, ref, command) VALUES (11, 25, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (34, 27, '<OPRTR>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (26, 34, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (27, 34, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (34, 72, 'any', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (28, 34, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (29, 34, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (35, 29, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (36, 29, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (35, 72, 'host', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (30, 35, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (37, 30, 'end_cmd');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command, more_words) VALUES (38, 30, '<OPRTR>', 1);
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (28, 38, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds8 (tbl_index, ref, command) VALUES (29, 38, '<PROTOCOL_PNUM>');

-- permit at (config-ext-acl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (142, '(config-ext-acl)#', 1, 'permit', '(config-ext-acl)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (283, 142, '<PROT_TYPE>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (264, 283, 'any', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (198, 264, 'any', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (73, 198, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (74, 198, '<OPRTR>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (36, 74, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (37, 74, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (199, 264, 'host', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (75, 199, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (38, 75, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (39, 75, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (31, 39, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (32, 39, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (200, 264, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (76, 200, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (77, 200, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (40, 77, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (41, 77, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (33, 41, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (34, 41, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (78, 200, '<OPRTR>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (42, 78, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (43, 78, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (265, 283, 'host', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (201, 265, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (79, 201, 'any', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (44, 79, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (45, 79, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (35, 45, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (36, 45, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (80, 201, 'host', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (46, 80, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (37, 46, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (38, 46, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (39, 38, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (40, 38, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (81, 201, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (47, 81, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (48, 81, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (39, 48, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (40, 48, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (41, 40, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (42, 40, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (49, 81, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (41, 49, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (42, 49, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (266, 283, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (202, 266, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (82, 202, 'any', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (50, 82, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (51, 82, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (43, 51, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (44, 51, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (83, 202, 'host', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (52, 83, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (45, 52, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (46, 52, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (43, 46, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (44, 46, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (84, 202, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (53, 84, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (54, 84, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (47, 54, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (48, 54, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (45, 48, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (46, 48, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (55, 84, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (49, 55, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (50, 55, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (203, 266, 'any', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (85, 203, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (86, 203, '<OPRTR>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (56, 86, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (57, 86, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (204, 266, 'host', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (87, 204, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (58, 87, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (59, 87, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (51, 59, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (52, 59, '<PROTOCOL_PNUM>');

-- permit at (config-std-nacl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (143, '(config-std-nacl)#', 1, 'permit', '(config-std-nacl)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (284, 143, 'any');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (285, 143, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (267, 285, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (268, 285, '<A.B.C.D>');

-- deny at (config-ext-acl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (144, '(config-ext-acl)#', 1, 'deny', '(config-ext-acl)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (286, 144, '<PROT_TYPE>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (269, 286, 'any', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (205, 269, 'any', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (88, 205, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (89, 205, '<OPRTR>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (60, 89, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (61, 89, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (206, 269, 'host', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (90, 206, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (62, 90, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (63, 90, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (53, 63, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (54, 63, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (207, 269, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (91, 207, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (92, 207, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (64, 92, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (65, 92, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (55, 65, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (56, 65, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (93, 207, '<OPRTR>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (66, 93, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (67, 93, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (270, 286, 'host', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (208, 270, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (94, 208, 'any', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (68, 94, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (69, 94, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (57, 69, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (58, 69, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (95, 208, 'host', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (70, 95, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (59, 70, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (60, 70, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (47, 60, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (48, 60, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (96, 208, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (71, 96, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (72, 96, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (61, 72, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (62, 72, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (49, 62, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (50, 62, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (73, 96, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (63, 73, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (64, 73, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (271, 286, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (209, 271, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (97, 209, 'any', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (74, 97, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (75, 97, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (65, 75, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (66, 75, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (98, 209, 'host', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (76, 98, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (67, 76, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (68, 76, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (51, 68, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (52, 68, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (99, 209, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (77, 99, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (78, 99, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (69, 78, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command, more_words) VALUES (70, 78, '<OPRTR>', 1);
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (53, 70, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds7 (tbl_index, ref, command) VALUES (54, 70, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (79, 99, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (71, 79, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (72, 79, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (210, 271, 'any', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (100, 210, 'end_cmd');
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (101, 210, '<OPRTR>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (80, 101, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (81, 101, '<PROTOCOL_PNUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (211, 271, 'host', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (102, 211, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (82, 102, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (83, 102, '<OPRTR>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (73, 83, '<PROTOCOL_PORT>');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (74, 83, '<PROTOCOL_PNUM>');

-- deny at (config-std-nacl)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (145, '(config-std-nacl)#', 1, 'deny', '(config-std-nacl)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (287, 145, 'any');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (288, 145, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (272, 288, 'end_cmd');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (273, 288, '<A.B.C.D>');

-- ======================================================================
-- DHCP

-- service at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (146, '(config)#', 1, 'service', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (289, 146, 'dhcp');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (290, 146, 'password-encryption');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (291, 146, 'timestamps', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (274, 291, '<type>');

-- network at (config-dhcp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (147, '(config-dhcp)#', 1, 'network', '(config-dhcp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (292, 147, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (275, 292, '<A.B.C.D>');

-- domain-name at (config-dhcp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (148, '(config-dhcp)#', 1, 'domain-name', '(config-dhcp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (293, 148, '<Domain_Name>');

-- dns-server at (config-dhcp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (149, '(config-dhcp)#', 1, 'dns-server', '(config-dhcp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (294, 149, '<A.B.C.D>');

-- default-router at (config-dhcp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (150, '(config-dhcp)#', 1, 'default-router', '(config-dhcp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (295, 150, '<A.B.C.D>');

-- lease at (config-dhcp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (151, '(config-dhcp)#', 1, 'lease', '(config-dhcp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (296, 151, '<DAY>');

-- ======================================================================
-- frame relay

-- frame-relay at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (152, '(config-if)#', 1, 'frame-relay', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (297, 152, 'lmi-type', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (276, 297, '<LMI_TYPE>', 1, 1, 'lmi_type');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (298, 152, 'map', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (277, 298, 'ip', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (212, 277, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (103, 212, '<DLCI_NUM>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (84, 103, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (85, 103, '<BROADCAST>');

-- frame-relay at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (153, '(config-subif)#', 1, 'frame-relay', '(config-subif)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (299, 153, 'interface-dlci', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (278, 299, '<DLCI_NUM>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (300, 153, 'map', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (279, 300, 'ip', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (213, 279, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (104, 213, '<DLCI_NUM>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (86, 104, 'end_cmd');
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (87, 104, '<BROADCAST>');

-- encapsulation at (config-subif)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (154, '(config-subif)#', 1, 'encapsulation', '(config-subif)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (301, 154, 'dot1q', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (280, 301, '<VLAN_NUM>', 1, 2, 'encap_short', 'frame_type');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (302, 154, 'frame-relay', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (281, 302, 'end_cmd', 1, 2, 'encap_short', 'frame_type');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (282, 302, 'ietf', 1, 2, 'encap_short', 'frame_type');

-- ======================================================================
-- IPv6

-- ipv6 at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (155, '(config)#', 1, 'ipv6', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, has_values, value_count, value1) VALUES (303, 155, 'unicast-routing', 1, 1, 'unicast_routing');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (304, 155, 'route', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (283, 304, '<ipv6-prefix/prefixlength>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (214, 283, '<ipv6-nexthopadd>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (215, 283, 'serial', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (105, 215, '<PORT1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (216, 283, 'fastethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (106, 216, '<PORT1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (217, 283, 'ethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (107, 217, '<PORT1>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (284, 304, '::/0', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (218, 284, '<ipv6-nexthopadd>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (219, 284, 'serial', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (108, 219, '<PORT1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (220, 284, 'fastethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (109, 220, '<PORT1>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (221, 284, 'ethernet', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (110, 221, '<PORT1>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (305, 155, 'router', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (285, 305, 'rip', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (222, 285, '<WORD>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (286, 305, 'ospf', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (223, 286, '<PROC_ID1>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (287, 305, 'eigrp', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (224, 287, '<AS_NUMBER>');

-- ipv6 at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (156, '(config-if)#', 1, 'ipv6', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (306, 156, 'address', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (288, 306, '<ipv6-prefix/prefixlength>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (307, 156, 'enable');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (308, 156, 'rip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (289, 308, '<WORD>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (225, 289, 'enable');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (309, 156, 'ospf', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (290, 309, '<PROC_ID1>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (226, 290, 'area', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (111, 226, '<AREA_ID>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (310, 156, 'eigrp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (291, 310, '<AS_NUMBER>');

-- ipv6 at : (PC)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (157, ':', 3, 'ipv6', ':', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (311, 157, 'address', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (292, 311, '<ipv6-prefix/prefixlength>');

-- maximum-paths at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (158, '(config-router)#', 1, 'maximum-paths', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (312, 158, '<NUMBER1>');

-- timers at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (159, '(config-router)#', 1, 'timers', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (313, 159, '<SECONDS1>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (293, 313, '<SECONDS1>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (227, 293, '<SECONDS1>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (112, 227, '<SECONDS1>');

-- router-id at (config-router)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (160, '(config-router)#', 1, 'router-id', '(config-router)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (314, 160, '<A.B.C.D>');

-- ======================================================================
-- MPLS and CEF

-- mpls at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (161, '(config)#', 1, 'mpls', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (315, 161, 'label', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (294, 315, 'protocol', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (228, 294, 'ldp');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (229, 294, 'tdp');

-- mpls at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (162, '(config-if)#', 1, 'mpls', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (316, 162, 'ip');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (317, 162, 'label', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (295, 317, 'protocol', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (230, 295, 'ldp');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (231, 295, 'tdp');

-- ======================================================================
-- route maps

-- route-map at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (163, '(config)#', 1, 'route-map', '(config-route-map)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (318, 163, '<map-tag>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (296, 318, '<PERMIT/DENY>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (232, 296, '<seq_num>');

-- match at (config-route-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (164, '(config-route-map)#', 1, 'match', '(config-route-map)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (319, 164, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (297, 319, 'address', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (233, 297, '<ANUM>');
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (234, 297, '<ANUM1>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (298, 319, 'next-hop', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (235, 298, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (320, 164, 'metric', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (299, 320, '<Metric>');

-- set at (config-route-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (165, '(config-route-map)#', 1, 'set', '(config-route-map)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (321, 165, 'ip', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (300, 321, 'next-hop', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (236, 300, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (322, 165, 'metric', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (301, 322, '<Metric>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (323, 165, 'weight', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (302, 323, '<weight>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (324, 165, 'local-preference', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (303, 324, '<local_preference>');

-- ======================================================================
-- AAA, TACACS+, usernames

-- aaa at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (166, '(config)#', 1, 'aaa', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (325, 166, 'new-model');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (326, 166, 'authentication', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (304, 326, 'login', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (237, 304, '<WORD>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (113, 237, 'group', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (88, 113, '<method_list>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (75, 88, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (76, 88, 'local');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (327, 166, 'authorization', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (305, 327, 'exec', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (238, 305, '<WORD>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (114, 238, 'group', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, more_words) VALUES (89, 114, '<method_list>', 1);
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (77, 89, 'end_cmd');
INSERT INTO tblsublabcmds6 (tbl_index, ref, command) VALUES (78, 89, 'local');

-- tacacs-server at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (167, '(config)#', 1, 'tacacs-server', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (328, 167, 'host', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (306, 328, '<A.B.C.D>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (239, 306, 'key', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (115, 239, '<WORD>');

-- username at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (168, '(config)#', 1, 'username', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (329, 168, '<WORD>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (307, 329, 'password', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (240, 307, '<WORD>', 1, 2, 'user_name', 'user_pass');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (308, 329, 'privilege', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (241, 308, '<LEVEL>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (116, 241, 'secret', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (90, 116, '<WORD>', 1, 2, 'user_name', 'user_pass');

-- username at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (169, '(config)#', 2, 'username', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (330, 169, '<WORD>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (309, 330, 'password', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (242, 309, '<WORD>', 1, 2, 'user_name', 'user_pass');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (310, 330, 'privilege', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (243, 310, '<LEVEL>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (117, 243, 'secret', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (91, 117, '<WORD>', 1, 2, 'user_name', 'user_pass');

-- ======================================================================
-- HSRP

-- standby at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (170, '(config-if)#', 1, 'standby', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (331, 170, '<group-number>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (311, 331, 'ip', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (244, 311, '<A.B.C.D>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (312, 331, 'priority', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (245, 312, '<priority>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (313, 331, 'preempt');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (314, 331, 'delay', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (246, 314, '<Delay>');

-- ======================================================================
-- VPN: ISAKMP, IPsec, crypto maps

-- crypto at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (171, '(config)#', 1, 'crypto', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (332, 171, 'isakmp', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (315, 332, 'policy', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (247, 315, '<isakmp_priority>');
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (316, 332, 'key', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (248, 316, '<WORD>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (118, 248, 'address', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (92, 118, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (333, 171, 'ipsec', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (317, 333, 'transform-set', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (249, 317, '<transform-set-name>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, more_words) VALUES (119, 249, '<encryption_method>', 1);
INSERT INTO tblsublabcmds5 (tbl_index, ref, command) VALUES (93, 119, '<authentication_method>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (334, 171, 'map', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (318, 334, '<map_name>', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (250, 318, '<seq_num>', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command) VALUES (120, 250, 'ipsec-isakmp');

-- authentication at (config-isakmp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (172, '(config-isakmp)#', 1, 'authentication', '(config-isakmp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (335, 172, '<isakmp_authentication>');

-- encryption at (config-isakmp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (173, '(config-isakmp)#', 1, 'encryption', '(config-isakmp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (336, 173, '<isakmp_encryption>');

-- hash at (config-isakmp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (174, '(config-isakmp)#', 1, 'hash', '(config-isakmp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (337, 174, '<isakmp_hash>');

-- group at (config-isakmp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (175, '(config-isakmp)#', 1, 'group', '(config-isakmp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (338, 175, '<isakmp_group>');

-- lifetime at (config-isakmp)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (176, '(config-isakmp)#', 1, 'lifetime', '(config-isakmp)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (339, 176, '<lifetime-seconds>');

-- set at (config-crypto-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (177, '(config-crypto-map)#', 1, 'set', '(config-crypto-map)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (340, 177, 'peer', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (319, 340, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (341, 177, 'transform-set', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (320, 341, '<transform-set-name>');

-- match at (config-crypto-map)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (178, '(config-crypto-map)#', 1, 'match', '(config-crypto-map)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (342, 178, 'address', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (321, 342, '<acl-num>');

-- crypto at (config-if)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (179, '(config-if)#', 1, 'crypto', '(config-if)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (343, 179, 'map', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (322, 343, '<map_name>');

-- ======================================================================
-- password encryption and length

-- service at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (180, '(config)#', 2, 'service', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (344, 180, 'password-encryption');

-- security at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (181, '(config)#', 1, 'security', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (345, 181, 'passwords', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (323, 345, 'min-length', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (251, 323, '<min-passwd-length>');

-- security at (config)# (switch)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (182, '(config)#', 2, 'security', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (346, 182, 'passwords', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (324, 346, 'min-length', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command) VALUES (252, 324, '<min-passwd-length>');

-- ======================================================================
-- syslog

-- logging at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (183, '(config)#', 1, 'logging', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (347, 183, 'on');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command) VALUES (348, 183, '<A.B.C.D>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (349, 183, 'trap', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (325, 349, '<trap_level>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (350, 183, 'facility', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (326, 350, '<facility_type>');

-- ======================================================================
-- NTP

-- ntp at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (184, '(config)#', 1, 'ntp', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (351, 184, 'master', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (327, 351, '<stratum-number>');
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (352, 184, 'server', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command) VALUES (328, 352, '<A.B.C.D>');

-- ======================================================================
-- ISDN

-- isdn at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (185, '(config)#', 1, 'isdn', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (353, 185, 'switch-type', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, has_values, value_count, value1) VALUES (329, 353, '<SWITCH_TYPE>', 1, 1, 'isdn_switch_type');

-- dialer-list at (config)# (router)
INSERT INTO tblsublabcmds (tbl_index, commandprompt, ref, command, next_prompt, valid, incomplete) VALUES (186, '(config)#', 1, 'dialer-list', '(config)#', 1, 1);
INSERT INTO tblsublabcmds1 (tbl_index, ref, command, more_words) VALUES (354, 186, '<D_LIST_NUM>', 1);
INSERT INTO tblsublabcmds2 (tbl_index, ref, command, more_words) VALUES (330, 354, 'protocol', 1);
INSERT INTO tblsublabcmds3 (tbl_index, ref, command, more_words) VALUES (253, 330, 'ip', 1);
INSERT INTO tblsublabcmds4 (tbl_index, ref, command, has_values, value_count, value1, value2) VALUES (121, 253, '<PERMIT_DENY>', 1, 2, 'accesslist_num', 'dlist_type');

-- tblevalsyntax: one row for each placeholder that syntaxtblecheck checks
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (1, '<A.B.C.D>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (2, '<ipv6-prefix/prefixlength>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (3, '<ipv6-address>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (4, '<ipv6>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (5, '<ipv6-aclhost-address>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (6, '<ipv6-defgateway>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (7, '<ipv6-nexthopadd>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (8, '<ipv6_address>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (9, '<WORD>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (10, '<list_name>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (11, '<Pool_Name>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (12, '<peer-group-name>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (13, '<Domain_Name>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (14, '<WORD1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (15, '<map-tag>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (16, '<LINE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (17, '<BANNER>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (18, '<NUMBER>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (19, '<NUMBER1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (20, '<Metric>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (21, '<Delay>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (22, '<MTU>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (23, '<Bandwidth1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (24, '<Load>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (25, '<Reliability>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (26, '<SECONDS>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (27, '<SECONDS1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (28, '<MINUTES>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (29, '<PPP/HDLC>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (30, '<ANUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (31, '<AGROUP>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (32, '<ANUM1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (33, '<AGROUP1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (34, '<PROT_TYPE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (35, '<OPRTR>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (36, '<PROTOCOL_PORT>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (37, '<PROTOCOL_PNUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (38, '<weight>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (39, '<sequence-number>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (40, '<PERMIT/DENY>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (41, '<vlan-membership>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (42, '<AGNUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (43, '<TELNET_ID>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (44, '<Dist_Metric>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (45, '<VLAN_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (46, '<vlan-id>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (47, '<vlan-range>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (48, '<SPEED>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (49, '<PNUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (50, '<PNUM1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (51, '<DUPLEX_TYPE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (52, '<HH:MM:SS>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (53, '<DAY>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (54, '<MONTH>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (55, '<YEAR>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (56, '<MAC_ADDR>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (57, '<VIOLAT_MODE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (58, '<MAX_MACADD>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (59, '<AREA_ID>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (60, '<PROC_ID>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (61, '<PROC_ID1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (62, '<AS_NUMBER>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (63, '<local_preference>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (64, '<Cost>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (65, '<isakmp_priority>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (66, '<seq_num>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (67, '<HELLO_TIME>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (68, '<Port_Priority>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (69, '<Forward_Time>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (70, '<Max_Age>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (71, '<Diameter>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (72, '<Switch_Priority>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (73, '<CLOCK_RATE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (74, '<BANDWIDTH>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (75, '<LMI_TYPE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (76, '<PROTOCOL_NAME>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (77, '<DLCI_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (78, '<PORT_NUMBER>.<SUBINT_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (79, '<PORT_NUMBER>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (80, '<SLOT_NUMBER>/<PORT_NUMBER>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (81, '<SLOT_NUMBER>/<PORT_NUMBER>.<SUBINT_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (82, '<SWITCH_TYPE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (83, '<SPID_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (84, '<DEST_PHONE>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (85, '<BROADCAST>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (86, '<D_LIST_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (87, '<PERMIT_DENY>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (88, '<D_GROUP_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (89, '<LOOPBACK_NUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (90, '<AUT_SYS>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (91, '<AUT_SYSNUM>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (92, '<dotlq>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (93, '<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (94, '<SLOT_NUMBER1>/<PORT_NUMBER1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (95, '<PORT1>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (96, '<group-number>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (97, '<priority>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (98, '<method_list>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (99, '<LEVEL>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (100, '<isakmp_authentication>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (101, '<isakmp_encryption>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (102, '<isakmp_hash>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (103, '<isakmp_group>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (104, '<encryption_method>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (105, '<authentication_method>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (106, '<transform-set-name>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (107, '<map_name>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (108, '<acl-num>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (109, '<lifetime-seconds>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (110, '<min-passwd-length>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (111, '<trap_level>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (112, '<facility_type>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (113, '<type>');
INSERT INTO tblevalsyntax (syntax_id, syntax_name) VALUES (114, '<stratum-number>');

-- prevmodecmds: the privileged exec commands that "do" runs from a configuration mode
INSERT INTO prevmodecmds (command, devindex) VALUES ('disable', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('disable', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('configure', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('configure', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('vlan', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('clear', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('ping', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('traceroute', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('ping', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('traceroute', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('telnet', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('telnet', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('resume', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('resume', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('disconnect', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('disconnect', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('copy', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('copy', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('write', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('write', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('erase', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('erase', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('show', 1);
INSERT INTO prevmodecmds (command, devindex) VALUES ('show', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('clear', 2);
INSERT INTO prevmodecmds (command, devindex) VALUES ('debug', 1);
