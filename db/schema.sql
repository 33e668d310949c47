-- The tables of the database that the code expects (db-contract Part B), for MariaDB.
-- Loaded first by scripts/start.sh; the procedures (db/procs_*.sql) and first rows (db/seed.sql) follow.

-- E1: users, audit, alerts, watches, favourites, forum, release notes
-- end E1

-- E2: nodes, node types, node structure, node classes, grants
-- end E2

-- E3: documents, document classes, blobs, text, history, reviews
-- end E3

-- E4: data tables, columns, layouts, table document classes, table data
-- end E4
