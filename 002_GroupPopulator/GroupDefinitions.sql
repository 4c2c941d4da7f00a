-- The group definitions catalog: one row a group; clause is the where-clause that selects its
-- members from mms_metaverse.
create table GroupDefinitions (groupuid varchar(64), displayname varchar(256), clause varchar(4000));
