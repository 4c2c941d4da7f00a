-- A stand-in for the synchronization engine's metaverse table, with only the columns that
-- GroupPopulator reads and that a group's clause filters on.
create table mms_metaverse (object_id varchar(36), object_type varchar(64), displayname varchar(256));
