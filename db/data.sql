-- The first account: root (Access 12), its own owner, with units to hand out.
-- Password sa2026 (the login accepts letters, digits and '_' only).
insert into users (uid, owner, pin, emailaddr, sourceaddr, smorigname, allowedsms, maxallowedsms,
                   access, sendnotification, notifmsisdn, a, registered, lastmodified, subuser,
                   details)
values ('sa', 'sa', 'sa2026', 'sa@localhost', 'MiteDex', 'MiteDex', 100000, 100000,
        12, 'no', '', '', to_char(localtimestamp, 'DD-Mon-YYYY HH12:MI'),
        to_char(localtimestamp, 'DD-Mon-YYYY HH12:MI'), '', 'Root account');
