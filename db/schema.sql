-- The company database of MODADLOGIN (PostgreSQL).
create function isnull(anyelement, anyelement) returns anyelement as 'select coalesce($1, $2)' language sql;
create table adsetup (componentpath varchar(255), login_savepwd integer);
insert into adsetup values ('', 0);
create table aduser (userid varchar(50) primary key, pwd varchar(50));
